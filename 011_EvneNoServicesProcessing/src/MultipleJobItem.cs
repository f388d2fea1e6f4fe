/*
 * Runs the ServiceJobs rows of one job type that have a definition and no ServiceSchedules row
 * pointing at them, oldest first, and deletes them afterwards. GenerateJobs records each row's id
 * in processed as it yields that row's job. OnAfterExecute deletes exactly those ids and then
 * empties the list, so it belongs after the enumeration; rows whose jobs were never enumerated
 * stay queued. CreateJob builds the job class of a row's type from its encrypted definition bytes.
 */
using System;
using System.Collections.Generic;
using EvneNo.Server.Data;
using EvneNo.Server.Data.ServiceJobs;
using EvneNo.Server.Data.SqlBuilder;

namespace EvneNo.Services.Processing
{
	/// <summary>
	/// Runs the jobs of one type queued once each in the ServiceJobs table (those that no schedule runs),
	/// and removes them from the queue after.
	/// </summary>
	public class MultipleJobItem : JobItem
	{
		private readonly List<int> processed = new List<int>();

		public MultipleJobItem(JobTypes jobType)
			: base(jobType)
		{
		}

		/// <summary>
		/// Creates the job that a ServiceJobs row of the given type defines.
		/// </summary>
		public static IServiceJob CreateJob(JobTypes jobType, byte[] definition)
		{
			switch (jobType)
			{
				case JobTypes.DataPurging:
					return ServicesHelper.CreateJobFromEncryptedData<PurgeDataServiceJob>(definition);
				case JobTypes.RemoveEndpoints:
					return ServicesHelper.CreateJobFromEncryptedData<RemoveEndpointsContract>(definition);
				case JobTypes.ExportReport:
					return ServicesHelper.CreateJobFromEncryptedData<ExportReportContract>(definition);
				default:
					throw new ApplicationException("Unexpected Job Type.");
			}
		}

		public override IEnumerable<IServiceJob> GenerateJobs()
		{
			// Correlated subquery that matches schedules whose ServiceJobId is the outer row's Id
			// column. With NotExists below, it keeps out every scheduled job, which DbJobItem runs
			// instead.
			var scheduled = new SqlSelect(DbSchema.ServiceSchedules);
			scheduled.AddField(DbSchema.ServiceSchedules.Id);
			scheduled.Where.Add(DbSchema.ServiceSchedules.ServiceJobId, SqlComparisonOperator.Equal, ValueMode.NonParametric, DbSchema.ServiceJobs.Id);

			var sql = new SqlSelect(DbSchema.ServiceJobs);
			sql.AddField(DbSchema.ServiceJobs.Id);
			sql.AddField(DbSchema.ServiceJobs.Definition);
			sql.Where.Add(DbSchema.ServiceJobs.Type, SqlComparisonOperator.Equal, (int)JobType);
			sql.Where.Add(DbSchema.ServiceJobs.Definition, SqlComparisonOperator.IsNotNull);
			sql.Where.Add(scheduled.ToString(), SqlComparisonOperator.NotExists);
			sql.Order.Add(new SqlOrder(DbSchema.ServiceJobs.Timestamp));

			// Every row is read and the connection closed before the first job is yielded, so no
			// reader stays open while the caller runs the jobs.
			var jobs = new List<Pair<int, byte[]>>();
			using (var db = new DataHelper())
			using (var reader = new RowReader(sql, db))
			{
				while (reader.Read())
					jobs.Add(new Pair<int, byte[]>(reader.GetInt(0), reader.GetBytes(1)));
			}

			foreach (var job in jobs)
			{
				processed.Add(job.First);
				yield return CreateJob(JobType, job.Second);
			}
		}

		public override void OnAfterExecute()
		{
			// When nothing was enumerated, no delete is sent, which also keeps an empty IN list
			// out of the SQL.
			if (processed.Count == 0)
				return;

			using (var db = new DataHelper())
			{
				var sql = new SqlDelete(DbSchema.ServiceJobs);
				sql.Where.Add(DbSchema.ServiceJobs.Id, SqlComparisonOperator.In, ValueMode.Raw, processed.Join(","));
				db.ExecuteNonQuery(sql);
			}
			processed.Clear();
		}
	}
}
