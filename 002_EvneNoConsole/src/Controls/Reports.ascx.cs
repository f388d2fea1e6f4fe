/*
 * Backs a report view made of a filter panel, a grid whose columns come from database metadata,
 * and a chart. Filter panel events are wired on every load. Showing the panel reads the master
 * report's filter config and the cached filter, changes go to the filter cache, and saves persist
 * the filter unless the node is a drill-down. On a store refresh, the report node and filter
 * produce a grid state; when the configure parameter is set, fields and columns are rebuilt and
 * the order reset first, then data, summary and export scripts go to the client. Chart data comes
 * through a separate Ajax method.
 */
using System;
using System.Collections.Generic;
using System.Data;
using Coolite.Ext.Web;
using EvneNo.Console.Processing;
using EvneNo.Console.Processing.EndpointsData;
using EvneNo.Console.Processing.Reports;
using EvneNo.Console.Web;
using EvneNo.Server.Data;
using EvneNo.Server.Data.Export;
using EvneNo.Server.Data.SqlBuilder;
using EvneNo.Web;

namespace EvneNo.Console.Controls
{
    /// <summary>
    /// Client script reaches the Ajax methods of this control under the fixed alias Reports.
    /// </summary>
    [AjaxMethodProxyID(IDMode = AjaxMethodProxyIDMode.Explicit, Alias = "Reports")]
    public class Reports : System.Web.UI.UserControl
    {
        /// <summary>
        /// Client-side page object name passed into the summary and export scripts; it matches the
        /// Reports.page object that the configure script calls.
        /// </summary>
        private const string JsPageName = "Reports.page";

        protected FilterPanel filterPanel;
        protected Store store;
        protected Panel panel, chartPanel, dataPanel;
        protected GridPanel grid;

        protected void Page_Load(object sender, EventArgs e)
        {
            // AllowSave is set only on the first request, and save is offered only when a
            // membership user is logged in.
            if (!IsPostBack)
            {
                this.filterPanel.AllowSave = System.Web.Security.Membership.GetUser() != null;
            }

            // Handlers are attached on every request, postbacks included, because event
            // subscriptions are not kept between requests.
            this.filterPanel.OnShow += this.filterPanel_OnShow;
            this.filterPanel.OnChange += this.filterPanelOnChange;
            this.filterPanel.OnSave += this.filterPanel_OnSave;
        }

        private void filterPanel_OnShow(object sender, FilterPanelEventArgs e)
        {
            // With no node string, the event args are left unchanged.
            if (string.IsNullOrEmpty(e.Nodes))
                return;

            var node = new ReportNodeData(e.Nodes);
            // Saving is turned off for drill-down nodes, which matches the early return in
            // filterPanel_OnSave.
            this.filterPanel.AllowSave = !node.IsDrillDown;
            using (var db = new DataHelper())
            {
                // Config is looked up by MasterReportId, so a drill-down gets its master's config;
                // when nothing is found, Config and Filter stay as they were.
                var data = ReportsCache.GetReportFilterInfo(node.MasterReportId, db);
                if (data != null)
                {
                    e.Config = data.Config;
                    e.Filter = FiltersCache.GetFilter(e.Info);
                }
            }
        }

        private void filterPanelOnChange(object sender, FilterPanelEventArgs e)
        {
            // Stores the edited filter under the same Info key that filterPanel_OnShow reads back
            // with GetFilter.
            FiltersCache.SetFilter(e.Info, e.Filter);
        }

        private void filterPanel_OnSave(object sender, SaveFilterPanelEventArgs e)
        {
            // A save needs both a node and filter info, and drill-down nodes save nothing.
            if (string.IsNullOrEmpty(e.Nodes) || string.IsNullOrEmpty(e.Info))
                return;

            var node = new ReportNodeData(e.Nodes);
            if (node.IsDrillDown)
                return;

            // Unlike the lookup in filterPanel_OnShow, the save uses node.ReportId rather than
            // MasterReportId.
            ReportInfo.SaveReport(node.ReportId, e.Info, e.Filter, e.Access);
        }

