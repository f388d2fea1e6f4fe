using System.Xml.Serialization;

namespace EvneNo.Scheduling
{
    /// <summary>
    /// Runs every DaysInterval days from the start boundary; once when DaysInterval is 0.
    /// </summary>
    public class ScheduleByDay
    {
        public int DaysInterval { get; set; }

        [XmlIgnore]
        public bool IsRunOnce
        {
            get { return DaysInterval == 0; }
        }
    }
}
