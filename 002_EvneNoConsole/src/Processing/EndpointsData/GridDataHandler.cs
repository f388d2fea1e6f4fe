/*
 * Server-side data access for grids. GetRows counts rows for a DataGridState inside a
 * read-committed transaction, then fetches the page through SelectRows, which runs the state's
 * processors over each row. It can also load group summaries for the groups cut by the page edges.
 * RemoveDataRows deletes rows by id in one transaction. GetMatchDataHistory pages one match's
 * history, translating client sort fields through MatchDataHistoryMap, which the static
 * constructor checks against MatchDataHistoryItem's properties.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Data;
using EvneNo.Server.Data;
using EvneNo.Server.Data.SqlBuilder;
using System.Reflection;
using EvneNo.Server.Data.Matches;
using EvneNo.Server.Data.Processing;
using EvneNo.Web;
using EvneNo.Server.Data.Security;
using EvneNo.Console.Web;

namespace EvneNo.Console.Processing.EndpointsData
{
	public static class GridDataHandler
	{
		/// <summary>
		/// These property names of MatchDataHistoryItem double as the sort field names the client
		/// sends.
		/// </summary>
		private class MatchDataHistoryItemMeta
		{
			public const string Id = "Id";
			public const string Timestamp = "Timestamp";
			public const string ActionType = "ActionType";
			public const string ActionTime = "ActionTime";
			public const string ActionName = "ActionName";
		}

		private const IsolationLevel DefaultReadIsolationLevel = IsolationLevel.ReadCommitted;

		/// <summary>
		/// Maps client sort fields to history column names; ActionName is handled separately in
		/// GetMatchDataHistory.
		/// </summary>
		private static readonly Dictionary<string, string> MatchDataHistoryMap;

		static GridDataHandler()
		{
			MatchDataHistoryMap = new Dictionary<string, string>();
			MatchDataHistoryMap[MatchDataHistoryItemMeta.Id] = DbSchema.MatchDataHistory.Id;
			MatchDataHistoryMap[MatchDataHistoryItemMeta.Timestamp] = DbSchema.MatchDataHistory.Timestamp;
			MatchDataHistoryMap[MatchDataHistoryItemMeta.ActionTime] = DbSchema.MatchDataHistory.ActionTime;

			// Type initialization fails if any map key does not name a public property of
			// MatchDataHistoryItem.
			VerifyPropertiesMap(typeof(MatchDataHistoryItem), MatchDataHistoryMap);
		}

		private static void VerifyPropertiesMap(Type type, Dictionary<string, string> map)
		{
			var properties = type.GetProperties();

			foreach (var item in map)
			{
				if (properties.FirstOrDefault(p => p.Name == item.Key) == null)
				{
					throw new ApplicationException("Invalid property metadata.");
				}
			}
		}

		public static DataTable GetRows(DataGridState state, SummaryState summary)
		{
			if (state == null)
			{
				throw new ArgumentNullException("state");
			}

			DataTable table = null;

			try
			{
				// Count is zeroed first so callers see 0 after any early return or failure.
				state.Count = 0;

				using (DataHelper db = new DataHelper())
				{
					db.BeginTransaction(DefaultReadIsolationLevel);

					var selectCount = state.GenerateCountSql();
					// Without the Write flag in the state's permissions, null is returned before
					// the count query runs.
					if (!state.Permissions.IsFlagSet(TagPermissions.Write))
					{
						return null;
					}

					int count = db.ExecuteIntScalar(selectCount);

					// An offset past the total gives null with Count still 0; an offset equal to
					// the total passes and yields an empty page.
					if (state.Offset > count)
					{
						return null;
					}

					state.Count = count;

					table = SelectRows(state, db);

					if (summary != null && summary.IsActive && table.Rows.Count > 0)
					{
						var groupValues = new List<object>();

						Action<int> addMinMaxGroupValue = (int index) =>
						{
							var row = table.Rows[index];
							groupValues.Add(!row.IsNull(summary.GroupBy) ? row[summary.GroupBy] : null);
						};

						// Only groups that may continue past the page edge are summarized: the
						// first row's group when earlier pages exist, and the last row's group
						// when later ones exist. For example, Offset 20, PageSize 20 and Count 50
						// add both.
						if (state.Offset > 0)
						{
							addMinMaxGroupValue(0);
						}

						if (state.Offset + state.PageSize < state.Count)
						{
							addMinMaxGroupValue(table.Rows.Count - 1);
						}

						if (groupValues.Count == 2 && groupValues[0] == groupValues[1])
						{
							groupValues.RemoveAt(1);
						}

						if (groupValues.Count > 0)
						{
							SqlSelect selectSummary = state.GenerateSummarySql(summary.GroupBy,
								summary.SummaryFields, groupValues);
							using (RowReader reader = new RowReader(selectSummary, db))
							{
								while (reader.Read())
								{
									// Column 0 is the group key, and columns 1 to n hold the
									// summaries in SummaryFields order.
									SummaryState.Group group = summary.AddGroup(reader.GetNValue(0));

									for (int i = 0; i < summary.SummaryFields.Count; i++)
									{
										group.Summaries[summary.SummaryFields[i]] = reader.GetNValue(i + 1);
									}
								}
							}
						}
					}

					return table;
				}
			}
			catch (Exception exc)
			{
				// If HandleException returns instead of throwing, the method returns null.
				DataHelper.HandleException(exc);
			}

			return null;
		}

		private static DataTable SelectRows(DataGridState state, DataHelper db)
		{
			SqlSelect select = state.GenerateSelectSql(DataDestination.Grid);
			if (!state.Permissions.IsFlagSet(TagPermissions.Write))
			{
				return null;
			}

			DataTable table = state.CreatePublicTable();
			using (DbRowReader reader = new RowReader(select, db))
			{
				table = reader.FillByOrdinals(table);
			}

			// Each processor is initialized once; then each row goes through every processor in
			// list order, using one shared provider whose Row is swapped.
			List<IDataProcessor> processors = state.CreateProcessors();
			if (processors != null)
			{
				foreach (IDataProcessor processor in processors)
				{
					processor.Initialize();
				}
				
				DataRowProviderForProcessor providerForProcessor = new DataRowProviderForProcessor();
				foreach (DataRow row in table.Rows)
				{
					providerForProcessor.Row = row;
					foreach (IDataProcessor processor in processors)
					{
						processor.Process(providerForProcessor);
					}
				}
			}

			return table;
		}

		public static void RemoveDataRows(DbTable table, string idColumnName, List<int> ids)
		{
			// A null or empty id list does nothing; otherwise a single DELETE matches all the ids
			// at once.
			if (ids != null && ids.Count > 0)
			{
				var delete = new SqlDelete(table);
				delete.Where.Add(idColumnName, SqlComparisonOperator.IsEqualToAny, ids);
				using (DataHelper db = new DataHelper())
				{
					db.BeginTransaction();
					db.ExecuteNonQuery(delete);
					db.CommitTransaction();
				}
			}
		}

		public static List<MatchDataHistoryItem> GetMatchDataHistory(int matchId, StoreRefreshInfo info)
		{
			// Total is zeroed up front, and null (not an empty list) is returned when the match
			// has no history.
			info.Total = 0;

			var result = new List<MatchDataHistoryItem>();

			using (DataHelper db = new DataHelper())
			{
				var count = new SqlSelect(DbSchema.MatchDataHistory);
				count.Fields.Add(new SqlAggregateField(DbSchema.MatchDataHistory.Id));
				count.Where.Add(DbSchema.MatchDataHistory.MatchId, SqlComparisonOperator.IsEqualTo, matchId);

				db.BeginTransaction(DefaultReadIsolationLevel);

				info.Total = db.ExecuteIntScalar(count);
				if (info.Total == 0)
				{
					return null;
				}

				// The count query object is reused: its fields are replaced while the MatchId
				// filter stays.
				var select = count;
				select.Fields.Clear();
				select.AddField(DbSchema.MatchDataHistory.Id);
				select.AddField(DbSchema.MatchDataHistory.Timestamp);
				select.AddField(DbSchema.MatchDataHistory.ActionTime);
				select.Fields.Add(MatchesGridState.CreateActionTypeSelectField(
					MatchDataHistoryItemMeta.ActionType));

				// ActionName sorts by the SQL text of the action-type field; any other name goes
				// through the map, whose indexer throws KeyNotFoundException for an unknown field.
				info.Order.UpdateFields(delegate(string field)
				{
					return field == MatchDataHistoryItemMeta.ActionName
						? MatchesGridState.CreateActionTypeSelectField(string.Empty).ToString()
						: MatchDataHistoryMap[field];
				});

				// When the client gives no order, rows are ordered by Id so paging stays stable.
				if (!info.Order.AddToList(select.Order))
				{
					select.Order.Add(new SqlOrder(DbSchema.MatchDataHistory.Id));
				}

				var actionNameGenerator = new MatchActionNamesGenerator();

				select.SetPagingInfo(info.Start, info.Limit);

				bool localTime = WebHelper.Settings.DisplayDataLocalTime;

				using (RowReader reader = new RowReader(select, db))
				{
					while (reader.Read())
					{
						var item = new MatchDataHistoryItem()
						{
							Id = reader.GetInt(0),
							Timestamp = reader.GetDateTime(1),
							ActionTime = reader.GetNDateTime(2),
							ActionType = reader.GetInt(3)
						};

						// ToLocalTime converts using the server process's time zone.
						if (localTime)
						{
							item.Timestamp = item.Timestamp.ToLocalTime();
							if (item.ActionTime != null)
								item.ActionTime = item.ActionTime.Value.ToLocalTime();
						}

						item.ActionName = actionNameGenerator.GetNameForType(item.ActionType);

						result.Add(item);
					}
				}
			}

			return result;
		}
	}
}
