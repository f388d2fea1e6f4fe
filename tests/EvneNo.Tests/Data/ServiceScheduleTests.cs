/*
 * Round-trips a daily service schedule through its XML form, then checks that IsActive follows the
 * last run and the Enabled flag.
 */
using System;
using EvneNo.Scheduling;
using EvneNo.Server.Data.ServiceJobs;
using Xunit;

namespace EvneNo.Tests.Data
{
    public class ServiceScheduleTests
    {
        [Fact]
        public void DefinitionRoundTripsAndDueRuleHonoursEnabledAndLastRun()
        {
            var schedule = new ServiceSchedule
            {
                StartBoundary = new DateTime(2024, 1, 1, 2, 0, 0),
                ScheduleByDay = new ScheduleByDay { DaysInterval = 1 },
                StopTask = StopTask.AllTasks,
                ScheduleId = 5,
                JobId = 7
            };

            // Only the definition goes into the XML: the text form and StopTask survive, while
            // JobId is expected back as null.
            var copy = ServiceSchedule.FromXmlString(schedule.ToXmlString());

            Assert.Equal(schedule.ToString(), copy.ToString());
            Assert.Equal(StopTask.AllTasks, copy.StopTask);
            Assert.Equal(0, copy.ScheduleId); // kept in the table's columns, not in the definition
            Assert.Null(copy.JobId);
            // XML that is not a schedule yields null rather than a schedule.
            Assert.Null(ServiceSchedule.FromXmlString("<NoSchedule/>"));

            var now = new DateTime(2024, 3, 1, 3, 0, 0);
            Assert.True(copy.IsActive(now));
            // With a daily interval, a run that ended 50 minutes ago makes it not due now but due
            // a day later; setting Enabled to false makes it not due then either.
            copy.UpdateLastRun(now.AddMinutes(-55), now.AddMinutes(-50));
            Assert.False(copy.IsActive(now));
            Assert.True(copy.IsActive(now.AddDays(1)));
            copy.Enabled = false;
            Assert.False(copy.IsActive(now.AddDays(1)));
        }
    }
}
