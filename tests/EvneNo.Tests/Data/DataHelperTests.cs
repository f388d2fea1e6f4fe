/*
 * Integration tests run against the real database through DataHelper. They use the SqlBuilder
 * types to build paged, joined and aggregate queries and read the results back with RowReader.
 * They also cover transactions, batch deletes, database initialization, data encryption and the
 * storage of service jobs. Each test tags its rows with a unique prefix or name from a new Guid,
 * so queries only see rows the test made itself.
 */
using System;
using System.Linq;
using System.Text;
using System.Web.Security;
using EvneNo.Server.Data;
using EvneNo.Server.Data.Export;
using EvneNo.Server.Data.Matches;
using EvneNo.Server.Data.Processing;
using EvneNo.Server.Data.Security;
using EvneNo.Server.Data.ServiceJobs;
using EvneNo.Server.Data.SqlBuilder;
using EvneNo.Scheduling;
using Xunit;

namespace EvneNo.Tests.Data
{
    public class DataHelperTests
    {
        private static int Insert(DataHelper db, DbTable table, params object[] fieldsAndValues)
        {
            // The second argument is set so that ExecuteIntScalar returns a value the callers use
            // as the new row's id.
            var insert = new SqlInsert(table, true);
            for (int i = 0; i < fieldsAndValues.Length; i += 2)
            {
                // Arguments come in name/value pairs; string values go through the string overload
                // of AddField, and other values through the object overload.
                if (fieldsAndValues[i + 1] is string)
                    insert.AddField((string)fieldsAndValues[i], (string)fieldsAndValues[i + 1]);
                else
                    insert.AddField((string)fieldsAndValues[i], fieldsAndValues[i + 1]);
            }
            return db.ExecuteIntScalar(insert);
        }

        /// <summary>
        /// Creates a tag named by the prefix plus endpoints prefix1..prefixN, links each endpoint
        /// to the tag, and returns the tag's id.
        /// </summary>
        private static int InsertTaggedEndpoints(DataHelper db, string prefix, int count)
        {
            int tag = Insert(db, DbSchema.Tags, DbSchema.Tags.Name, prefix, DbSchema.Tags.Type, 0);
            for (int i = 1; i <= count; i++)
            {
                int endpoint = Insert(db, DbSchema.Endpoints, DbSchema.Endpoints.Name, prefix + i);
                var link = new SqlInsert(DbSchema.TagsEndpoints);
                link.AddField(DbSchema.TagsEndpoints.TagId, tag);
                link.AddField(DbSchema.TagsEndpoints.EndpointId, endpoint);
                db.ExecuteNonQuery(link);
            }
            return tag;
        }

        [Fact]
        public void PagedSortedSelectWithJoinsAndConditionsReadsBackItsPage()
        {
            var prefix = "endpoint " + Guid.NewGuid() + " ";
            using (var db = new DataHelper())
            {
                int tag = InsertTaggedEndpoints(db, prefix, 5);
                // The untagged endpoint has no TagsEndpoints row, so the inner join and the TagId
                // condition keep it out.
                Insert(db, DbSchema.Endpoints, DbSchema.Endpoints.Name, prefix + "untagged");

                var sql = new SqlSelect(DbSchema.Endpoints);
                sql.AddField(DbSchema.Endpoints.Id);
                sql.AddField(DbSchema.Endpoints.Name);
                sql.AddField(DbSchema.Tags.Name, "TagName");
                sql.Joins.Add(new SqlJoin(DbSchema.TagsEndpoints, DbSchema.TagsEndpoints.EndpointId, DbSchema.Endpoints.Id));
                sql.Joins.Add(new SqlJoin(SqlJoinType.Left, DbSchema.Tags, DbSchema.Tags.Id, DbSchema.TagsEndpoints.TagId));
                sql.Where.Add(DbSchema.Endpoints.Name, SqlComparisonOperator.Like, prefix + "%");
                sql.Where.Add(DbSchema.Endpoints.Name, SqlComparisonOperator.NotEqual, prefix + "4");
                sql.Where.Add(DbSchema.TagsEndpoints.TagId, SqlComparisonOperator.Equal, tag);
                // With prefix4 excluded, sorting by name in descending order gives 5, 3, 2, 1;
                // SetPagingInfo(1, 2) skips one row and takes two, giving 3 and 2.
                sql.Order.Add(new SqlOrder(DbSchema.Endpoints.Name, false));
                sql.SetPagingInfo(1, 2);

                using (var reader = new RowReader(sql, db))
                {
                    Assert.True(reader.Read());
                    Assert.Equal(prefix + "3", reader.GetString(1));
                    // The left-joined tag name is the bare prefix; column 3 lies beyond the three
                    // added fields and is expected to read 2 for this first row of the page.
                    Assert.Equal(prefix, reader.GetString(2));
                    Assert.Equal(2L, reader.GetLong(3));
                    Assert.True(reader.Read());
                    Assert.Equal(prefix + "2", reader.GetString(1));
                    Assert.False(reader.Read());
                }
            }
        }

