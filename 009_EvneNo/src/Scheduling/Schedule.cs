using System;
using System.Xml.Serialization;
using EvneNo.Serialization;

namespace EvneNo.Scheduling
{
    /// <summary>
    /// When something runs: the boundaries, one trigger (by day, week or month) and an optional repetition.
    /// A run starts at the start boundary's time of day on each day of the trigger. A boundary in UTC
    /// (synchronized across time zones) is compared in local time.
    /// </summary>
    public class Schedule : XmlSerializable
    {
        /// <summary>
        /// Days a search for a monthly run goes back: four years hold every day of every month.
        /// </summary>
        const int MonthlySearchDays = 4 * 365 + 1;

        ScheduleByDay scheduleByDay;
        ScheduleByWeek scheduleByWeek;
        ScheduleByMonth scheduleByMonth;

        public DateTime? StartBoundary { get; set; }

        public bool ShouldSerializeStartBoundary()
        {
            return StartBoundary != null;
        }

        public DateTime? EndBoundary { get; set; }

        public bool ShouldSerializeEndBoundary()
        {
            return EndBoundary != null;
        }

        /// <summary>
        /// Setting a trigger clears the other ones.
        /// </summary>
        public ScheduleByDay ScheduleByDay
        {
            get { return scheduleByDay; }
            set
            {
                ClearTriggers();
                scheduleByDay = value;
            }
        }

        public ScheduleByWeek ScheduleByWeek
        {
            get { return scheduleByWeek; }
            set
            {
                ClearTriggers();
                scheduleByWeek = value;
            }
        }

        public ScheduleByMonth ScheduleByMonth
        {
            get { return scheduleByMonth; }
            set
            {
                ClearTriggers();
                scheduleByMonth = value;
            }
        }

        public Repetition Repetition { get; set; }

        [XmlIgnore]
        public ScheduleType CurrentScheduleType
        {
            get
            {
                if (scheduleByDay != null)
                {
                    return ScheduleType.ScheduleByDay;
                }
                if (scheduleByWeek != null)
                {
                    return ScheduleType.ScheduleByWeek;
                }
                if (scheduleByMonth != null)
                {
                    return ScheduleType.ScheduleByMonth;
                }
                return ScheduleType.None;
            }
        }

        void ClearTriggers()
        {
            scheduleByDay = null;
            scheduleByWeek = null;
            scheduleByMonth = null;
        }

        static DateTime ToLocal(DateTime time)
        {
            return time.Kind == DateTimeKind.Utc ? time.ToLocalTime() : time;
        }

        /// <summary>
        /// Tells whether the schedule is due: it has a run after lastRun (null: never run) and not later than now.
        /// </summary>
        public bool IsActive(DateTime now, DateTime? lastRun)
        {
            DateTime? runTime = GetLastRunTime(now);
            return runTime != null && (lastRun == null || runTime.Value > lastRun.Value);
        }

        /// <summary>
        /// The latest run not later than time and the end boundary; null when there is none.
        /// </summary>
        public DateTime? GetLastRunTime(DateTime time)
        {
            DateTime start = StartBoundary == null ? DateTime.MinValue : ToLocal(StartBoundary.Value);
            if (EndBoundary != null && ToLocal(EndBoundary.Value) < time)
            {
                time = ToLocal(EndBoundary.Value);
            }
            if (time < start)
            {
                return null;
            }

            DateTime? day = GetLastRunDay(time.Date, start.Date);
            if (day != null && day.Value + start.TimeOfDay > time)
            {
                // today's run is still to come; the start day's run is not, so day is after it
                day = GetLastRunDay(day.Value.AddDays(-1), start.Date);
            }
            if (day == null)
            {
                return null;
            }

            DateTime run = day.Value + start.TimeOfDay;
            return Repetition == null ? run : Repetition.GetLastRunTime(run, time);
        }

        /// <summary>
        /// The latest day of the trigger from startDay to day.
        /// </summary>
        DateTime? GetLastRunDay(DateTime day, DateTime startDay)
        {
            switch (CurrentScheduleType)
            {
                case ScheduleType.ScheduleByDay:
                    if (ScheduleByDay.IsRunOnce)
                    {
                        return startDay;
                    }
                    int days = (day - startDay).Days;
                    return startDay.AddDays(days - days % ScheduleByDay.DaysInterval);
                case ScheduleType.ScheduleByWeek:
                    return FindRunDay(day, startDay, 7 * ScheduleByWeek.WeeksInterval, d => ScheduleByWeek.IsRunDay(d, startDay));
                case ScheduleType.ScheduleByMonth:
                    return FindRunDay(day, startDay, MonthlySearchDays, ScheduleByMonth.IsRunDay);
                default:
                    return null;
            }
        }

        static DateTime? FindRunDay(DateTime day, DateTime startDay, int searchDays, Func<DateTime, bool> isRunDay)
        {
            int daysFromStart = (day - startDay).Days;
            for (int i = 0; i < searchDays && i <= daysFromStart; i++)
            {
                if (isRunDay(day.AddDays(-i)))
                {
                    return day.AddDays(-i);
                }
            }
            return null;
        }

        /// <summary>
        /// The trigger and repetition in words.
        /// </summary>
        public string ScheduleToString()
        {
            string text;
            switch (CurrentScheduleType)
            {
                case ScheduleType.ScheduleByDay:
                    text = ScheduleByDay.IsRunOnce ? "Once" : string.Format("Every {0} day(s)", ScheduleByDay.DaysInterval);
                    break;
                case ScheduleType.ScheduleByWeek:
                    text = string.Format("Every {0} week(s) on {1}", ScheduleByWeek.WeeksInterval, ScheduleByWeek.DaysOfWeek.Join(", "));
                    break;
                case ScheduleType.ScheduleByMonth:
                    text = string.Format("Monthly on day(s) {0} of {1}",
                        ScheduleByMonth.DaysOfMonth.Join(",", day => day <= 31 ? day.ToString() : EnumUtility.GetNameFromValue((SpecialDays)day)),
                        ScheduleByMonth.Months.Join(",", month => EnumUtility.GetNameFromValue(month).Substring(0, 3)));
                    break;
                default:
                    text = "Not scheduled";
                    break;
            }
            return Repetition == null ? text : text + ", " + Repetition;
        }

        /// <summary>
        /// The start and end boundaries in words; empty when there are none.
        /// </summary>
        public string BoundariesToString()
        {
            string start = StartBoundary == null ? null : "from " + BoundaryToString(StartBoundary.Value);
            string end = EndBoundary == null ? null : "until " + BoundaryToString(EndBoundary.Value);
            return string.Join(" ", new[] { start, end }).Trim();
        }

        static string BoundaryToString(DateTime boundary)
        {
            return boundary.ToString("g") + (boundary.Kind == DateTimeKind.Utc ? " UTC" : string.Empty);
        }

        public override string ToString()
        {
            string boundaries = BoundariesToString();
            return boundaries.Length == 0 ? ScheduleToString() : ScheduleToString() + ", " + boundaries;
        }
    }
}
