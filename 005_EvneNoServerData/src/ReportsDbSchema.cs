/*
 * Static catalogue of column names for the report tables, with one shared instance per table. Each
 * table subclasses DbTable, gives its bare name through RawTableName and resolves every column
 * once, in its constructor, through GetFieldName, keeping the result in a property with a private
 * setter. Callers pass these strings to the SQL builders instead of literal column names, the same
 * way PermissionsHelper uses DbSchema's tables with SqlSelect; SqlUpdate also accepts a DbTable
 * directly and reads its TableName.
 */
namespace EvneNo.Server.Data
{
	public static class ReportsDbSchema
	{
		/// <summary>
		/// The instances are built during type initialization, so every caller shares the same
		/// resolved names and readonly keeps them from being swapped.
		/// </summary>
		public static readonly ReportsFoldersTable ReportsFolders = new ReportsFoldersTable();
		public static readonly ReportsSetsTable ReportsSets = new ReportsSetsTable();
		public static readonly ReportsTable Reports = new ReportsTable();
		public static readonly ReportsColumnSetsTable ReportsColumnSets = new ReportsColumnSetsTable();
		public static readonly ReportsColumnsTable ReportsColumns = new ReportsColumnsTable();
		public static readonly SavedReportsTable SavedReports = new SavedReportsTable();

		/// <summary>
		/// Folder table with Id, Title and Sort columns.
		/// </summary>
		public class ReportsFoldersTable : DbTable
		{
			/// <summary>
			/// Only the bare name is given here; SqlUpdate(DbTable) reads the separate TableName
			/// property instead.
			/// </summary>
			public override string RawTableName
			{
				get { return "ReportsFolders"; }
			}

			/// <summary>
			/// GetFieldName runs once per column here, and the properties later hand back the
			/// stored string without resolving it again.
			/// </summary>
			public ReportsFoldersTable()
			{
				Id = GetFieldName("Id");
				Title = GetFieldName("Title");
				Sort = GetFieldName("Sort");
			}

			public string Id { get; private set; }
			public string Sort { get; private set; }
			public string Title { get; private set; }
		}

		/// <summary>
		/// Same columns as the folder table plus FolderId.
		/// </summary>
		public class ReportsSetsTable : DbTable
		{
			public override string RawTableName
			{
				get { return "ReportsSets"; }
			}

			public ReportsSetsTable()
			{
				Id = GetFieldName("Id");
				Title = GetFieldName("Title");
				Sort = GetFieldName("Sort");
				FolderId = GetFieldName("FolderId");
			}

			public string Id { get; private set; }
			public string Sort { get; private set; }
			public string Title { get; private set; }
			public string FolderId { get; private set; }
		}

		/// <summary>
		/// The widest table: besides Sql and DataSql it carries DataSqlJoin, DrillDownReport, Flags
		/// and the two column-set ids ColumnSetId and FilterColumnSetId.
		/// </summary>
		public class ReportsTable : DbTable
		{
			public override string RawTableName
			{
				get { return "Reports"; }
			}

			public ReportsTable()
			{
				Id = GetFieldName("Id");
				SetId = GetFieldName("SetId");
				Sort = GetFieldName("Sort");
				Title = GetFieldName("Title");
				Style = GetFieldName("Style");
				Sql = GetFieldName("Sql");
				Flags = GetFieldName("Flags");
				DrillDownReport = GetFieldName("DrillDownReport");
				FolderId = GetFieldName("FolderId");				
				DataSql = GetFieldName("DataSql");
				DataSqlJoin = GetFieldName("DataSqlJoin");
				ColumnSetId = GetFieldName("ColumnSetId");
				FilterColumnSetId = GetFieldName("FilterColumnSetId");
			}

			public string Id { get; private set; }
			public string SetId { get; private set; }
			public string Sort { get; private set; }
			public string Title { get; private set; }
			public string Style { get; private set; }
			public string Sql { get; private set; }
			public string Flags { get; private set; }
			public string DrillDownReport { get; private set; }
			public string FolderId { get; private set; }
			public string DataSql { get; private set; }
			public string DataSqlJoin { get; private set; }

			/// <summary>
			/// Column Set Id for a Report.
			/// </summary>
			public string ColumnSetId { get; private set; }

			public string FilterColumnSetId { get; private set; }
		}

		/// <summary>
		/// Column-set table with only Id and RowClassHandlerType.
		/// </summary>
		public class ReportsColumnSetsTable : DbTable
		{
			public override string RawTableName
			{
				get { return "ReportsColumnSets"; }
			}

			public ReportsColumnSetsTable()
			{
				Id = GetFieldName("Id");
				RowClassHandlerType = GetFieldName("RowClassHandlerType");
			}

			public string Id { get; private set; }
			public string RowClassHandlerType { get; private set; }
		}

		/// <summary>
		/// Per-column rows keyed by Id and SetId, holding both Field and FieldDb plus display
		/// columns such as Width, Align, Tooltip, Renderer and ExportConfig.
		/// </summary>
		public class ReportsColumnsTable : DbTable
		{
			public override string RawTableName
			{
				get { return "ReportsColumns"; }
			}

			public ReportsColumnsTable()
			{
				Id = GetFieldName("Id");
				SetId = GetFieldName("SetId");
				Title = GetFieldName("Title");
				Field = GetFieldName("Field");
				FieldDb = GetFieldName("FieldDb");
				DataType = GetFieldName("DataType");
				Flags = GetFieldName("Flags");
				Width = GetFieldName("Width");
				Align = GetFieldName("Align");
				Tooltip = GetFieldName("Tooltip");
				Renderer = GetFieldName("Renderer");
				ExportConfig = GetFieldName("ExportConfig");
			}

			public string Id { get; private set; }
			public string SetId { get; private set; }
			public string Title { get; private set; }
			public string Field { get; private set; }
			public string FieldDb { get; private set; }
			public string DataType { get; private set; }
			public string Flags { get; private set; }
			public string Width { get; private set; }
			public string Align { get; private set; }
			public string Tooltip { get; private set; }
			public string Renderer { get; private set; }
			public string ExportConfig { get; private set; }
		}

		/// <summary>
		/// Saved report rows, each with BaseReportId, Definition, UserId and Access columns.
		/// </summary>
		public class SavedReportsTable : DbTable
		{
			public override string RawTableName
			{
				get { return "SavedReports"; }
			}

			public SavedReportsTable()
			{
				Id = GetFieldName("Id");
				Title = GetFieldName("Title");
				BaseReportId = GetFieldName("BaseReportId");
				Definition = GetFieldName("Definition");
				UserId = GetFieldName("UserId");
				Access = GetFieldName("Access");
			}

			public string Id { get; private set; }
			public string Title { get; private set; }
			public string BaseReportId { get; private set; }
			public string Definition { get; private set; }
			public string UserId { get; private set; }
			public string Access { get; private set; }
		}
	}
}