        [Fact]
        public void StoredProceduresRunThroughDataHelperInItsTransaction()
        {
            var prefix = "state " + Guid.NewGuid() + " ";
            using (var db = new DataHelper())
            {
                int tag = InsertTaggedEndpoints(db, prefix, 2);
                var states = new SqlSelect(DbSchema.Endpoints);
                states.Fields.Add(new SqlAggregateField(DbSchema.Endpoints.State, SqlAggregateFieldType.Sum));
                states.Where.Add(DbSchema.Endpoints.Name, SqlComparisonOperator.Like, prefix + "%");

                db.BeginTransaction();
                // The middle argument adds state flags and the last argument clears them, as the
                // asserted sums show.
                EndpointsDataHandler.SetEndpointsState(db, tag, EndpointState.RecalculatePolicies | EndpointState.Removed, EndpointState.None);
                Assert.Equal(JobTypes.Importing, ServicesHelper.GetConfig(db, ServicesHelper.WebServiceCode, true));
                Assert.Equal(JobTypes.None, ServicesHelper.GetConfig(db, "unknown", false));
                // Rolling back undoes the state change, so the sum over both endpoints reads 0
                // again.
                db.RollbackTransaction();
                Assert.Equal(0, db.ExecuteIntScalar(states));

                EndpointsDataHandler.SetEndpointsState(db, tag, EndpointState.RecalculatePolicies | EndpointState.Removed, EndpointState.None);
                EndpointsDataHandler.SetEndpointsState(db, tag, EndpointState.None, EndpointState.Removed);
                // The second call clears Removed, leaving RecalculatePolicies on each of the two
                // endpoints, so the sum is twice its value.
                Assert.Equal(2 * (int)EndpointState.RecalculatePolicies, db.ExecuteIntScalar(states));
            }
        }

        [Fact]
        public void BatchDeleteThatIsStoppedRollsBackItsBatchAndEndsItsTransaction()
        {
            var prefix = "batch " + Guid.NewGuid() + " ";
            using (var db = new DataHelper())
            {
                for (int i = 1; i <= 3; i++)
                    Insert(db, DbSchema.Endpoints, DbSchema.Endpoints.Name, prefix + i);
                var endpoints = new SqlSelect(DbSchema.Endpoints);
                endpoints.AddField(DbSchema.Endpoints.Id);
                endpoints.Where.Add(DbSchema.Endpoints.Name, SqlComparisonOperator.Like, prefix + "%");
                var count = new SqlSelect(DbSchema.Endpoints);
                count.Fields.Add(new SqlAggregateField(DbSchema.Endpoints.Id, SqlAggregateFieldType.Count));
                count.Where.Add(DbSchema.Endpoints.Name, SqlComparisonOperator.Like, prefix + "%");

                // A stop callback that returns true ends the delete: the call returns false, the
                // batch is rolled back so all 3 rows remain, and no transaction is left open.
                Assert.False(db.DeleteInBatches(endpoints, 2, DbSchema.Endpoints, "Id", () => true));
                Assert.Null(db.Transaction);
                Assert.Equal(3, db.ExecuteIntScalar(count));

                // With no stop, the rows go in batches of 2 (two, then one) and the call returns
                // true.
                Assert.True(db.DeleteInBatches(endpoints, 2, DbSchema.Endpoints, "Id", () => false));
                Assert.Equal(0, db.ExecuteIntScalar(count));
            }
        }

