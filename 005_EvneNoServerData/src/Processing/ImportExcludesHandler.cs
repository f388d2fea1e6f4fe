/*
 * Reads, adds and changes the rules that keep log and match data out of the imports. Callers
 * receive the rules through the Enumerate methods, one callback per row. A match rule's type
 * limits arrive as id lists but are stored as serialized lists of names, converted through the
 * NameToIdMap pair in TypesTables. Each update opens its own DataHelper and runs the rule write
 * and the optional delete of covered data in one transaction.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using EvneNo.Server.Data.Matches;
using EvneNo.Server.Data.SqlBuilder;

namespace EvneNo.Server.Data.Processing
{
	/// <summary>
	/// The rules that leave match and log data out of the imports (MatchDataImportExclude, LogDataImportExclude).
	/// A match rule names a match or a location (with '*' and '?'), the match types and location file types it is
	/// limited to (stored as serialized lists of their names) and whether it compares the processed location.
	/// </summary>
	public static class ImportExcludesHandler
	{
		/// <summary>
		/// The names and ids of the types a match rule can be limited to.
		/// </summary>
		public class TypesTables
		{
			public TypesTables(DataHelper db)
			{
				// Both tables are read here, on the caller's connection and transaction. The
				// update only reads their Map, so no names are added.
				MatchTypes = new NameToIdMap(DbSchema.MatchTypes, db);
				LocationFileTypes = new NameToIdMap(DbSchema.LocationFileTypes, db);
			}

			public NameToIdMap MatchTypes { get; private set; }

			public NameToIdMap LocationFileTypes { get; private set; }
		}

		public static XmlDataContractSerializer<List<string>> CreateTypesSerializer()
		{
			// Reading and writing use the same serializer type, so the XML that
			// UpdateMatchDataExclude stores is what EnumerateMatchDataExcludes reads back.
			return new XmlDataContractSerializer<List<string>>();
		}

		public static void EnumerateLogDataExcludes(DataHelper db, Action<int, string> action)
		{
			var select = new SqlSelect(DbSchema.LogDataImportExclude);
			select.AddField(DbSchema.LogDataImportExclude.Id);
			select.AddField(DbSchema.LogDataImportExclude.Message);
			using (var reader = new RowReader(select, db))
			{
				while (reader.Read())
					action(reader.GetInt(0), reader.GetNString(1));
			}
		}

		public static void EnumerateMatchDataExcludes(DataHelper db, Action<int, string, List<string>, string, List<string>, bool> action)
		{
			var select = new SqlSelect(DbSchema.MatchDataImportExclude);
			select.AddField(DbSchema.MatchDataImportExclude.Id);
			// The match text is read through SqlDecryptSelectField, which pairs with the
			// SqlEncryptUpdateField used when it is written.
			select.Fields.Add(new SqlDecryptSelectField(DbSchema.MatchDataImportExclude.Match));
			select.AddField(DbSchema.MatchDataImportExclude.MatchType);
			select.AddField(DbSchema.MatchDataImportExclude.Location);
			select.AddField(DbSchema.MatchDataImportExclude.LocationType);
			select.AddField(DbSchema.MatchDataImportExclude.LocationProcessed);

			var serializer = CreateTypesSerializer();
			// A null or empty type column reads as a null list, while a stored empty list reads as
			// an empty one.
			Func<string, List<string>> readTypes = value => string.IsNullOrEmpty(value) ? null : serializer.Read(value);
			using (var reader = new RowReader(select, db))
			{
				// The callback gets the values in column order: id, match, match type names,
				// location, location type names, processed flag.
				while (reader.Read())
					action(reader.GetInt(0), reader.GetNString(1), readTypes(reader.GetNString(2)), reader.GetNString(3),
						readTypes(reader.GetNString(4)), reader.GetBool(5));
			}
		}

		/// <summary>
		/// Adds the log rule (id null) or changes it; with remove, the log rows of that message are deleted too.
		/// </summary>
		public static void UpdateLogDataExclude(int? id, string message, bool remove)
		{
			using (var db = new DataHelper())
			{
				// The rule write and the optional delete are committed together by the
				// CommitTransaction at the end.
				db.BeginTransaction();

				ISqlClause sql;
				if (id == null)
				{
					var insert = new SqlInsert(DbSchema.LogDataImportExclude);
					insert.AddField(DbSchema.LogDataImportExclude.Message, message);
					sql = insert;
				}
				else
				{
					var update = new SqlUpdate(DbSchema.LogDataImportExclude);
					update.AddField(DbSchema.LogDataImportExclude.Message, message);
					update.Where.Add(DbSchema.LogDataImportExclude.Id, SqlComparisonOperator.Equals, id.Value);
					sql = update;
				}
				db.ExecuteNonQuery(sql);

				if (remove)
				{
					var delete = new SqlDelete(DbSchema.LogData);
					// The log rows removed are only those whose Message equals the rule's message
					// exactly; no wildcards apply here.
					delete.Where.Add(DbSchema.LogData.Message, SqlComparisonOperator.Equals, message);
					db.ExecuteNonQuery(delete);
				}

				db.CommitTransaction();
			}
		}

		/// <summary>
		/// Adds the match rule (id null) or changes it, the types given by their ids; with remove, the matches
		/// the rule covers are deleted too. Returns whether any were.
		/// </summary>
		public static bool UpdateMatchDataExclude(int? id, string match, string location, List<int> matchTypes, List<int> locationTypes,
			bool locationProcessed, bool remove)
		{
			using (var db = new DataHelper())
			{
				db.BeginTransaction();

				var tables = new TypesTables(db);
				var serializer = CreateTypesSerializer();
				// Keeps the names whose ids appear in the list. With MatchTypes {A:3, B:5} and ids
				// [3, 7], the result is [A]. Ids not in the table are dropped, and null ids give
				// an empty list that is stored rather than NULL.
				Func<NameToIdMap, List<int>, string> writeTypes = (table, ids) =>
					serializer.Write(table.Map.Where(pair => ids != null && ids.Contains(pair.Value)).Select(pair => pair.Key).ToList());

				// An empty match or location is stored as NULL, a match is written encrypted, and
				// the processed flag is written as 1 or 0.
				var fields = new List<SqlUpdateField>
				{
					string.IsNullOrEmpty(match) ? new SqlUpdateField(DbSchema.MatchDataImportExclude.Match, (object)null)
						: new SqlEncryptUpdateField(DbSchema.MatchDataImportExclude.Match, match),
					new SqlUpdateField(DbSchema.MatchDataImportExclude.MatchType, writeTypes(tables.MatchTypes, matchTypes)),
					new SqlUpdateField(DbSchema.MatchDataImportExclude.Location, string.IsNullOrEmpty(location) ? null : location),
					new SqlUpdateField(DbSchema.MatchDataImportExclude.LocationType, writeTypes(tables.LocationFileTypes, locationTypes)),
					new SqlUpdateField(DbSchema.MatchDataImportExclude.LocationProcessed, locationProcessed ? 1 : 0),
				};

				ISqlClause sql;
				if (id == null)
				{
					var insert = new SqlInsert(DbSchema.MatchDataImportExclude);
					insert.Fields.AddRange(fields);
					sql = insert;
				}
				else
				{
					var update = new SqlUpdate(DbSchema.MatchDataImportExclude);
					update.Fields.AddRange(fields);
					update.Where.Add(DbSchema.MatchDataImportExclude.Id, SqlComparisonOperator.Equals, id.Value);
					sql = update;
				}
				db.ExecuteNonQuery(sql);

				// Stays 0 when remove is false, so the method then returns false.
				int removed = 0;
				if (remove)
				{
					// Turns the rule's wildcards into LIKE ones: "*.doc?" becomes "%.doc_".
					Func<string, string> toLike = pattern => pattern.Replace('*', '%').Replace('?', '_');
					var select = new SqlSelect(DbSchema.MatchData);
					select.AddField(DbSchema.MatchData.Id);
					// Only the parts the rule sets add a condition. With an empty match and
					// location and no types, the select has no condition and takes every MatchData
					// id.
					if (!string.IsNullOrEmpty(match))
						select.Where.Add(new SqlDecryptValueCondition(DbSchema.MatchData.Match, SqlComparisonOperator.Like, toLike(match)));
					if (!string.IsNullOrEmpty(location))
					{
						select.Where.Add(DbSchema.MatchData.Location, SqlComparisonOperator.Like, toLike(location));
						// When a location is given, the Processed bit of LocationType must be set
						// if the rule compares processed locations and clear otherwise. Without a
						// location, the bit is not tested.
						select.Where.Add(SqlCondition.GetBinaryAnd(DbSchema.MatchData.LocationType, (int)LocationType.Processed),
							locationProcessed ? SqlComparisonOperator.NotEqual : SqlComparisonOperator.Equal, 0);
					}
					// The type filters use the ids as given, not the names stored with the rule.
					if (matchTypes != null && matchTypes.Count > 0)
						select.Where.Add(DbSchema.MatchData.MatchTypeId, SqlComparisonOperator.In, matchTypes);
					if (locationTypes != null && locationTypes.Count > 0)
						select.Where.Add(DbSchema.MatchData.LocationFileTypeId, SqlComparisonOperator.In, locationTypes);

					var delete = new SqlDelete(DbSchema.Matches);
					// Deletes the Matches rows whose ids the MatchData select returns, with that
					// select's SQL formatted into the IN list; removed counts the deleted Matches
					// rows.
					delete.Where.Add(new SqlSimpleClause(string.Format("{0} IN ({1})", DbSchema.Matches.Id, select)));
					removed = db.ExecuteNonQuery(delete);
				}

				db.CommitTransaction();
				return removed > 0;
			}
		}
	}
}
