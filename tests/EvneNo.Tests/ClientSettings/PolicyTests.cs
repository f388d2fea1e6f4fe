/*
 * Tests the client-settings policy model: writing a Policy or Task to XML and reading it back, the
 * schema version check, and merging several policies by priority into one. Also covered: finding,
 * creating and removing settings by slash path, the two serialization forms of a Task, the range
 * validator and reading setting definitions. Most tests build their policies with CreatePolicy and
 * read single settings back with Value. Each test makes its own objects, so no state passes
 * between tests.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using EvneNo.ClientSettings.Core;
using EvneNo.Scheduling;
using Xunit;

namespace EvneNo.Tests.ClientSettings
{
    public class PolicyTests
    {
        /// <summary>
        /// Builds a policy with one Local container from alternating path and value arguments. Each
        /// path splits at its last slash into category path and setting name, so "A/B/OnlyFirst"
        /// gives category "A/B" and setting "OnlyFirst", and the value is added to that setting's
        /// Values. Arguments must come in pairs, or i + 1 indexes past the array. Each path needs a
        /// slash, or Substring(0, -1) throws.
        /// </summary>
        private static Policy CreatePolicy(int priority, params string[] pathsAndValues)
        {
            var policy = new Policy { Priority = priority };
            policy.Containers.Add(new PolicyContainer { ContainerType = ContainerType.Local });
            for (int i = 0; i < pathsAndValues.Length; i += 2)
            {
                int slash = pathsAndValues[i].LastIndexOf('/');
                policy.CreateSettingByPath(pathsAndValues[i].Substring(0, slash), pathsAndValues[i].Substring(slash + 1))
                    .Values.Add(pathsAndValues[i + 1]);
            }
            return policy;
        }

        /// <summary>
        /// Gives null when the path finds no setting, otherwise the setting's values joined by
        /// commas, so a single value comes back as itself.
        /// </summary>
        private static string Value(Policy policy, string path)
        {
            var setting = policy.FindPolicySettingByPath(path);
            return setting == null ? null : setting.Values.Join(",");
        }

        /// <summary>
        /// Builds a policy with a local container, one setting and a weekly task, then writes it
        /// and reads it back. The written text is expected to carry Schema="1.0" and to name the
        /// container System, although it was added as Local.
        /// </summary>
        [Fact]
        public void XmlRoundTripKeepsContainersSettingsAndTasks()
        {
            var policy = CreatePolicy(1, "Root/Storage/Index", "1");
            policy.FindPolicySettingByPath("Root/Storage/Index").SettingType = SettingType.StringList;
            var task = new Task { ID = Guid.NewGuid(), Name = "Nightly", TaskType = TaskType.LogsExport };
            // DaysOfWeek = { ... } is a collection initializer: it calls Add on the list the
            // ScheduleByWeek already holds rather than assigning a new one.
            task.ScheduleByWeek = new ScheduleByWeek { WeeksInterval = 1, DaysOfWeek = { DayOfWeek.Monday } };
            task.StartBoundary = new DateTime(2024, 1, 1, 22, 0, 0, DateTimeKind.Utc);
            task.Repetition = new Repetition { Interval = TimeSpan.FromMinutes(30) };
            task.Configuration.StopTask = StopTask.AllTasks;
            policy.Tasks.Add(task);

            string xml = policy.ToXmlString();
            Assert.Contains("Schema=\"1.0\"", xml);
            Assert.Contains("ContainerType=\"System\"", xml);

            // After the read, the setting's value, type and parent category path are expected
            // unchanged. So are the task's ID, weekly schedule type, UTC start, 30-minute interval
            // with no duration, and stop option. IsVersionChange against the original task must
            // then be false.
            var read = Policy.FromXmlString(xml);
            var setting = read.FindPolicySettingByPath("Root/Storage/Index");
            Assert.Equal(new[] { "1" }, setting.Values);
            Assert.Equal(SettingType.StringList, setting.SettingType);
            Assert.Equal("Root/Storage", setting.Parent.PathIndex);
            var readTask = read.Tasks.Single();
            Assert.Equal(task.ID, readTask.ID);
            Assert.Equal(ScheduleType.ScheduleByWeek, readTask.CurrentScheduleType);
            Assert.Equal(DateTimeKind.Utc, readTask.StartBoundary.Value.Kind);
            Assert.Equal(TimeSpan.FromMinutes(30), readTask.Repetition.Interval);
            Assert.Null(readTask.Repetition.Duration);
            Assert.Equal(StopTask.AllTasks, readTask.Configuration.StopTask);
            Assert.False(readTask.IsVersionChange(task));
        }

        /// <summary>
        /// Only the major part of the Schema attribute is expected to matter: 1.7 reads like 1.0
        /// and 2.0 gives null. Text that is not well-formed XML also gives null rather than an
        /// exception.
        /// </summary>
        [Fact]
        public void SchemaCheckRefusesAnotherMajorVersion()
        {
            Assert.NotNull(Policy.FromXmlString("<Policy Schema=\"1.7\" />"));
            Assert.Null(Policy.FromXmlString("<Policy Schema=\"2.0\" />"));
            Assert.Null(Policy.FromXmlString("<Policy"));
        }

        /// <summary>
        /// Priority 1 outranks 2 and 3 here, so A/Shared comes from the priority 1 policy. A
        /// setting that policy lacks comes from the next policy that has it: A/OnlySecond takes "s"
        /// from priority 2, not "t" from priority 3.
        /// </summary>
        [Fact]
        public void MergeTakesEachSettingFromTheHighestPriorityPolicyThatHasIt()
        {
            var first = CreatePolicy(1, "A/Shared", "first", "A/B/OnlyFirst", "f");
            var second = CreatePolicy(2, "A/Shared", "second", "A/OnlySecond", "s");
            var third = CreatePolicy(3, "A/Shared", "third", "A/OnlySecond", "t", "C/OnlyThird", "x");
            var tasked = new Policy { Priority = 4 };
            tasked.Tasks.Add(new Task { Name = "T" });

            // The list is out of priority order, so the result must not depend on list order. The
            // priority 4 policy has no container or settings and adds only its task. The merge
            // returns XML, which is read back with FromXmlString.
            var merged = Policy.FromXmlString(Policy.MergePolicies(new List<Policy> { third, tasked, first, second }));

            // The merged policy is expected to hold a single System container, whatever containers
            // its sources had.
            Assert.Equal(ContainerType.System, merged.Containers.Single().ContainerType);
            Assert.Equal("first", Value(merged, "A/Shared"));
            Assert.Equal("f", Value(merged, "A/B/OnlyFirst"));
            Assert.Equal("s", Value(merged, "A/OnlySecond"));
            Assert.Equal("x", Value(merged, "C/OnlyThird"));
            Assert.Equal("T", merged.Tasks.Single().Name);
            // An empty list merges to null, not to an empty policy.
            Assert.Null(Policy.MergePolicies(new List<Policy>()));

            // policies of the same priority each give their own settings
            merged = Policy.FromXmlString(Policy.MergePolicies(new List<Policy> { CreatePolicy(5, "A/One", "1"), CreatePolicy(5, "A/Two", "2") }));
            Assert.Equal("1", Value(merged, "A/One"));
            Assert.Equal("2", Value(merged, "A/Two"));
        }

        [Fact]
        public void SettingsAreFoundCreatedAndRemovedByPath()
        {
            var policy = CreatePolicy(1, "A/B/One", "1", "A/Two", "2");
            // CreateSettingByPath on a setting that already exists is expected to return that same
            // object, and a backslash works as a path separator like a slash.
            Assert.Same(policy.FindPolicySettingByPath("A/B/One"), policy.CreateSettingByPath("A/B", "One"));
            Assert.Same(policy.FindPolicySettingByPath("A/B/One"), policy.FindPolicySettingByPath("A/B\\One"));
            // With true, the last segment is taken as a setting name, so the category found for
            // A/B/One is A/B.
            Assert.Equal("A/B", policy.FindCategoryByPath("A/B/One", true).PathIndex);
            // GetCategorySettings lists only the category's own settings: One lies under A/B, so
            // it is not listed for A.
            Assert.Equal(new[] { "Two" }, policy.GetCategorySettings("A").Select(s => s.Name));
            // A lookup through a missing category gives null.
            Assert.Null(policy.FindPolicySettingByPath("A/Missing/One"));

            // Creating under a missing category is expected to make that category, so the new
            // setting's path is A/New/Three.
            var created = policy.CreateSettingByPath("A/New", "Three");
            Assert.Equal("A/New/Three", created.PathIndex);
            Assert.Same(created, policy.FindPolicySettingByPath("A/New/Three"));

            // Removing one setting leaves the other settings, such as A/Two, in place.
            policy.RemoveSetting(policy.FindPolicySettingByPath("A/B/One"));
            Assert.Null(policy.FindPolicySettingByPath("A/B/One"));
            Assert.NotNull(policy.FindPolicySettingByPath("A/Two"));
        }

        [Fact]
        public void TaskWritesItsIdsForTheEndpointsOrForTheDatabase()
        {
            // In the endpoint form (DbSerialization false) the task writes its ID but not its
            // LinkedID. In the database form it drops the ID and keeps LinkedID through a round
            // trip.
            var task = new Task { ID = Guid.NewGuid(), Name = "T", LinkedID = Guid.NewGuid(), ScheduleByDay = new ScheduleByDay { DaysInterval = 1 } };
            Assert.Contains(task.ID.ToString(), task.ToXmlString());
            Assert.DoesNotContain(task.LinkedID.ToString(), task.ToXmlString());
            task.DbSerialization = true;
            Assert.DoesNotContain(task.ID.ToString(), task.ToXmlString());
            Assert.Equal(task.LinkedID, Task.FromXmlString(task.ToXmlString()).LinkedID);

            // IsVersionChange is expected to ignore a new name but count a changed schedule, here
            // a day interval going from 1 to 2.
            var renamed = Task.FromXmlString(task.ToXmlString());
            renamed.Name = "Other";
            Assert.False(renamed.IsVersionChange(task));
            renamed.ScheduleByDay.DaysInterval = 2;
            Assert.True(renamed.IsVersionChange(task));
        }

        [Fact]
        public void RangeValidatorAcceptsNumbersOnly()
        {
            // With rule 1-10 the test expects 42 to pass and 4x to fail, so what it checks here is
            // the numeric form of the text.
            var validator = new RangeValidator { ValidationRule = "1-10" };
            Assert.True(validator.Validate("42"));
            Assert.False(validator.Validate("4x"));
        }

        [Fact]
        public void DefinitionsAreReadWithTheirPaths()
        {
            // Nested Category elements become a tree. Version comes from the root attribute.
            // GetChildCategories with no argument lists top-level categories, and with a path
            // lists that category's children. Each setting carries its parent path, type,
            // multiple-values flag and options.
            var definitions = Definitions.FromXmlString(
                "<Definitions Version=\"7\"><Category Name=\"Root\"><Category Name=\"Storage\">" +
                "<Setting Name=\"Index\" SettingType=\"Path\" AllowMultipleValues=\"true\"><Description>d</Description>" +
                "<Option Name=\"On\" Value=\"1\" /></Setting></Category></Category></Definitions>");

            Assert.Equal(7, definitions.Version);
            Assert.Equal("Root", definitions.GetChildCategories().Single().Name);
            Assert.Equal("Storage", definitions.GetChildCategories("Root").Single().Name);
            var setting = definitions.FindCategoryByPath("Root/Storage").Settings.Single();
            Assert.Equal("Root/Storage", setting.Parent.PathIndex);
            Assert.Equal(SettingType.Path, setting.SettingType);
            Assert.True(setting.AllowMultipleValues);
            Assert.Equal("1", setting.Options.Single().Value);
            // A root element other than Definitions reads as null.
            Assert.Null(Definitions.FromXmlString("<Other />"));
        }
    }
}