        [Fact]
        public void InitializeDbRunsTheRegeneratorsUntilTheDatabaseIsInitialized()
        {
            var notInitialized = new SqlSelect(DbSchema.VersionInfo);
            notInitialized.Fields.Add(new SqlAggregateField(DbSchema.VersionInfo.Initialized, SqlAggregateFieldType.Count));
            notInitialized.Where.Add(DbSchema.VersionInfo.Initialized, SqlComparisonOperator.Equal, 0);
            using (var db = new DataHelper())
            {
                // Marks every VersionInfo row as not initialized, so the next InitializeDb must
                // run its regenerators.
                var reset = new SqlUpdate(DbSchema.VersionInfo);
                reset.AddField(DbSchema.VersionInfo.Initialized, 0);
                db.ExecuteNonQuery(reset);
            }

            DataHelper.InitializeDb(PermissionsHelper.GetRegenerator(), MembershipHelper.GetRegenerator(), MatchTypeNames.GetRegenerator());
            // This regenerator throws, yet the call passes, so InitializeDb skips regenerators
            // once the database is initialized.
            DataHelper.InitializeDb(db => { throw new InvalidOperationException("initialized already"); });

            Assert.Equal(new[] { MembershipHelper.RoleAdministrator, MembershipHelper.RoleUser }, MembershipHelper.GetAllRoles().Select(role => role.Name));
            var admin = MembershipHelper.AdminUserName;
            Assert.True(Membership.ValidateUser(admin, "Admin#1"));
            Assert.Equal(MembershipHelper.RoleAdministrator, MembershipHelper.GetUserRoles(admin).Single().Name);
            var permissions = PermissionsHelper.GetUserPermissions(MembershipHelper.GetUserId(admin));
            // The regenerated admin holds every Permission value and all tag permissions on tag 0.
            Assert.True(Enum.GetValues(typeof(Permission)).Cast<Permission>().All(permissions.Check));
            Assert.Equal(TagPermissions.All, permissions.Check(0));
            using (var db = new DataHelper())
            {
                Assert.Equal(0, db.ExecuteIntScalar(notInitialized));
                var types = new SqlSelect(DbSchema.MatchTypes);
                types.AddField(DbSchema.MatchTypes.Name);
                types.Order.Add(new SqlOrder(DbSchema.MatchTypes.Id));
                // MatchTypes rows ordered by id must match the names from GetInfos ordered by
                // MainId.
                Assert.Equal(MatchTypeNames.GetInfos().OrderBy(info => info.MainId).Select(info => info.Name), db.ExecuteTable(types).Rows.Cast<System.Data.DataRow>().Select(row => (string)row[0]));
            }
        }

        [Fact]
        public void DataEncryptedInCodeAndInTheDatabaseDecryptsBack()
        {
            var data = Encoding.UTF8.GetBytes("definition of a job");
            var encrypted = DataHelper.EncryptData(data);

            Assert.NotEqual(encrypted, DataHelper.EncryptData(data)); // salted
            // Past the first 16 bytes the ciphertext doesn't hold the plaintext; empty input
            // encrypts to null, and a 15-byte input is rejected.
            Assert.False(encrypted.Skip(16).Take(data.Length).SequenceEqual(data));
            Assert.Equal(data, DataHelper.DecryptData(encrypted));
            Assert.Null(DataHelper.EncryptData(new byte[0]));
            Assert.Throws<ArgumentException>(() => DataHelper.DecryptData(new byte[15]));

            var name = "match " + Guid.NewGuid();
            using (var db = new DataHelper())
            {
                var insert = new SqlInsert(DbSchema.MatchDataImportExclude, true);
                // The value is encrypted in the INSERT and decrypted in the SELECT, and the WHERE
                // compares the decrypted column to the plain name.
                insert.Fields.Add(new SqlEncryptUpdateField(DbSchema.MatchDataImportExclude.Match, name));
                db.ExecuteIntScalar(insert);

                var select = new SqlSelect(DbSchema.MatchDataImportExclude);
                select.Fields.Add(new SqlDecryptSelectField(DbSchema.MatchDataImportExclude.Match));
                select.Where.Add(new SqlDecryptValueCondition(DbSchema.MatchDataImportExclude.Match, SqlComparisonOperator.Equal, name));
                Assert.Equal(name, db.ExecuteNStringScalar(select));
            }
        }

