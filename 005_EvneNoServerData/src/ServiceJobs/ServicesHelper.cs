/*
 * Reads service configuration and stores service jobs. A job is serialized with the data contract
 * serializer, encrypted, and inserted into the job table with its type and info.
 * CreateJobFromEncryptedData reverses that step. Schedule stores a job and its schedule row in one
 * transaction.
 */
using System;
using EvneNo.Server.Data.SqlBuilder;

namespace EvneNo.Server.Data.ServiceJobs
{
    public static class ServicesHelper
    {
        private const string SpGetConfig = "Service_GetConfig";

        public const string WebServiceCode = "web";
        public const string ServerServiceCode = "win";

        /// <summary>
        /// Opens its own DataHelper for this one call. The other overload uses the caller's
        /// connection and transaction.
        /// </summary>
        public static JobTypes GetConfig(string code,bool lockTable)
        {
            using (var db = new DataHelper())
                return GetConfig(db,code,lockTable);
        }

        public static JobTypes GetConfig(DataHelper db,string code, bool lockTable)
        {
            // The procedure's integer result is cast directly to JobTypes.
            return (JobTypes)db.ExecuteStoredProcedureIntScalar(SpGetConfig, code, lockTable);
        }

        public static T CreateJobFromEncryptedData<T>(byte[] bytes) where T : ServiceJob
        {
            var serializer = new XmlDataContractSerializer<T>();
            return serializer.Deserialize(DataHelper.DecryptData(bytes));
        }

        public static bool Enqueue<T>(T job) where T : ServiceJob
        {
            using (var db = new DataHelper())
            {
                // The transaction is committed even when the insert failed. The inner overload
                // reports failure by returning null instead of throwing.
                db.BeginTransaction();
                bool success = Enqueue(db, job) != null;
                db.CommitTransaction();
                return success;
            }
        }

        public static int? Enqueue<T>(DataHelper db, T job) where T : ServiceJob
        {
            try
            {
                var insert = new SqlInsert(DbSchema.ServiceJobs);
                // The timestamp uses local time from DateTime.Now.
                insert.AddField(DbSchema.ServiceJobs.Timestamp, SqlHelper.GetDateFullString(DateTime.Now));
                // A job without a definition is stored with no serialized body.
                if(job.HasDefinition)
                   insert.AddField(DbSchema.ServiceJobs.Definition, ValueMode.Raw, DataHelper.EncryptData(new XmlDataContractSerializer<T>().Serialize(job)));

                insert.AddField(DbSchema.ServiceJobs.Type, (int)job.JobType);
                if (!string.IsNullOrEmpty(job.Info))
                    insert.AddField(DbSchema.ServiceJobs.Info, job.Info);

                // Asks the insert to return the new row's id, which becomes the return value.
                insert.AddSelectId = true;
                return db.ExecuteIntScalar(insert);
            }catch(Exception e)
            {
                // Errors are passed to ExceptionHelper and then swallowed, so callers only see
                // null.
                ExceptionHelper.HandleException(e, "Data Access");
            }
            return null;
        }

        public static int Schedule<T>(T job,ServiceSchedule schedule) where T:ServiceJob
        {
            using (var db = new DataHelper())
            {
                db.BeginTransaction();
                var jobId = Enqueue(db, job);
                // A failed enqueue throws before the schedule row is written and before any
                // commit.
                if (jobId == null)
                    throw new InformationException("There was an error during export scheduling.");
                var scheduleInsert = new SqlInsert(DbSchema.ServiceSchedules);
                scheduleInsert.AddField(DbSchema.ServiceSchedules.Definition, schedule.ToXmlString());
                scheduleInsert.AddField(DbSchema.ServiceSchedules.ServiceJobId, jobId);
                scheduleInsert.AddSelectId = true;
                var scheduleId = db.ExecuteIntScalar(scheduleInsert);
                db.CommitTransaction();
                return scheduleId;
            }
        }
    }
}
