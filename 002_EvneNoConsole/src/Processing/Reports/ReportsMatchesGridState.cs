/*
 * Builds the query state for a report's matches grid from the report row stored in the database.
 * The constructor reads that row once. A report flagged FullDataSql supplies a complete query held
 * in DataSql; otherwise its two SQL fragments become a join and a where clause added to the base
 * grid's queries. The Generate overrides either parse DataSql.Sql and add count, ordering and
 * paging, or summary clauses, or they defer to the base class, and both paths end in
 * InjectFilters. The constructor also picks the nodes and permissions from the user's FullMatches
 * tag permissions, and UpdateExportConfig fills in the export title and the per-column settings.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using EvneNo.Console.Processing.Filtering;
using EvneNo.Console.Web;
using EvneNo.Server.Data;
using EvneNo.Server.Data.Export;
using EvneNo.Server.Data.Processing;
using EvneNo.Server.Data.Security;
using EvneNo.Server.Data.SqlBuilder;
using Newtonsoft.Json;
using ProfileSettings = EvneNo.Console.Processing.ProfileSettings;

namespace EvneNo.Console.Processing.Reports
{
    public class ReportsMatchesGridState : EndpointsData.MatchesGridState
    {
        #region Properties

        public DataSqlInfo DataSql { get; private set; }

        public bool HasDataSql { get { return DataSql != null; } }

        /// <summary>
        /// Always true here; the report filter reaches the SQL through filterInfo in InjectFilters.
        /// </summary>
        public override bool IgnoreFilter { get { return true; } }

        public override bool CanExport
        {
            get
            {
                // Needs the ExportOutput permission. With a full-query report the base CanExport
                // must also agree; without one, only ExportOutput counts. Example: permission
                // granted, DataSql set and base false gives false.
                return canExport && (DataSql == null || base.CanExport);
            }
        }

        #endregion

        #region Fields

        /// <summary>
        /// Join fragment taken from the DataSqlJoin column, and below it the where fragment taken
        /// from the DataSql column; both are set only for reports without FullDataSql.
        /// </summary>
        private SqlSimpleClause sqlJoin;
        private SqlSimpleClause sqlFilter;
        private ReportFilterInfo filterInfo;
        private ReportNodeData nodeData;
        /// <summary>
        /// Cached result of the ExportOutput permission check from the constructor.
        /// </summary>
        private bool canExport;

        #endregion

        #region Constructor

        public ReportsMatchesGridState(ReportNodeData nodeData, DataHelper db, Authorization auth, ReportFilterInfo filterInfo, FilterGroup filter,
            ProfileSettings settings)
            : base(auth, settings)
        {
            this.nodeData = nodeData;
            canExport = auth.Check(Permission.ExportOutput);
            // Any TagPermissions value other than None counts as full matches access; this later
            // chooses between the all-endpoints node and per-endpoint nodes.
            TagPermissions permissions = auth.Check(MatchesPermission.FullMatches);
            var hasFullMatchesPermissions = permissions != TagPermissions.None;

            // check if data sql
            var sqlReports = new SqlSelect(ReportsDbSchema.Reports);
            sqlReports.AddField(ReportsDbSchema.Reports.Flags);
            sqlReports.AddField(ReportsDbSchema.Reports.DataSql);
            sqlReports.AddField(ReportsDbSchema.Reports.DataSqlJoin);
            sqlReports.Where.Add(ReportsDbSchema.Reports.Id, SqlComparisonOperator.Equal, nodeData.ReportId.ToString());

            using (var reader = new RowReader(sqlReports, CommandBehavior.SingleRow, db))
            {
                // Reads the string at a column index and returns null when it is null or empty.
                // Otherwise it replaces the DRILLDOWN token with the SQL-escaped drill-down value,
                // or with an empty string when DrillDownOn is null.
                Func<int, string> checkReplacement = delegate(int index)
                {
                    var tmpSql = reader.GetNString(index);
                    if (string.IsNullOrEmpty(tmpSql))
                        return null;
                    tmpSql = SqlTokenizer.Replace(tmpSql, "DRILLDOWN", StringProcessors.EscapeForSql(nodeData.DrillDownOn ?? string.Empty));
                    return tmpSql;
                };
                string sql;
                if (reader.Read())
                {
                    // check if data sql
                    var flags = (ReportFlags)reader.GetInt(0);
                    // With FullDataSql, the DataSql column holds a whole query, and DataSql is
                    // created only when that text is non-empty after the replacement.
                    if (flags.IsFlagSet(ReportFlags.FullDataSql))
                    {
                        sql = checkReplacement(1);
                        if (sql != null)
                        {
                            DataSql = new DataSqlInfo();
                            // For an ENDPOINTS range token, GetAllowedEndpointsToken receives sql
                            // by ref and returns a token. Only users without full matches access
                            // have the allowed endpoints for their user id injected into the
                            // parsed query.
                            if (SqlTokenizer.HasRangeToken(sql, "ENDPOINTS"))
                            {
                                var userId = MembershipHelper.GetUserId();
                                if (userId != null)
                                {
                                    var allowedEndpointsToken = ReportInfo.GetAllowedEndpointsToken(ref sql);
                                    if (!hasFullMatchesPermissions)
                                    {
                                        var sqlUpdated = new SqlParsedSelect(sql);
                                        ReportInfo.InjectAllowedEndpoints(sqlUpdated, userId, allowedEndpointsToken);
                                        sql = sqlUpdated.ToString();
                                    }
                                }
                                else
                                {
                                    // With no user id the query text becomes empty, but DataSql
                                    // stays non-null, so HasDataSql is still true.
                                    sql = string.Empty;
                                }
                            }
                            DataSql.Sql = sql;
                        }
                    }
                    else
                    {
                        // inject joins and where filter
                        sql = checkReplacement(1);
                        if (sql != null)
                            sqlFilter = new SqlSimpleClause(sql);

                        sql = checkReplacement(2);
                        if (sql != null)
                            sqlJoin = new SqlSimpleClause(sql);
                    }
                }
            }

            // Reads the column set of the master report, which may differ from ReportId. The first
            // row sets FirstColumn, which the count and order-and-paging steps use.
            if (HasDataSql)
            {
                // set first Column
                var sqlColumns = new SqlSelect(ReportsDbSchema.ReportsColumns);
                sqlColumns.AddField(ReportsDbSchema.ReportsColumns.Field);
                sqlColumns.AddField(ReportsDbSchema.ReportsColumns.Flags);
                sqlColumns.AddField(ReportsDbSchema.ReportsColumns.FieldDb);
                sqlColumns.Joins.Add(new SqlJoin(ReportsDbSchema.Reports, ReportsDbSchema.Reports.ColumnSetId, ReportsDbSchema.ReportsColumns.SetId));
                sqlColumns.Where.Add(ReportsDbSchema.Reports.Id, SqlComparisonOperator.Equal, nodeData.MasterReportId.ToString());
                using (var reader = new RowReader(sqlColumns, db))
                {
                    while (reader.Read())
                    {
                        var field = reader.GetString(0);
                        var actualField = reader.GetNString(2);
                        var columnFlags = (ReportColumnFlags)reader.GetInt(1);

                        // Example: a first row with Field 'Name' and an empty FieldDb gives
                        // FirstColumn 'Name'; with FieldDb 'e.Name' it gives 'e.Name'. Later rows
                        // leave FirstColumn unchanged once it is non-empty.
                        if (string.IsNullOrEmpty(DataSql.FirstColumn))
                            DataSql.FirstColumn = string.IsNullOrEmpty(actualField) ? field : actualField;

                        if (columnFlags.IsFlagSet(ReportColumnFlags.HtmlEscape))
                            DataSql.ColumnsToEscape.Add(field);

                        if (columnFlags.IsFlagSet(ReportColumnFlags.Summary))
                            DataSql.SummaryColumns.Add(field);

                        // Only columns with a FieldDb value are mapped; GetMappedField returns
                        // unmapped names unchanged.
                        if (!string.IsNullOrEmpty(actualField))
                            DataSql.FieldsMapping[field] = actualField;
                    }
                }

                // FirstColumn stays null when the column query returns no rows, and such a report
                // is rejected.
                if (DataSql.FirstColumn == null)
                    throw new ApplicationException("The report definition is invalid.");
            }

            // Full matches access uses the all-endpoints node; the tag permissions are stored only
            // for full-query reports.
            if (hasFullMatchesPermissions)
            {
                Nodes.Nodes.Add(NodesIdsHelper.AllEndpointsNodeId);
                Nodes.NodesType = EndpointsData.NodeType.AllEndpoints;
                if (HasDataSql)
                    Permissions = permissions;
            }
            else
            {
                Nodes.NodesType = EndpointsData.NodeType.Endpoint;
                if (HasDataSql)
                {
                    // A full-query report for a user without full access uses the single node 0
                    // and the user's minimal tag permissions.
                    Nodes.Nodes.Add(0);
                    Permissions = auth.Infos.GetMinimalTagPermissions();
                }
                else
                {
                    // Otherwise the nodes are the ids of the endpoints the user has permissions
                    // on, and endpoint permissions are refreshed after they are added.
                    Nodes.Nodes.AddRange(
                        PermissionsHelper.GetEndpointsPermissions(auth, db).Select(ep => ep.Id));
                    UpdateEndpointPermissions();
                }
            }

            this.filterInfo = filterInfo;
            Filter = filter;
        }

        #endregion

        #region Methods

        public override DataTable CreatePublicTable()
        {
            // Full-query reports return null here; other reports use the base table.
            return HasDataSql ? null : base.CreatePublicTable();
        }

        internal override List<IDataProcessor> CreateProcessors()
        {
            // Same split as CreatePublicTable: null for full-query reports, otherwise the base
            // processors.
            return HasDataSql ? null : base.CreateProcessors();
        }

        /// <summary>
        /// Adds the stored join and where fragments only for non-full-query reports. The report
        /// filter is applied in both cases through its own new DataHelper, separate from any
        /// connection the caller holds, and HasDataSql is passed through to it.
        /// </summary>
        private void InjectFilters(SqlSelect sql)
        {
            if (!HasDataSql)
            {
                if (sqlJoin != null)
                    sql.Joins.Add(sqlJoin);

                if (sqlFilter != null)
                    sql.Where.Add(sqlFilter);
            }

            if (filterInfo != null)
            {
                using (var db = new DataHelper())
                {
                    filterInfo.InjectSql(db, sql, Filter, HasDataSql);
                }
            }
        }

        protected override SqlSelect GenerateCountSqlInternal()
        {
            var sql = base.GenerateCountSqlInternal();
            // Only the count path of the base queries adds AddJoins before the filters; the select
            // and summary paths go straight to InjectFilters.
            AddJoins(sql);
            InjectFilters(sql);
            return sql;
        }

        protected override SqlSelect GenerateSelectSqlInternal(EndpointsData.DataDestination dataDestination)
        {
            var sql = base.GenerateSelectSqlInternal(dataDestination);
            InjectFilters(sql);
            return sql;
        }

        protected override SqlSelect GenerateSummarySqlInternal()
        {
            var sql = base.GenerateSummarySqlInternal();
            InjectFilters(sql);
            return sql;
        }

        internal override SqlSelect GenerateCountSql()
        {
            if (HasDataSql)
            {
                // Clears the ORDER BY clause by setting it to an empty string and adds a COUNT of
                // FirstColumn to the parsed full query.
                var sql = new SqlParsedSelect(DataSql.Sql);
                sql.Parser[SqlClause.Order] = string.Empty;
                sql.Fields.Add(new SqlAggregateField(DataSql.FirstColumn, SqlAggregateFieldType.Count));
                InjectFilters(sql);
                return sql;
            }

            return base.GenerateCountSql();
        }

        internal override SqlSelect GenerateSelectSql(EndpointsData.DataDestination dataDestination)
        {
            if (HasDataSql)
            {
                var sql = new SqlParsedSelect(DataSql.Sql);

                // update fields
                Order.UpdateFields(GetMappedField);
                AddOrderAndPagingInfo(sql, DataSql.FirstColumn);
                InjectFilters(sql);
                return sql;
            }

            return base.GenerateSelectSql(dataDestination);
        }

        internal override SqlSelect GenerateSummarySql(string groupBy, List<string> summaryFields, List<object> values)
        {
            if (HasDataSql)
            {
                var sql = new SqlParsedSelect(DataSql.Sql);
                // Sets the ORDER BY clause to null, unlike the empty string used for counting,
                // before AddSummarySql adds the grouping and summary fields.
                sql.Parser[SqlClause.Order] = null;
                AddSummarySql(sql, groupBy, summaryFields, values);
                InjectFilters(sql);
                return sql;
            }

            return base.GenerateSummarySql(groupBy, summaryFields, values);
        }

        protected override string GetMappedField(string field)
        {
            // Full-query reports map through DataSql.FieldsMapping; others use the base mapping.
            return HasDataSql ? DataSql.GetMappedField(field) : base.GetMappedField(field);
        }

        public override void UpdateExportConfig(DataHelper db, ExportConfig config)
        {
            // get title
            if (!config.HasTitle)
            {
                var sqlTitle = new SqlSelect(ReportsDbSchema.Reports);
                sqlTitle.AddField(ReportsDbSchema.Reports.Title);
                sqlTitle.AddField(ReportsDbSchema.ReportsSets.Title);
                sqlTitle.Joins.Add(new SqlJoin(SqlJoinType.LeftOuter, ReportsDbSchema.ReportsSets, ReportsDbSchema.ReportsSets.Id,
                                               ReportsDbSchema.Reports.SetId));
                sqlTitle.Where.Add(ReportsDbSchema.Reports.Id, SqlComparisonOperator.Equal, nodeData.ReportId.ToString());

                using (var reader = new RowReader(sqlTitle, CommandBehavior.SingleRow, db))
                {
                    if (reader.Read())
                    {
                        config.Title = ReportInfo.GetTitleForReport(reader.GetString(0), reader.GetNString(1));
                        if (nodeData.IsDrillDown)
                            config.Title = SqlTokenizer.Replace(config.Title, "DRILLDOWN", nodeData.DrillDownOn);
                    }
                }
            }

            // set custom columns
            var sqlColumns = new SqlSelect(ReportsDbSchema.ReportsColumns);
            sqlColumns.AddField(ReportsDbSchema.ReportsColumns.Title);
            sqlColumns.AddField(ReportsDbSchema.ReportsColumns.Align);
            sqlColumns.AddField(ReportsDbSchema.ReportsColumns.ExportConfig);
            sqlColumns.Joins.Add(new SqlJoin(ReportsDbSchema.Reports, ReportsDbSchema.Reports.ColumnSetId, ReportsDbSchema.ReportsColumns.SetId));
            sqlColumns.Where.Add(ReportsDbSchema.Reports.Id, SqlComparisonOperator.Equal, nodeData.MasterReportId.ToString());
            sqlColumns.Where.Add(ReportsDbSchema.ReportsColumns.Title, SqlComparisonOperator.NotEqual);
            using (var reader = new RowReader(sqlColumns, db))
            {
                while (reader.Read())
                {
                    ExportColumnConfig columnConfig = null;
                    var strExportConfig = reader.GetNString(2);
                    if (!string.IsNullOrEmpty(strExportConfig))
                    {
                        // The stored ExportConfig text has no outer braces, so they are added to
                        // parse it as a JSON object keyed by OutputFormat. Example: stored "K":{}
                        // becomes {"K":{}}. Only the entry for the config's Format is kept.
                        var dictConfig = JsonConvert.DeserializeObject<Dictionary<OutputFormat, ExportColumnConfig>>(string.Format("{{{0}}}", strExportConfig));
                        if (dictConfig != null) dictConfig.TryGetValue(config.Format, out columnConfig);
                    }

                    // With no stored entry for this format, a default column config is used; title
                    // and alignment always come from the row.
                    if (columnConfig == null)
                        columnConfig = new ExportColumnConfig();
                    columnConfig.Title = reader.GetEString(0);
                    columnConfig.Alignment = (FieldAlignment)reader.GetByte(1);
                    config.ColumnsConfig.Add(columnConfig);
                }
            }
        }

        #endregion

        #region Nested Classes

        /// <summary>
        /// Full query text and the column details read in the constructor: first column, escaped
        /// and summary columns, and the mapping from grid field to database field.
        /// </summary>
        public class DataSqlInfo
        {
            public DataSqlInfo()
            {
                ColumnsToEscape = new List<string>();
                SummaryColumns = new List<string>();
                FieldsMapping = new Dictionary<string, string>();
            }

            public string FirstColumn { get; set; }

            public List<string> ColumnsToEscape { get; private set; }

            public List<string> SummaryColumns { get; private set; }

            public string Sql { get; set; }

            public Dictionary<string, string> FieldsMapping { get; private set; }

            public string GetMappedField(string field)
            {
                string mappedField;
                // Example: with the mapping Name to e.Name, Name gives e.Name and Id gives Id.
                return FieldsMapping.TryGetValue(field, out mappedField) ? mappedField : field;
            }
        }

        #endregion
    }
}
