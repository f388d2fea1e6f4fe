/*
 * Stores client tasks as serialized XML rows and links them to policies through the task
 * associations table, using a caller-supplied DataHelper for every query. Changes to a task's
 * definition can bump the version of each linked policy through PoliciesDataHandler.UpdatePolicy,
 * which also flags endpoints for recalculation. Creating a task either links it to an existing
 * policy, or builds an unnamed Task-type policy with priority -1 and associates that policy with
 * an endpoint or tag element. Read helpers deserialize stored definitions and return them through
 * callbacks or TaskInfo lists.
 */
using System;
using System.Collections.Generic;
using System.Data;
using EvneNo.ClientSettings.Core;
using EvneNo.Server.Data;
using EvneNo.Server.Data.Processing;
using EvneNo.Server.Data.SqlBuilder;
using EvneNo.Serialization;

namespace EvneNo.Console.Processing.Management
{
    public static class TasksDataHandler
    {
        private const string SpCreateTask = "Console_CreateClientTask";

        private static Guid? GetTaskPolicyId(DataHelper db, Guid taskId)
        {
            var sql = new SqlSelect(DbSchema.ClientTasksAssociations);
            sql.AddField(DbSchema.ClientTasksAssociations.PolicyId);
            sql.Where.Add(DbSchema.ClientTasksAssociations.ClientTaskId, SqlComparisonOperator.Equals, taskId.ToString());
            sql.Where.Add(DbSchema.ClientTasksAssociations.Type, SqlComparisonOperator.Equals, (int)DataAssociationType.Task);
            using (var reader = new RowReader(sql, CommandBehavior.SingleRow, db))
                if (reader.Read())
                    return reader.GetNGuid(0);
            return null;
        }

        public static Task LoadTask(DataHelper db, Guid id)
        {
            var sql = new SqlSelect(DbSchema.ClientTasks);
            sql.AddField(DbSchema.ClientTasks.Name);
            sql.AddField(DbSchema.ClientTasks.Definition);
            sql.Where.Add(DbSchema.ClientTasks.Id, SqlComparisonOperator.Equals, id.ToString());
            using (var reader = new RowReader(sql, CommandBehavior.SingleRow, db))
                if (reader.Read())
                {
                    // A missing row and XML that fails to deserialize both end in the
                    // ApplicationException below. The name comes from its own column, not from the
                    // XML.
                    var task = Task.FromXmlString(reader.GetString(1));
                    if (task != null)
                    {
                        task.ID = id;
                        task.Name = reader.GetString(0);
                        return task;
                    }
                }
            throw new ApplicationException(String.Format("The task with ID {0} could not be found or serialized", id));
        }

        private static bool UpdateAssociatedPolicies(DataHelper db, Guid taskId)
        {
            var sql = new SqlSelect(DbSchema.ClientTasksAssociations);
            sql.AddField(DbSchema.ClientTasksAssociations.PolicyId);
            sql.Where.Add(DbSchema.ClientTasksAssociations.ClientTaskId, SqlComparisonOperator.Equals, taskId.ToString());
            var policyIds = new List<Guid>();
            // IDs are collected and the reader disposed before any update runs, so no update
            // executes while the reader is open. The first failed update stops the loop and
            // returns false, and earlier updates stay in place.
            using (var reader = new RowReader(sql, db))
                while (reader.Read())
                    policyIds.Add(reader.GetGuid(0));
            foreach (var policyId in policyIds)
                if (!PoliciesDataHandler.UpdatePolicy(db, null, policyId, true))
                    return false;
            return true;
        }

        internal static bool RemoveTask(DataHelper db, Guid id, bool updatePolicies)
        {
            // Linked policies are versioned before the delete; if any update fails, the task row
            // is kept and false is returned.
            if (updatePolicies && !UpdateAssociatedPolicies(db, id))
                return false;
            var sql = new SqlDelete(DbSchema.ClientTasks);
            sql.Where.Add(DbSchema.ClientTasks.Id, SqlComparisonOperator.Equals, id.ToString());
            return (db.ExecuteNonQuery(sql) == 1);
        }

        internal static bool UpdateTask(DataHelper db, Task task, bool updatePolicies)
        {
            // Throws through LoadTask when the stored task is missing or unreadable.
            var oldTask = LoadTask(db, task.ID);
            var sql = new SqlUpdate(DbSchema.ClientTasks);
            if (!task.Name.Equals(oldTask.Name))
                sql.AddField(DbSchema.ClientTasks.Name, task.Name);
            // Only a version change rewrites the definition, bumping linked policies first if
            // requested; a name-only change updates just the Name column.
            if (task.IsVersionChange(oldTask))
            {
                if (updatePolicies && !UpdateAssociatedPolicies(db, task.ID))
                    return false;
                // Set before ToXmlString so the text is serialized with this flag on, as in
                // CreateTask.
                task.DbSerialization = true;
                sql.AddField(DbSchema.ClientTasks.Definition, task.ToXmlString());
            }
            // When nothing changed no statement runs and the result is true.
            if (sql.Fields.Count > 0)
            {
                sql.Where.Add(DbSchema.ClientTasks.Id, SqlComparisonOperator.Equals, task.ID.ToString());
                if (db.ExecuteNonQuery(sql) != 1)
                    return false;
            }
            return true;
        }

        private static void CreateTask(DataHelper db, Task task)
        {
            task.DbSerialization = true;
            // Fills the task's ID from the procedure's scalar result, so callers read task.ID
            // afterwards.
            task.ID = db.ExecuteStoredProcedureScalar<Guid>(SpCreateTask, task.Name, task.ToXmlString(), task.TaskType);
        }

