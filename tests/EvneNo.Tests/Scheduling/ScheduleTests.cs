/*
 * Exercises Schedule's two questions. IsActive asks whether a run is due at a time, given the last
 * run (null for none). GetLastRunTime asks for the latest run time at or before a time, or null.
 * The tests cover daily, weekly and monthly recurrence, StartBoundary and EndBoundary, a UTC
 * start, a zero-day interval and Repetition inside a run. They also cover an XML round trip. At
 * fixes the year and seconds, so every expected time is exact.
 */
using System;
using EvneNo.Scheduling;
using Xunit;

namespace EvneNo.Tests.Scheduling
{
    public class ScheduleTests
    {
        private static DateTime At(int month, int day, int hour, int minute = 0)
        {
            return new DateTime(2024, month, day, hour, minute, 0);
        }

        [Fact]
        public void DailyScheduleIsDueOnceOnEachIntervalDayAfterItsStartTime()
        {
            var schedule = new Schedule { StartBoundary = At(1, 1, 10), ScheduleByDay = new ScheduleByDay { DaysInterval = 2 } };

            // Before StartBoundary nothing is due. At StartBoundary, with no last run, the first
            // run is due.
            Assert.False(schedule.IsActive(At(1, 1, 9), null));
            Assert.True(schedule.IsActive(At(1, 1, 10), null));
            // With a two-day interval and a run at the start, the next day isn't due. The day
            // after is due only from the start's time of day. Once that run is recorded, a later
            // hour of the same day isn't due again.
            Assert.False(schedule.IsActive(At(1, 2, 12), At(1, 1, 10)));
            Assert.False(schedule.IsActive(At(1, 3, 9, 59), At(1, 1, 10)));
            Assert.True(schedule.IsActive(At(1, 3, 10), At(1, 1, 10)));
            Assert.False(schedule.IsActive(At(1, 3, 11), At(1, 3, 10)));

            // An end boundary before the second run leaves the first run as the last one, however
            // late the query time.
            schedule.EndBoundary = At(1, 2, 0);
            Assert.Equal(At(1, 1, 10), schedule.GetLastRunTime(At(1, 9, 10)));

            // A UTC start is answered in local time. The next day's run is reported at the local
            // clock time the start converts to, whatever the machine's zone.
            var utc = new DateTime(2024, 1, 1, 10, 0, 0, DateTimeKind.Utc);
            schedule = new Schedule { StartBoundary = utc, ScheduleByDay = new ScheduleByDay { DaysInterval = 1 } };
            Assert.Equal(utc.ToLocalTime().AddDays(1), schedule.GetLastRunTime(utc.ToLocalTime().AddDays(1).AddMinutes(1)));

            // With no StartBoundary and a zero interval the schedule runs once. It is due with no
            // last run and not due again, even months later.
            var once = new Schedule { ScheduleByDay = new ScheduleByDay { DaysInterval = 0 } };
            Assert.True(once.IsActive(At(1, 1, 0), null));
            Assert.False(once.IsActive(At(6, 1, 0), At(1, 1, 0)));
        }

        [Fact]
        public void WeeklyScheduleRunsOnItsDaysOfEveryIntervalWeek()
        {
            // 2024-01-07 is a Sunday: weeks of Jan 7 and Jan 21 run, the week of Jan 14 doesn't
            var schedule = new Schedule { StartBoundary = At(1, 7, 8) };
            schedule.ScheduleByWeek = new ScheduleByWeek { WeeksInterval = 2, DaysOfWeek = { DayOfWeek.Monday, DayOfWeek.Friday } };

            // With a two-week interval the skipped week has no runs. So the first week's Friday
            // stays the last run until the third week's Monday reaches the start's time of day.
            // From that moment the Monday run counts.
            Assert.Equal(At(1, 12, 8), schedule.GetLastRunTime(At(1, 20, 12)));
            Assert.Equal(At(1, 12, 8), schedule.GetLastRunTime(At(1, 22, 7)));
            Assert.Equal(At(1, 22, 8), schedule.GetLastRunTime(At(1, 22, 8)));
            // On the start week's Monday, before the start's time of day, no run has happened yet,
            // so the result is null.
            Assert.Null(schedule.GetLastRunTime(At(1, 8, 7)));
        }

        [Fact]
        public void MonthlyScheduleRunsOnItsDaysAndTheLastDayOfItsMonths()
        {
            var schedule = new Schedule { StartBoundary = At(1, 1, 6) };
            // SpecialDays.Last, cast to int and listed beside 15, stands for the last day of each
            // listed month.
            schedule.ScheduleByMonth = new ScheduleByMonth { DaysOfMonth = { 15, (int)SpecialDays.Last }, Months = { Month.February } };

            // Only February is listed. A run falls on the 15th and then on its last day, the 29th
            // in At's leap year. That stays the last run until the next February.
            Assert.Equal(At(2, 15, 6), schedule.GetLastRunTime(At(2, 20, 0)));
            Assert.Equal(At(2, 29, 6), schedule.GetLastRunTime(At(3, 10, 0)));
            Assert.Equal(At(2, 29, 6), schedule.GetLastRunTime(new DateTime(2025, 1, 31)));
            // Before the first listed day there is no run.
            Assert.Null(schedule.GetLastRunTime(At(2, 14, 0)));
        }

        [Fact]
        public void RepetitionRepeatsARunWithinItsDuration()
        {
            var schedule = new Schedule { StartBoundary = At(1, 1, 9), ScheduleByDay = new ScheduleByDay { DaysInterval = 1 } };
            // Each daily run repeats every 30 minutes for two hours from its start time.
            schedule.Repetition = new Repetition { Interval = TimeSpan.FromMinutes(30), Duration = TimeSpan.FromHours(2) };

            // A 9:00 run with 30-minute steps and a two-hour duration gives 9:00, 9:30, 10:00 and
            // 10:30. The end at 11:00 doesn't count, so any later time returns 10:30.
            Assert.Equal(At(1, 2, 9, 30), schedule.GetLastRunTime(At(1, 2, 9, 50)));
            Assert.Equal(At(1, 2, 10, 30), schedule.GetLastRunTime(At(1, 2, 13)));
            // A repetition that falls after the last run makes the schedule due again.
            Assert.True(schedule.IsActive(At(1, 2, 9, 50), At(1, 2, 9, 10)));

            // With no duration, repetitions go on through the day: at 13:10 the latest one is
            // 13:00.
            schedule.Repetition.Duration = null;
            Assert.Equal(At(1, 2, 13), schedule.GetLastRunTime(At(1, 2, 13, 10)));

            // The repetition and the daily interval must survive a write to XML and a read back
            // through Serializer.
            var read = (Schedule)EvneNo.Serialization.Serializer.Deserialize<Schedule>(schedule.ToXmlString());
            Assert.Equal(TimeSpan.FromMinutes(30), read.Repetition.Interval);
            Assert.Equal(1, read.ScheduleByDay.DaysInterval);
        }
    }
}
