/*
 * A monthly trigger that Schedule tests one day at a time while it searches back from a given day
 * for the latest run day.
 */
using System;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace EvneNo.Scheduling
{
    /// <summary>
    /// Runs on the given days (1 - 31 or SpecialDays) of the given months.
    /// </summary>
    public class ScheduleByMonth
    {
        public ScheduleByMonth()
        {
            // Both lists start empty, so a new trigger matches no day until months and days are
            // added.
            DaysOfMonth = new List<int>();
            Months = new List<Month>();
        }

        [XmlArrayItem("Day")]
        public List<int> DaysOfMonth { get; set; }

        public List<Month> Months { get; set; }

        internal bool IsRunDay(DateTime day)
        {
            // SpecialDays.Last (32) matches the final day of any month, e.g. 30 April or 29
            // February in a leap year, while a listed 31 never matches in a 30-day month.
            bool isLastDay = day.Day == DateTime.DaysInMonth(day.Year, day.Month);
            return Months.Contains((Month)day.Month)
                && (DaysOfMonth.Contains(day.Day) || (isLastDay && DaysOfMonth.Contains((int)SpecialDays.Last)));
        }
    }
}
