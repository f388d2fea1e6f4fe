/*
 * Numbers every job type except ExportReport from 0 upward, once at type load, and stores the
 * result in List. If EnumUtility lists A, ExportReport, B, List holds (0, A) and (1, B).
 */
using System.Collections.Generic;

namespace EvneNo.Server.Data.ServiceJobs
{
    public static class ServerServiceCommands
    {
        private static List<Pair<int, JobTypes>> GetList()
        {
            var result = new List<Pair<int, JobTypes>>();
            int i = 0;
            foreach (var pair in EnumUtility.GetValuesAsList<JobTypes>())
            {
                var jobType = (JobTypes)pair.First;
                if (jobType == JobTypes.ExportReport) continue;
                result.Add(new Pair<int, JobTypes>(i++, jobType));
            }

            return result;
        }

        public static readonly List<Pair<int, JobTypes>> List = GetList();
    }
}