        /// <summary>
        /// Rebuilds store fields and grid columns for a report's column set and returns the set's
        /// row class handler type, or 0 when no set row matches. The first query joins Reports to
        /// ReportsColumnSets to find the set id, and the second reads that set's columns.
        /// </summary>
        private int ConfigureColumns(DataHelper db, Guid reportId)
        {
            // Fields and columns are cleared first so the new layout does not append to the
            // previous one.
            this.store.RemoveFields();
            this.grid.ColumnModel.Columns.Clear();

            var select = new SqlSelect(ReportsDbSchema.ReportsColumnSets);
            select.AddField(ReportsDbSchema.ReportsColumnSets.Id);
            select.AddField(ReportsDbSchema.ReportsColumnSets.RowClassHandlerType);
            select.Joins.Add(new SqlJoin(ReportsDbSchema.Reports, ReportsDbSchema.ReportsColumnSets.Id, ReportsDbSchema.Reports.ColumnSetId));
            select.Where.Add(ReportsDbSchema.Reports.Id, SqlComparisonOperator.Equal, reportId.ToString());

            Guid setId;
            int rowClassHandlerType;
            using (var reader = new RowReader(select, CommandBehavior.SingleRow, db))
            {
                // Returning 0 leaves the store and grid empty, since they were cleared above.
                if (!reader.Read())
                    return 0;

                setId = reader.GetGuid(0);
                rowClassHandlerType = reader.GetByte(1);
            }

            select = new SqlSelect(ReportsDbSchema.ReportsColumns);
            select.AddField(ReportsDbSchema.ReportsColumns.Title);
            select.AddField(ReportsDbSchema.ReportsColumns.Field);
            select.AddField(ReportsDbSchema.ReportsColumns.DataType);
            select.AddField(ReportsDbSchema.ReportsColumns.Flags);
            select.AddField(ReportsDbSchema.ReportsColumns.Width);
            select.AddField(ReportsDbSchema.ReportsColumns.Align);
            select.AddField(ReportsDbSchema.ReportsColumns.Tooltip);
            select.AddField(ReportsDbSchema.ReportsColumns.Renderer);
            // Ordering by Id keeps columns in definition order, and that order also decides which
            // column becomes the default sort.
            select.Order.Add(new SqlOrder(ReportsDbSchema.ReportsColumns.Id));
            select.Where.Add(ReportsDbSchema.ReportsColumns.SetId, SqlComparisonOperator.Equal, setId.ToString());

            var isFirst = true;
            using (var reader = new RowReader(select, db))
            {
                while (reader.Read())
                {
                    var title = reader.GetNString(0);
                    var dataType = (RecordFieldType)reader.GetByte(2);
                    var field = reader.GetString(1);
                    // Every row becomes a store field, even one without a title, so untitled
                    // fields are still loaded as data but get no grid column.
                    this.store.AddField(new RecordField(field, dataType));

                    if (title == null)
                        continue;

                    // The first titled column sets the store's default ascending sort.
                    if (isFirst)
                    {
                        isFirst = false;
                        this.store.SetDefaultSort(field, SortDirection.ASC);
                    }

                    var flags = (ReportColumnFlags)reader.GetInt(3);
                    ColumnBase column;
                    // Summary-flagged columns become grouping summary columns that use Max.
                    if (flags.IsFlagSet(ReportColumnFlags.Summary))
                    {
                        column = new GroupingSummaryColumn { SummaryType = SummaryType.Max };
                    }
                    else
                    {
                        column = new Column();
                    }

                    column.Header = title;
                    column.DataIndex = field;
                    column.Sortable = flags.IsFlagSet(ReportColumnFlags.Sortable);
                    column.Groupable = flags.IsFlagSet(ReportColumnFlags.Groupable);
                    if (flags.IsFlagSet(ReportColumnFlags.Hidden))
                    {
                        column.Hidden = true;
                    }

                    column.Width = reader.GetInt(4);
                    column.Align = FieldAlignmentToCoolite((FieldAlignment)reader.GetByte(5));
                    column.Tooltip = reader.GetNString(6);
                    var renderer = reader.GetNString(7);
                    // A date column with no stored renderer gets the default date renderer; an
                    // empty but non-null renderer string gets no renderer at all.
                    if (renderer == null && dataType == RecordFieldType.Date)
                    {
                        renderer = "Ext.util.Format.DefaultDateRenderer";
                    }

                    if (!string.IsNullOrEmpty(renderer))
                    {
                        column.Renderer.Fn = renderer;
                    }

                    this.grid.ColumnModel.Columns.Add(column);
                }
            }

            return rowClassHandlerType;
        }

        /// <summary>
        /// Maps the stored alignment to the Coolite alignment; any value outside Left and Right,
        /// including unknown bytes, yields Center.
        /// </summary>
        private static Alignment FieldAlignmentToCoolite(FieldAlignment alignment)
        {
            switch (alignment)
            {
                case FieldAlignment.Left:
                    return Alignment.Left;
                case FieldAlignment.Right:
                    return Alignment.Right;
                case FieldAlignment.Center:
                    return Alignment.Center;
                default:
                    return Alignment.Center;
            }
        }

