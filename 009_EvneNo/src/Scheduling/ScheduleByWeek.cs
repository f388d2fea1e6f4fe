using System;
using System.Collections.Generic;

namespace EvneNo.Scheduling
{
    /// <summary>
    /// Runs on the given days of every WeeksInterval-th week (weeks begin on Sunday), counted from the start boundary's week.
    /// </summary>
    public class ScheduleByWeek
    {
        public ScheduleByWeek()
        {
            DaysOfWeek = new List<DayOfWeek>();
        }

        public int WeeksInterval { get; set; }

        public List<DayOfWeek> DaysOfWeek { get; set; }

        internal bool IsRunDay(DateTime day, DateTime startDay)
        {
            int week = ((day - startDay).Days + (int)startDay.DayOfWeek) / 7;
            return DaysOfWeek.Contains(day.DayOfWeek) && week % WeeksInterval == 0;
        }
    }
}
