/*
 * Deletes rows of the configured table that match a free-form Filter. It builds an id select
 * joined to related tables, so the filter can name their columns. The ids are removed in batches
 * from either the Matches or the LogData table. After deleting matches, it also deletes match
 * locations that no match row still references. An unrecognised table name ends the job without
 * deleting anything.
 */
namespace EvneNo.Services.Processing
{
	using System;
	using System.Runtime.Serialization;

	using EvneNo.Server.Data;
	using EvneNo.Server.Data.Processing;
	using EvneNo.Server.Data.ServiceJobs;
	using EvneNo.Server.Data.SqlBuilder;

	/// <summary>
	/// Purges match or log data selected by the job filter.
	/// </summary>
	[DataContract(Name = "PurgeData", Namespace = "http://www.evneno.com")]
	class PurgeDataServiceJob : PurgeDataContract
	{
		/// <summary>
		/// Batch size used for both the main delete and the location cleanup.
		/// </summary>
		const uint DeleteCount = 1000u;

		public override void Process(IServiceProcessor processor)
		{
			string idField;
			DbTable table;
			bool matches;
			// Table is a configured name, so it goes through GetSafeName before use as the FROM
			// source.
			var oldest = new SqlSelect(SqlHelper.GetSafeName(Table));
			if (Excluded)
			{
				if (Table.Equals(DbSchema.Matches.RawTableName))
				{
					oldest.AddField(DbSchema.Matches.Id);
					oldest.Joins.Add(new SqlJoin(DbSchema.MatchLocations, DbSchema.MatchLocations.Id, DbSchema.Matches.MatchLocationId));
					matches = true;
				}
				else if (Table.Equals(DbSchema.LogData.RawTableName))
					matches = false;
				else
					return;
			}
			else if (Table.Equals(DbSchema.MatchData.RawTableName))
			{
				oldest.AddField(DbSchema.MatchData.Id);
				oldest.Joins.Add(new SqlJoin(DbSchema.Endpoints, DbSchema.Endpoints.Id, DbSchema.MatchData.EndpointId));
				oldest.Joins.Add(new SqlJoin(DbSchema.Users, DbSchema.Users.Id, DbSchema.MatchData.UserId));
				oldest.Joins.Add(new SqlJoin(DbSchema.MatchTypes, DbSchema.MatchTypes.Id, DbSchema.MatchData.MatchTypeId));
				oldest.Joins.Add(new SqlJoin(DbSchema.LocationFileTypes, DbSchema.LocationFileTypes.Id, DbSchema.MatchData.LocationFileTypeId));
				// A left join keeps match data rows that have no last action.
				oldest.Joins.Add(new SqlJoin(SqlJoinType.Left, DbSchema.MatchDataHistory, DbSchema.MatchDataHistory.Id, DbSchema.MatchData.LastActionId));
				matches = true;
			}
			else if (Table.Equals(DbSchema.LogData.RawTableName))
			{
				oldest.Joins.Add(new SqlJoin(DbSchema.Endpoints, DbSchema.Endpoints.Id, DbSchema.LogData.EndpointId));
				oldest.Joins.Add(new SqlJoin(DbSchema.Users, DbSchema.Users.Id, DbSchema.LogData.UserId));
				oldest.Joins.Add(new SqlJoin(DbSchema.LogTypes, DbSchema.LogTypes.Id, DbSchema.LogData.LogTypeId));				
				matches = false;
			}
			else
				return;

			if (matches)
			{
				table = DbSchema.Matches;
				idField = "Id";
			}
			else
			{
				table = DbSchema.LogData;
				// The id field is added after the joins for both log branches.
				oldest.AddField(DbSchema.LogData.Id);
				idField = "Id";
			}

			// Filter is added as raw SQL and may reference any joined table's columns.
			oldest.Where.Add(new SqlSimpleClause(Filter));

			using (var helper = new DataHelper())
			{
				Func<bool> isStop = () => processor.IsStop;
				// A false result ends the job, so the location cleanup below is skipped.
				if (!helper.DeleteInBatches(oldest, DeleteCount, table, idField, isStop))
					return;

				#region Cleanup zombie locations

				if (matches)
				{
					var matchLocations = new SqlSelect(DbSchema.Matches);
					matchLocations.AddField(DbSchema.Matches.Id);
					// NonParametric compares against the outer MatchLocations.Id column instead of
					// a bound value, making this a correlated subquery.
					matchLocations.Where.Add(DbSchema.Matches.MatchLocationId, SqlComparisonOperator.Equal, ValueMode.NonParametric, DbSchema.MatchLocations.Id);
					
					var deleteLocations = new SqlSelect(DbSchema.MatchLocations);
					deleteLocations.AddField(DbSchema.MatchLocations.Id);

					// NOT EXISTS keeps only locations with no remaining match rows.
					deleteLocations.Where.Add(matchLocations.ToString(), SqlComparisonOperator.NotExists);

					helper.DeleteInBatches(deleteLocations, DeleteCount, DbSchema.MatchLocations, "Id", isStop);
				}

				#endregion
			}
		}
	}
}
