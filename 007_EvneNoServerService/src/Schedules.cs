/*
 * Holds the in-memory list of service schedules and answers two queries over it: which schedule is
 * first active at a given time, in list order, and whether any schedule is enabled.
 */
using System;
using System.Collections.Generic;
using System.Linq;

using EvneNo.Server.Data.ServiceJobs;

namespace EvneNo.ServerService
{
    public class Schedules
    {
        public List<ServiceSchedule> SchedulesList { get; private set; }

        public Schedules()
        {
            SchedulesList = new List<ServiceSchedule>();
        }

        public ServiceSchedule GetFirstActive(DateTime now)
        {
            return SchedulesList.FirstOrDefault(s => s.IsActive(now));
        }

        public bool HasSchedules
        {
            get { return SchedulesList.FirstOrDefault(s => s.Enabled) != null; }
        }
    }
}