        protected void StoreOnRefreshData(object sender, StoreRefreshDataEventArgs e)
        {
            try
            {
                bool configure;
                // TryParse leaves configure false when the parameter is missing or is not a
                // boolean, so plain refreshes skip column rebuilding.
                bool.TryParse(e.Parameters["configure"], out configure);

                var state = new SummaryState();
                var info = new StoreRefreshInfo(e);
                DataTable data;

                if (!info.HasData)
                {
                    data = new DataTable();
                }
                else
                {
                    ReportsMatchesGridState gridState;
                    using (var db = new DataHelper())
                    {
                        var node = new ReportNodeData(info.Data);
                        // The grid state is built from the incoming filter before any column
                        // configuration.
                        gridState = EndpointsControlsHandler.CreateReportsGridState(db, node, info.Filter);
                        if (configure)
                        {
                            // Columns come from the master report, so a drill-down uses its
                            // master's layout; a handler type of 2, for example, sends
                            // $n().Reports.page.afterConfigure(2);
                            var rowClassHandlerType = this.ConfigureColumns(db, node.MasterReportId);
                            this.store.ScriptManager.AddScript(string.Format("$n().Reports.page.afterConfigure({0});", rowClassHandlerType));

                            // On configure, the client's sort order is replaced by one on the
                            // first grid column's DataIndex; with no columns, the order stays
                            // empty.
                            info.Order.Clear();
                            if (this.grid.ColumnModel.Columns.Count > 0)
                            {
                                var column = this.grid.ColumnModel.Columns[0];
                                var field = column.DataIndex;
                                info.Order.Add(new SqlOrder(field, true));
                            }
                        }
                    }

                    // Filter and Data are cleared after the grid state is built from them, so the
                    // data calls below receive info without them.
                    info.Filter = null;
                    info.Data = string.Empty;
                    if (gridState.HasDataSql)
                    {
                        // Summary fields are collected only when the request groups rows.
                        if (info.HasGroupBy)
                        {
                            state.SummaryFields.AddRange(gridState.DataSql.SummaryColumns);
                        }

                        // Grid states with their own data SQL go through GetGridData with the
                        // columns to escape; others use GetMatchData. Both fill the summary state.
                        data = EndpointsControlsHandler.GetGridData(gridState, gridState.DataSql.ColumnsToEscape, info, state);
                    }
                    else
                    {
                        data = EndpointsControlsHandler.GetMatchData(gridState, info, state);
                    }

                    if (state.HasSummaries)
                    {
                        // Summaries gathered during the data call are sent as client script; on
                        // configure, the store's groupField is also set to false.
                        this.store.ScriptManager.AddScript(state.GetScript(JsPageName));
                        if (configure)
                        {
                            this.store.ScriptManager.AddScript("{0}.groupField = false;", this.store.ClientID);
                        }

                    }

                    if (gridState.CanExport)
                    {
                        this.store.ScriptManager.AddScript(EndpointsControlsHandler.GetCanExportScript(JsPageName));
                    }
                }

                // A null result binds an empty list instead, so DataBind still runs on a data
                // source.
                if (data != null)
                {
                    this.store.DataSource = data;
                }
                else
                {
                    this.store.DataSource = new List<object>();
                }

                this.store.DataBind();
                // Reconfigure pushes the rebuilt columns to the client, and it runs only after
                // DataBind on configuring refreshes.
                if (configure)
                {
                    this.grid.Reconfigure();
                }
            }
            catch (Exception ex)
            {
                // Errors go to the shared handler and are not rethrown from the refresh.
                ExceptionHelper.HandleException(ex, true);
            }
        }

        [AjaxMethod]
        public void ResetGrid()
        {
            
        }

        /// <summary>
        /// Builds chart data from the cached report info and the data read through the same
        /// DataHelper. Convert.ToInt32 rounds the height to even on ties, so 250.5 becomes 250 and
        /// 251.5 becomes 252. After any exception is handled, the method returns null.
        /// </summary>
        [AjaxMethod]
        public ChartGenerator.ChartDataResponse GetChartData(string reportId, string filterId, float height)
        {
            try
            {
                using (var db = new DataHelper())
                {
                    var node = new ReportNodeData(reportId);
                    var reportInfo = ReportsCache.CreateReportInfo(db, node, filterId);
                    return new ChartGenerator(reportInfo, reportInfo.GetData(db), Convert.ToInt32(height), false).Response;
                }
            }
            catch (Exception e)
            {
                ExceptionHelper.HandleException(e);
                return null;
            }
        }
    }
}
