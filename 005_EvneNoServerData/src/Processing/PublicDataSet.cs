/*
 * Builds in code the typed DataSet that holds match and log rows for the console and for exports.
 * It has two tables whose columns are created in their constructors and kept in properties, so
 * code reads rows by column object rather than by name. Only the match table has its own row type,
 * with four columns exposed as typed properties; log rows stay plain DataRows.
 */
using System;
using System.Data;

namespace EvneNo.Server.Data.Processing
{
	/// <summary>
	/// The match and log data as the console shows and exports them.
	/// </summary>
	public class PublicDataSet : DataSet
	{
		public PublicDataSet()
		{
			// These names are the ones the data set and its tables carry, for example in the XML
			// that WriteXml produces.
			DataSetName = "PublicDataSet";
			MatchData = new MatchDataDataTable();
			LogData = new LogDataDataTable();
			Tables.Add(MatchData);
			Tables.Add(LogData);
		}

		public MatchDataDataTable MatchData { get; private set; }
		public LogDataDataTable LogData { get; private set; }

		public class MatchDataDataTable : DataTable
		{
			public MatchDataDataTable()
				: base("MatchData")
			{
				// Columns.Add returns the new column, so each property holds it. The order of
				// these calls fixes the ordinals, from Id at 0 to MatchTypeId at 13.
				IdColumn = Columns.Add("Id", typeof(int));
				TimestampColumn = Columns.Add("Timestamp", typeof(DateTime));
				EndpointColumn = Columns.Add("Endpoint", typeof(string));
				FileOwnerColumn = Columns.Add("FileOwner", typeof(string));
				UserColumn = Columns.Add("User", typeof(string));
				MatchTypeColumn = Columns.Add("MatchType", typeof(string));
				MatchColumn = Columns.Add("Match", typeof(string));
				CountColumn = Columns.Add("Count", typeof(int));
				LocationColumn = Columns.Add("Location", typeof(string));
				LocationTypeColumn = Columns.Add("LocationType", typeof(string));
				// The action is kept both as its type number and as a display name, with its color
				// stored as an int beside them.
				ActionTypeColumn = Columns.Add("ActionType", typeof(int));
				ActionNameColumn = Columns.Add("ActionName", typeof(string));
				ActionColorColumn = Columns.Add("ActionColor", typeof(int));
				MatchTypeIdColumn = Columns.Add("MatchTypeId", typeof(int));
			}

			public DataColumn IdColumn { get; private set; }
			public DataColumn TimestampColumn { get; private set; }
			public DataColumn EndpointColumn { get; private set; }
			public DataColumn FileOwnerColumn { get; private set; }
			public DataColumn UserColumn { get; private set; }
			public DataColumn MatchTypeColumn { get; private set; }
			public DataColumn MatchColumn { get; private set; }
			public DataColumn CountColumn { get; private set; }
			public DataColumn LocationColumn { get; private set; }
			public DataColumn LocationTypeColumn { get; private set; }
			public DataColumn ActionTypeColumn { get; private set; }
			public DataColumn ActionNameColumn { get; private set; }
			public DataColumn ActionColorColumn { get; private set; }
			public DataColumn MatchTypeIdColumn { get; private set; }

			/// <summary>
			/// Typed rows need both overrides. NewRowFromBuilder makes the table create
			/// MatchDataRow objects, and GetRowType gives the type DataTable uses for its row
			/// arrays.
			/// </summary>
			protected override Type GetRowType()
			{
				return typeof(MatchDataRow);
			}

			protected override DataRow NewRowFromBuilder(DataRowBuilder builder)
			{
				return new MatchDataRow(builder);
			}
		}

		public class MatchDataRow : DataRow
		{
			/// <summary>
			/// The constructor is internal, so code outside the assembly gets rows only from the
			/// table.
			/// </summary>
			internal MatchDataRow(DataRowBuilder builder)
				: base(builder)
			{
			}

			/// <summary>
			/// The cast holds because only MatchDataDataTable creates these rows.
			/// </summary>
			private MatchDataDataTable TypedTable
			{
				get { return (MatchDataDataTable)Table; }
			}

			public string MatchType
			{
				// Reading a column that holds DBNull through these properties throws
				// InvalidCastException.
				get { return (string)this[TypedTable.MatchTypeColumn]; }
				set { this[TypedTable.MatchTypeColumn] = value; }
			}

			public int ActionType
			{
				get { return (int)this[TypedTable.ActionTypeColumn]; }
				set { this[TypedTable.ActionTypeColumn] = value; }
			}

			public int ActionColor
			{
				get { return (int)this[TypedTable.ActionColorColumn]; }
				set { this[TypedTable.ActionColorColumn] = value; }
			}

			public int MatchTypeId
			{
				get { return (int)this[TypedTable.MatchTypeIdColumn]; }
				set { this[TypedTable.MatchTypeIdColumn] = value; }
			}

			/// <summary>
			/// Lets callers test ActionType for DBNull before reading the int property.
			/// </summary>
			public bool IsActionTypeNull()
			{
				return IsNull(TypedTable.ActionTypeColumn);
			}
		}

		/// <summary>
		/// Has no row type of its own, so its rows are plain DataRows read through the column
		/// properties.
		/// </summary>
		public class LogDataDataTable : DataTable
		{
			public LogDataDataTable()
				: base("LogData")
			{
				IdColumn = Columns.Add("Id", typeof(int));
				TimestampColumn = Columns.Add("Timestamp", typeof(DateTime));
				EndpointColumn = Columns.Add("Endpoint", typeof(string));
				UserColumn = Columns.Add("User", typeof(string));
				LogTypeColumn = Columns.Add("LogType", typeof(string));
				MessageColumn = Columns.Add("Message", typeof(string));
			}

			public DataColumn IdColumn { get; private set; }
			public DataColumn TimestampColumn { get; private set; }
			public DataColumn EndpointColumn { get; private set; }
			public DataColumn UserColumn { get; private set; }
			public DataColumn LogTypeColumn { get; private set; }
			public DataColumn MessageColumn { get; private set; }
		}
	}
}
