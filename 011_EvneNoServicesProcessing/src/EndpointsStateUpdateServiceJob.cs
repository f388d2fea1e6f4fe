/*
 * Resets the WithAgent state flag on every endpoint that has that flag set and a RegisteredId, for
 * endpoints that turn out to have no policy. It first reads the matching endpoint ids in one
 * snapshot transaction. Then, for each id, it checks for a policy in a snapshot read and writes
 * the result in a separate transaction. That write either marks the endpoint as having a policy or
 * runs the clear-state stored procedure. Deadlocks are retried per endpoint, and StatsRetry counts
 * endpoints and retries for the current pass.
 */
namespace EvneNo.Services.Processing
{
	using System.Collections.Generic;
	using System.Data.SqlClient;

	using EvneNo.Server.Data;
	using EvneNo.Server.Data.Processing;
	using EvneNo.Server.Data.ServiceJobs;
	using EvneNo.Server.Data.SqlBuilder;
	using System.Data;

	/// <summary>
	/// Sets endpoint state relative to the server.
	/// </summary>
	/// <remarks>
	/// This job is executed regularly.
	/// </remarks>
	class EndpointsStateUpdateServiceJob : IServiceJob
	{
		public EndpointsStateUpdateServiceJob()
		{
			StatsRetry = new RatioStats();
		}

		/// <summary>
		/// Inc counts endpoints attempted and IncAlt counts deadlock retries; both restart at each
		/// pass.
		/// </summary>
		public RatioStats StatsRetry { get; private set; }

		const string SpClearEndpointState = "Management_ClearEndpointState";

		#region IServiceJob Members

		public void Process(IServiceProcessor processor)
		{
			#region Update endpoints counter of fresh and old agents (policy log)

			#region Get agents that need to be updated

			using (var helper = new DataHelper())
			{
				helper.BeginTransaction(IsolationLevel.Snapshot);
				var select = new SqlSelect(DbSchema.Endpoints);
				select.AddField(DbSchema.Endpoints.Id);
				// Masks State with the WithAgent bit, so only endpoints with that bit set give a
				// nonzero result and are selected.
				select.Where.Add(SqlCondition.GetBinaryAnd(DbSchema.Endpoints.State, (int)EndpointState.WithAgent), SqlComparisonOperator.NotEqual, 0);
				select.Where.Add(DbSchema.Endpoints.RegisteredId, SqlComparisonOperator.IsNotNull);

				var epids = new List<int>();

				using (var reader = new RowReader(select, helper))
				{
					while (reader.Read())
						epids.Add(reader.GetInt(0));
				}

				// Committed before the updates so each endpoint below gets its own short
				// transactions.
				helper.CommitTransaction();

				#endregion

				#region Update state

				// Low priority makes this session the preferred deadlock victim; the retry loop
				// below absorbs that.
				helper.SetDeadLockPriority(Server.Data.DeadLockPriority.Low);
				StatsRetry.Reset();
				foreach (var id in epids)
				{
					StatsRetry.Inc();

					// The counter starts at 10 and is tested after a deadlock, so attempts run at
					// 10 down to 0 and retry each time; a deadlock at -1 rethrows, for 12 attempts
					// in all.
					for (var retryCount = 10; ; --retryCount)
					{
						// Returning here leaves the rest of the ids unprocessed for this run.
						if (processor.IsStop) return;

						try
						{
							helper.BeginTransaction(IsolationLevel.Snapshot);

							bool hasPolicy = PolicyRecalculationHandler.HasEndpointPolicy(helper, id);

							helper.CommitTransaction();

							helper.BeginTransaction();
							if (hasPolicy)
								PolicyRecalculationHandler.SetHasPolicy(helper, id);
							else
								helper.ExecuteStoredProcedure(SpClearEndpointState, id, (int)EndpointState.WithAgent);
							helper.CommitTransaction();
							break;
						}
						catch (SqlException ex)
						{
							// Non-deadlock SqlExceptions propagate and end the whole job.
							if (ex.HasError(SqlErrorCode.Deadlock) && retryCount >= 0)
							{
								StatsRetry.IncAlt();
								helper.RollbackTransaction();
							}
							else
								throw;
						}
					}
				}
				#endregion
			}

			#endregion
		}

		#endregion
	}
}