        internal static bool CreateTask(DataHelper db, Task task, Guid policyId, bool updatePolicy)
        {
            CreateTask(db, task);
            var sql = new SqlInsert(DbSchema.ClientTasksAssociations);
            sql.AddField(DbSchema.ClientTasksAssociations.ClientTaskId, task.ID.ToString());
            sql.AddField(DbSchema.ClientTasksAssociations.PolicyId, policyId.ToString());
            // Links the new task to an existing policy with a Policy-type association, then
            // optionally bumps that policy's version.
            sql.AddField(DbSchema.ClientTasksAssociations.Type, (int)DataAssociationType.Policy);
            if (db.ExecuteNonQuery(sql) != 1)
                return false;
            if (updatePolicy && !PoliciesDataHandler.UpdatePolicy(db, policyId))
                return false;
            return true;
        }

        internal static bool CreateTask(DataHelper db, Task task, int elementId, Policy policy, DataAssociationType type)
        {
            CreateTask(db, task);
            // When the task has no Task-type association, a dedicated policy is built below;
            // otherwise the existing one is reused.
            var taskPolicyId = GetTaskPolicyId(db, task.ID);
            if (taskPolicyId == null)
            {
                // Without a supplied policy, an empty one with a single Task container is created.
                // A supplied policy is mutated in place, with every container retyped to Task.
                if (policy == null)
                {
                    policy = new Policy();
                    policy.AddContainer(new PolicyContainer { ContainerType = ContainerType.Task });
                }
                else
                    foreach (var container in policy.Containers)
                        container.ContainerType = ContainerType.Task;
                policy.Name = String.Empty;
                // An empty name and priority -1 are written into the policy. CreatePolicy then
                // records ContainerType.Task from its first container, or None if it has no
                // containers.
                policy.Priority = -1;
                PoliciesDataHandler.CreatePolicy(db, policy);
                taskPolicyId = policy.ID;
                var sql = new SqlInsert(DbSchema.ClientTasksAssociations);
                sql.AddField(DbSchema.ClientTasksAssociations.ClientTaskId, task.ID.ToString());
                sql.AddField(DbSchema.ClientTasksAssociations.PolicyId, taskPolicyId.ToString());
                sql.AddField(DbSchema.ClientTasksAssociations.Type, (int)DataAssociationType.Task);
                if (db.ExecuteNonQuery(sql) != 1)
                    return false;
            }
            // Returns the association result, which is true unless AddPolicyAssociation throws.
            return PoliciesDataHandler.AddPolicyAssociation(db, taskPolicyId.Value, elementId, type);
        }

        #region Task Info Retrieval

        public static List<Task> GetTasksForPolicy(DataHelper db, Guid policyId, Action<Task, Guid> action)
        {
            // Adapter over the generic overload: the optional action observes each task, and the
            // task itself becomes the list element.
            return GetTasksForPolicy(db, policyId, delegate(Task task, Guid taskId)
            {
                if (action != null)
                    action(task, taskId);
                return task;
            });
        }

        public static List<T> GetTasksForPolicy<T>(DataHelper db, Guid policyId, Func<Task, Guid, T> creator)
        {
            if (creator == null)
                throw new ArgumentNullException("creator", "creator is null.");
            var sql = new SqlSelect(DbSchema.ClientTasks);
            sql.AddField(DbSchema.ClientTasks.Id);
            sql.AddField(DbSchema.ClientTasks.Name);
            sql.AddField(DbSchema.ClientTasks.Definition);
            // The join matches associations of any type for this policy, so tasks with Policy-type
            // and Task-type links are both returned.
            sql.Joins.Add(new SqlJoin(DbSchema.ClientTasksAssociations, DbSchema.ClientTasks.Id, DbSchema.ClientTasksAssociations.ClientTaskId));
            sql.Where.Add(DbSchema.ClientTasksAssociations.PolicyId, SqlComparisonOperator.Equals, policyId.ToString());

            var list = new List<T>();
            using (var reader = new RowReader(sql, db))
                while (reader.Read())
                {
                    var taskId = reader.GetGuid(0);
                    var task = Task.FromXmlString(reader.GetString(2));
                    // Rows that fail to deserialize are logged with their task ID and skipped, so
                    // the list can be shorter than the row count.
                    if (task == null)
                    {
                        var log = LogHelper.CreateInternalLog();
                        log.Context.Add("Task ID: ", taskId);
                        log.LogError("The task could not be deserialized.");
                        continue;
                    }
                    task.Name = reader.GetString(1);
                    list.Add(creator(task, taskId));
                }
            return list;
        }

        private const string SpGetSearchNowTasks = "Console_GetSearchNowTasks";
        public static List<TaskInfo> GetSearchNowTasks(DataHelper db, int endpointId, bool stopOnActive)
        {
            var tasks = new List<TaskInfo>();
            using (var reader = new RowReader(SpGetSearchNowTasks, CommandBehavior.Default, db,
                endpointId, (int)DataGatheringStatus.Scheduled, (int)TaskHistoryState.Active))
                while (reader.Read())
                {
                    // A null state column reads as None. With stopOnActive, any state other than
                    // Idle, None included, returns null at once instead of a list; e.g. rows Idle
                    // then Active give null.
                    var state = (TaskHistoryState)(reader.GetNInt(1) ?? (int)TaskHistoryState.None);
                    if (stopOnActive && state != TaskHistoryState.Idle)
                        return null;
                    // Columns 0 and 2 both supply Guids to TaskInfo; column 1 is the state.
                    tasks.Add(new TaskInfo(reader.GetGuid(0), reader.GetGuid(2), state));
                }
            return tasks;
        }

        #endregion
    }
}
