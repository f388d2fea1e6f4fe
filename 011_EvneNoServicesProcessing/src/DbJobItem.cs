using System.Collections.Generic;
using EvneNo.Server.Data;
using EvneNo.Server.Data.ServiceJobs;
using EvneNo.Server.Data.SqlBuilder;

namespace EvneNo.Services.Processing
{
	/// <summary>
	/// Runs the job queued in the ServiceJobs table that a schedule points to; the job stays queued for the next run.
	/// </summary>
	public class DbJobItem : JobItem
	{
		private readonly int jobId;

		public DbJobItem(ServiceSchedule schedule)
			: base(schedule.JobType)
		{
			jobId = schedule.JobId.Value;
		}

		public override IEnumerable<IServiceJob> GenerateJobs()
		{
			var sql = new SqlSelect(DbSchema.ServiceJobs);
			sql.AddField(DbSchema.ServiceJobs.Definition);
			sql.Where.Add(DbSchema.ServiceJobs.Id, SqlComparisonOperator.Equal, jobId);

			byte[] definition = null;
			using (var db = new DataHelper())
			using (var reader = new RowReader(sql, db))
			{
				if (reader.Read())
					definition = reader.GetBytes(0);
			}

			if (definition != null)
				yield return MultipleJobItem.CreateJob(JobType, definition);
		}
	}
}
