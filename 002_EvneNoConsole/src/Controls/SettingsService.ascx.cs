/*
 * Serves the data for two grids of service jobs and their schedules, and deletes the rows that
 * users remove from either grid. Each refresh handler builds a select with the SQL builder, reads
 * it under a snapshot transaction into small item objects, and binds the list to its store. Both
 * delete handlers pass their table and id column to one shared routine, which reads the change set
 * through the common Id base type. The handlers always cancel the store's own save, so only the
 * deletions run here reach the database.
 */
using System;
using System.Collections.Generic;
using Coolite.Ext.Web;
using EvneNo.Console.Web;
using EvneNo.Server.Data;
using EvneNo.Server.Data.ServiceJobs;
using EvneNo.Server.Data.SqlBuilder;

namespace EvneNo.Console.Controls
{
    public partial class SettingsService : System.Web.UI.UserControl
    {
        protected void Page_Load(object sender, EventArgs e) { }

        /// <summary>
        /// Lists only job rows that have a non-null definition and that no schedule row points to;
        /// these are the one-off jobs not yet shown in the schedules grid.
        /// </summary>
        protected void JobsStoreOnRefreshData(object sender, StoreRefreshDataEventArgs e) {
            try {
                var select = new SqlSelect(new[] { DbSchema.ServiceJobs });
                select.AddField(DbSchema.ServiceJobs.Id);
                select.AddField(DbSchema.ServiceJobs.Timestamp);
                select.AddField(DbSchema.ServiceJobs.Type);
                select.AddField(DbSchema.ServiceJobs.Info);
                select.Where.Add(DbSchema.ServiceJobs.Definition, SqlComparisonOperator.IsNotNull);

                var schedules = new SqlSelect(new[] { DbSchema.ServiceSchedules });
                schedules.AddField(DbSchema.ServiceSchedules.Id);
                // The cast to object makes the right side a column reference rather than a
                // literal, so the subquery is correlated with the outer job row.
                schedules.Where.Add(DbSchema.ServiceSchedules.ServiceJobId, SqlComparisonOperator.EqualTo, (object) DbSchema.ServiceJobs.Id);
                // The rendered subquery text becomes a NOT EXISTS condition, which drops each job
                // that owns at least one schedule.
                select.Where.Add(schedules.ToString(), SqlComparisonOperator.NotExists);

                var jobsItems = new List<JobItem>();
                using (var db = new DataHelper()) {
                    // A snapshot transaction gives the reader one consistent view of both tables
                    // while the NOT EXISTS check runs.
                    db.BeginTransaction(System.Data.IsolationLevel.Snapshot);
                    using (var reader = new RowReader(select, db)) {
                        while (reader.Read()) {
                            // The reader ordinals follow the AddField order above: 0 Id, 1
                            // Timestamp, 2 Type, 3 Info.
                            var item = new JobItem {
                                Id = reader.GetInt(0),
                                Timestamp = reader.GetDateTime(1),
                                Type = EnumUtility.GetNameFromValue((JobTypes) reader.GetInt(2)),
                                Info = reader.GetEString(3)
                            };

                            jobsItems.Add(item);
                        }
                    }
                }

                storeJobs.DataSource = jobsItems;
                storeJobs.DataBind();
            }
            catch (Exception ex) {
                ExceptionHelper.HandleException(ex, true);
            }
        }

        /// <summary>
        /// The shared Id lets StoreOnBeforeChanged read the change set of either store with one
        /// type, because deletions need only the key.
        /// </summary>
        private class BaseScheduleItem
        {
            public int Id { get; set; }
        }

        private sealed class JobItem : BaseScheduleItem
        {
            public DateTime Timestamp { get; set; }
            public string Type { get; set; }
            public string Info { get; set; }
        }

        private sealed class ScheduleItem : BaseScheduleItem
        {
            public string Type { get; set; }
            public string Info { get; set; }
            public string Schedule { get; set; }
            public DateTime? LastRun { get; set; }
        }

        /// <summary>
        /// Only the Deleted rows of the change set are processed; each one runs the same prepared
        /// DELETE with its id placed into the condition, and its record is then confirmed by the id
        /// string.
        /// </summary>
        protected void StoreOnBeforeChanged(DbTable table, string id, BeforeStoreChangedEventArgs e) {
            try {
                var changeSet = e.DataHandler.ObjectData<BaseScheduleItem>();

                using (var db = new DataHelper()) {
                    var deleteStatement = new SqlDelete(table);
                    // The value 0 is replaced before every execution through idCond, so a single
                    // statement object serves every row.
                    var idCond = deleteStatement.Where.Add(id, SqlComparisonOperator.EqualTo, 0);

                    db.BeginTransaction();

                    foreach (var row in changeSet.Deleted) {
                        idCond.SetValue(row.Id);

                        db.ExecuteNonQuery(deleteStatement);
                        e.ConfirmationList[row.Id.ToString()].ConfirmRecord();
                    }

                    // The commit runs after the loop, so the deletes of one submission are
                    // committed together.
                    db.CommitTransaction();
                }
            }
            catch (Exception ex) {
                ExceptionHelper.HandleException(ex, true);
            }
            finally {
                // Cancelling in finally stops the store's default save both on success and after
                // an error has been handled.
                e.Cancel = true;
            }
        }

        protected void JobsStoreOnBeforeChanged(object sender, BeforeStoreChangedEventArgs e) {
            StoreOnBeforeChanged(DbSchema.ServiceJobs, DbSchema.ServiceJobs.Id, e);
        }

        protected void SchedulesStoreOnRefreshData(object sender, StoreRefreshDataEventArgs e) {
            try {
                var select = new SqlSelect(new[] { DbSchema.ServiceJobs });
                select.Joins.Add(new SqlJoin(DbSchema.ServiceSchedules, DbSchema.ServiceSchedules.ServiceJobId, DbSchema.ServiceJobs.Id));
                select.AddField(DbSchema.ServiceSchedules.Id);
                select.AddField(DbSchema.ServiceJobs.Type);
                select.AddField(DbSchema.ServiceJobs.Info);
                select.AddField(DbSchema.ServiceSchedules.Definition);
                select.AddField(DbSchema.ServiceSchedules.LastRun);

                var schedulesItems = new List<ScheduleItem>();
                using (var db = new DataHelper()) {
                    db.BeginTransaction(System.Data.IsolationLevel.Snapshot);
                    using (var reader = new RowReader(select, db)) {
                        while (reader.Read()) {
                            var item = new ScheduleItem {
                                Id = reader.GetInt(0),
                                Type = EnumUtility.GetNameFromValue((JobTypes) reader.GetInt(1)),
                                Info = reader.GetEString(2),
                                LastRun = reader.GetNDateTime(4)
                            };

                            var definition = reader.GetNString(3);
                            // A null definition shows as an empty string; a definition whose parse
                            // gives null shows as "Invalid Schedule Definition"; otherwise the
                            // schedule's own text is shown.
                            item.Schedule = definition != null ? ServiceSchedule.FromXmlString(definition)?.ToString() ?? "Invalid Schedule Definition" : string.Empty;
                            schedulesItems.Add(item);
                        }
                    }
                }

                storeSchedules.DataSource = schedulesItems;
                storeSchedules.DataBind();
            }
            catch (Exception ex) {
                ExceptionHelper.HandleException(ex, true);
            }
        }

        protected void SchedulesStoreOnBeforeChanged(object sender, BeforeStoreChangedEventArgs e) {
            StoreOnBeforeChanged(DbSchema.ServiceSchedules, DbSchema.ServiceSchedules.Id, e);
        }
    }
}
