using System;
using System.Xml;
using System.Xml.Serialization;

namespace EvneNo.Scheduling
{
    /// <summary>
    /// Repeats a run every Interval for Duration after it; without Duration, indefinitely.
    /// </summary>
    public class Repetition
    {
        [XmlIgnore]
        public TimeSpan Interval { get; set; }

        [XmlIgnore]
        public TimeSpan? Duration { get; set; }

        /// <summary>
        /// Interval in XML (xs:duration).
        /// </summary>
        [XmlElement("Interval")]
        public string IntervalString
        {
            get { return XmlConvert.ToString(Interval); }
            set { Interval = XmlConvert.ToTimeSpan(value); }
        }

        /// <summary>
        /// Duration in XML (xs:duration); left out when indefinite.
        /// </summary>
        [XmlElement("Duration")]
        public string DurationString
        {
            get { return Duration == null ? null : XmlConvert.ToString(Duration.Value); }
            set { Duration = value == null ? (TimeSpan?)null : XmlConvert.ToTimeSpan(value); }
        }

        /// <summary>
        /// The latest repeated run, not later than time, of the run that started at start.
        /// </summary>
        internal DateTime GetLastRunTime(DateTime start, DateTime time)
        {
            if (Interval <= TimeSpan.Zero)
            {
                return start;
            }
            long count = (time - start).Ticks / Interval.Ticks;
            if (Duration != null)
            {
                // runs lie within the duration: count * Interval < Duration
                count = Math.Max(0, Math.Min(count, (Duration.Value.Ticks - 1) / Interval.Ticks));
            }
            return start.AddTicks(count * Interval.Ticks);
        }

        public override string ToString()
        {
            return Duration == null
                ? string.Format("repeated every {0}", Interval)
                : string.Format("repeated every {0} for {1}", Interval, Duration.Value);
        }
    }
}