        [Fact]
        public void EnqueuedAndScheduledJobsKeepTheirEncryptedDefinition()
        {
            var table = "LogData " + Guid.NewGuid();
            // The purge job is enqueued with the table name, which the query below finds through
            // the job's Info column.
            Assert.True(ServicesHelper.Enqueue(new PurgeDataContract(table, "[LogData].[Id] > 0", true)));
            var schedule = new ServiceSchedule { StartBoundary = new DateTime(2024, 1, 1, 2, 0, 0), ScheduleByDay = new ScheduleByDay { DaysInterval = 1 } };
            int scheduleId = ServicesHelper.Schedule(new ExportReportContract(new ExportConfig { Title = "Weekly" }) { MailRecipients = "a@b.c" }, schedule);

            using (var db = new DataHelper())
            {
                var sql = new SqlSelect(DbSchema.ServiceJobs);
                sql.AddField(DbSchema.ServiceJobs.Type);
                sql.AddField(DbSchema.ServiceJobs.Definition);
                sql.AddField(DbSchema.ServiceJobs.Info);
                sql.AddField(DbSchema.ServiceSchedules.Definition);
                sql.Joins.Add(new SqlJoin(SqlJoinType.Left, DbSchema.ServiceSchedules, DbSchema.ServiceSchedules.ServiceJobId, DbSchema.ServiceJobs.Id));
                // The OR selects the enqueued purge by Info and the export by schedule id;
                // ordering by job id returns the purge first.
                var which = new SqlConditions(SqlLogicalOperator.Or);
                which.Add(DbSchema.ServiceJobs.Info, SqlComparisonOperator.Equal, table);
                which.Add(DbSchema.ServiceSchedules.Id, SqlComparisonOperator.Equal, scheduleId);
                sql.Where.Add(which);
                sql.Order.Add(new SqlOrder(DbSchema.ServiceJobs.Id));

                using (var reader = new RowReader(sql, db))
                {
                    Assert.True(reader.Read());
                    Assert.Equal((int)JobTypes.DataPurging, reader.GetInt(0));
                    var purge = ServicesHelper.CreateJobFromEncryptedData<PurgeDataContract>(reader.GetBytes(1));
                    Assert.Equal(new object[] { table, "[LogData].[Id] > 0", true }, new object[] { purge.Table, purge.Filter, purge.Excluded });
                    // The purge job has no schedule, so the left-joined schedule definition is
                    // null.
                    Assert.Null(reader.GetNString(3));

                    Assert.True(reader.Read());
                    Assert.Equal((int)JobTypes.ExportReport, reader.GetInt(0));
                    var export = ServicesHelper.CreateJobFromEncryptedData<ExportReportContract>(reader.GetBytes(1));
                    Assert.Equal("Weekly", export.Config.Title);
                    // The export's Info joins its title with its mail recipients, and its schedule
                    // round-trips through XML unchanged.
                    Assert.Equal("Weekly to: a@b.c", reader.GetString(2));
                    Assert.Equal(schedule.ToString(), ServiceSchedule.FromXmlString(reader.GetString(3)).ToString());
                    Assert.False(reader.Read());
                }
            }
        }
    }
}
