using System;
using System.Xml.Serialization;
using EvneNo.Scheduling;
using EvneNo.Serialization;

namespace EvneNo.Server.Data.ServiceJobs
{
    /// <summary>
    /// When a job of the server service runs. The definition (the schedule and StopTask) is stored as XML
    /// in ServiceSchedules; the other members come from that table's columns and the job it points to.
    /// </summary>
    public class ServiceSchedule : Schedule
    {
        public ServiceSchedule()
        {
            Enabled = true;
        }

        public static ServiceSchedule FromXmlString(string xml)
        {
            return Serializer.Deserialize<ServiceSchedule>(xml);
        }

        /// <summary>
        /// What is done with the jobs under way when the scheduled one starts.
        /// </summary>
        public StopTask StopTask { get; set; }

        [XmlIgnore]
        public bool Enabled { get; set; }

        [XmlIgnore]
        public int ScheduleId { get; set; }

        /// <summary>
        /// The queued job that runs; null when the schedule runs a job of JobType itself.
        /// </summary>
        [XmlIgnore]
        public int? JobId { get; set; }

        [XmlIgnore]
        public JobTypes JobType { get; set; }

        [XmlIgnore]
        public DateTime? StartRun { get; set; }

        [XmlIgnore]
        public DateTime? LastRun { get; set; }

        public bool IsActive(DateTime now)
        {
            return Enabled && IsActive(now, LastRun);
        }

        public void UpdateLastRun(DateTime startTime, DateTime endTime)
        {
            StartRun = startTime;
            LastRun = endTime;
        }
    }
}
