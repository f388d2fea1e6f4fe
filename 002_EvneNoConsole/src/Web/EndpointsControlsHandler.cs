/*
 * Turns grid-store requests from the console into calls on the grid data layer, and enqueues
 * purges of match and log data. GetGridData is the shared path: it fills a DataGridState with
 * nodes, paging, order and filter taken from the StoreRefreshInfo, fetches the rows, escapes the
 * chosen text columns for HTML and reports the total back to the store. The match and log wrappers
 * supply their own state type and column lists. Match rows are then given a display color from the
 * profile settings and a numeric match-type id. The static lookup tables are filled once in the
 * static constructor and are only read afterwards.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Web;
using Coolite.Ext.Web;
using EvneNo.Console.Processing;
using EvneNo.Console.Processing.EndpointsData;
using EvneNo.Console.Processing.Filtering;
using EvneNo.Console.Processing.Reports;
using EvneNo.Server.Data;
using EvneNo.Server.Data.Matches;
using EvneNo.Server.Data.Processing;
using EvneNo.Server.Data.Security;
using EvneNo.Server.Data.ServiceJobs;
using EvneNo.Server.Data.SqlBuilder;
using PublicDataSet = EvneNo.Server.Data.Processing.PublicDataSet;

namespace EvneNo.Console.Web
{
    public static class EndpointsControlsHandler
    {
        /// <summary>
        /// Gives the deleted-row change set a shape that carries nothing but the row id.
        /// </summary>
        private sealed class IdOnly
        {
            public int Id {
                get;
                set;
            }
        }

        private const string MatchDataFilterId = "matchDataControl_filterPanel";
        private const string LogDataFilterId = "logDataControl_filterPanel";
        /// <summary>
        /// Maps a match type name to its position in the list from MatchTypeNames.GetInfos;
        /// GetMatchData writes that position into each row.
        /// </summary>
        private static readonly Dictionary<string, int> MatchTypesIds = new Dictionary<string, int>();
        /// <summary>
        /// Maps a column the grid may group by to the column used in its place, here from the
        /// action name to the action type.
        /// </summary>
        private static readonly Dictionary<string, string> MatchGroupByColumnsMappings = new Dictionary<string, string>();

        static EndpointsControlsHandler() {
            var matchTypes = MatchTypeNames.GetInfos();
            for (var i = 0; i < matchTypes.Count; i++) {
                var info = matchTypes[i];
                MatchTypesIds[info.Name] = i;
            }

            var matchData = new PublicDataSet.MatchDataDataTable();
            MatchGroupByColumnsMappings[matchData.ActionNameColumn.ColumnName] = matchData.ActionTypeColumn.ColumnName;
        }

        /// <summary>
        /// Uses the same list positions as MatchTypesIds but keys them by Title instead of Name, so
        /// script code and row MatchTypeId values agree.
        /// </summary>
        public static Dictionary<String, Object> GetMatchTypeIdPropsForScript() {
            var props = new Dictionary<String, Object>();

            var matchInfos = MatchTypeNames.GetInfos();
            for (var i = 0; i < matchInfos.Count; i++) {
                var info = matchInfos[i];
                props[info.Title] = i;
            }

            return props;
        }

        private static Int32 GetMatchDataColor(ProfileSettings settings, Int32 actionType) {
            // The mask keeps only the low six bits before the enum match, so 70 is handled as 6; a
            // value that matches no listed action gets DefaultColor.
            switch ((MatchAction)(actionType &= 63)) {
                case MatchAction.None:
                    return settings.MatchColors.None;
                case MatchAction.Quarantine:
                    return settings.MatchColors.Quarantine;
                case MatchAction.Scrub:
                    return settings.MatchColors.Scrub;
                case MatchAction.Secure:
                    return settings.MatchColors.Secure;
                case MatchAction.Shred:
                    return settings.MatchColors.Shred;
                case MatchAction.Ignore:
                    return settings.MatchColors.Ignore;
                case MatchAction.Recycle:
                    return settings.MatchColors.Recycle;
                default:
                    return settings.MatchColors.DefaultColor;
            }
        }

        public static String GetCanExportScript(String page) {
            // For page "matches" this yields the script "$n().matches.allowExport();".
            return $"$n().{page}.allowExport();";
        }

        public static ReportsMatchesGridState CreateReportsGridState(DataHelper db, ReportNodeData nodeData, String filterId) {
            // A report with a saved id takes the first part of the stored filter; otherwise the
            // filter comes from the cache by filterId.
            var filter = nodeData.SavedId.HasValue
                               ? ReportInfo.ReadSavedFilter(db, nodeData.SavedId.Value).First
                               : FiltersCache.GetFilter(filterId);

            var auth = WebHelper.Authorization;
            // The report's filter info is looked up only when a filter was found; with no filter,
            // null is passed in its place.
            return new ReportsMatchesGridState(nodeData, db, auth, filter != null ? ReportsCache.GetReportFilterInfo(nodeData.MasterReportId, db) : null, filter, WebHelper.Settings);
        }

        public static DataTable GetLogData(StoreRefreshDataEventArgs e, out Boolean canExport) {
            var logData = new PublicDataSet.LogDataDataTable();

            var state = new LogsGridState(WebHelper.Authorization, WebHelper.Settings);
            var table = GetGridData(state, new List<String> {
                logData.EndpointColumn.ColumnName,
                logData.UserColumn.ColumnName,
                logData.LogTypeColumn.ColumnName,
                logData.MessageColumn.ColumnName
            }, new StoreRefreshInfo(e), null);
            canExport = state.CanExport;
            // When there is no data, an empty typed log table is returned, so the caller still
            // gets the expected columns.
            return table ?? logData;
        }

        public static DataTable GetMatchData(StoreRefreshDataEventArgs e, SummaryState summary, out Boolean canExport) {
            var state = new MatchesGridState(WebHelper.Authorization, WebHelper.Settings);
            var result = GetMatchData(state, new StoreRefreshInfo(e), summary);
            canExport = state.CanExport;
            return result;
        }

        public static DataTable GetMatchData(MatchesGridState state, StoreRefreshInfo info, SummaryState summary) {
            var matchData = new PublicDataSet.MatchDataDataTable();
            // When grouping, the group-by column is remapped first and Count is added as a summary
            // field, so each group shows its row count.
            if (info.HasGroupBy) {
                info.UpdateGroupBy(MatchGroupByColumnsMappings);
                if (summary != null) {
                    summary.SummaryFields.Add(matchData.CountColumn.ColumnName);
                }
            }

            var table = GetGridData(state, new List<String> {
                matchData.EndpointColumn.ColumnName,
                matchData.UserColumn.ColumnName,
                matchData.MatchColumn.ColumnName,
                matchData.MatchTypeColumn.ColumnName,
                matchData.LocationColumn.ColumnName,
                matchData.LocationTypeColumn.ColumnName,
                matchData.ActionNameColumn.ColumnName
            }, info, summary);

            // Null from GetGridData means no nodes, invalid nodes or an error; the empty typed
            // table keeps the grid's schema.
            if (table == null) {
                return matchData;
            }

            var settings = WebHelper.Settings;
            foreach (PublicDataSet.MatchDataRow row in table.Rows) {
                // A row with no action type gets color 0 instead of a settings color.
                row.ActionColor = row.IsActionTypeNull() ? 0 : GetMatchDataColor(settings, row.ActionType);

                // A match type name that is missing from the lookup is given the id -1.
                if (!MatchTypesIds.TryGetValue(row.MatchType, out var matchTypeId)) {
                    matchTypeId = -1;
                }
                row.MatchTypeId = matchTypeId;
            }

            return table;
        }

        public static List<MatchDataHistoryItem> GetMatchDataHistory(StoreRefreshDataEventArgs e) {
            try {
                var info = new StoreRefreshInfo(e);
                int matchDataId;
                // The store data must be a whole number naming the match row; for missing or
                // non-numeric data an empty list is returned instead of throwing.
                if (!info.HasData || !Int32.TryParse(info.Data, out matchDataId)) {
                    return new List<MatchDataHistoryItem>();
                }

                var history = GridDataHandler.GetMatchDataHistory(matchDataId, info);
                if (history != null) {
                    var settings = WebHelper.Settings;
                    foreach (var row in history) {
                        // Unlike the main match grid, history rows are colored without a null
                        // check on the action type.
                        row.ActionColor = GetMatchDataColor(settings, row.ActionType);
                    }

                    return history;
                }
            }
            catch (Exception ex) {
                // After the exception is handled, control falls through to the empty list below,
                // so the grid shows no rows.
                ExceptionHelper.HandleException(ex);
            }

            return new List<MatchDataHistoryItem>();
        }

        public static DataTable GetGridData(DataGridState state, List<String> columnsToEscape, StoreRefreshInfo info, SummaryState summary) {
            try {
                // Nodes are taken from the request only when the state has none yet; a request
                // without data then returns no table.
                if (!state.Nodes.HasNodes) {
                    if (!info.HasData) {
                        return null;
                    }

                    state.Nodes = NodesIdsHelper.BuildNodesState(info.Data);
                    // The built node state is rejected when its IDs are of mixed types; the raw
                    // parameter is logged to help find the sender.
                    if (!state.Nodes.IsValid) {
                        var log = LogHelper.CreateInternalLog();
                        log.Context.Add("Nodes Parameter: ", info.Data);
                        log.LogError("Not all IDs were of the same type");
                        return null;
                    }
                }

                state.Offset = info.Start;
                state.PageSize = info.Limit;
                state.Order = info.Order;
                // An empty filter id leaves any filter already on the state in place.
                if (!String.IsNullOrEmpty(info.Filter)) {
                    state.Filter = FiltersCache.GetFilter(info.Filter);
                }

                if (summary != null) {
                    summary.GroupBy = info.GroupBy;
                }

                var table = GridDataHandler.GetRows(state, summary);
                if (table != null) {
                    foreach (DataRow row in table.Rows) {
                        foreach (var cell in columnsToEscape) {
                            // Null cells and empty strings are left alone; only non-empty strings
                            // in the listed columns are HTML-escaped before the store sends them.
                            if (row.IsNull(cell)) {
                                continue;
                            }

                            var str = row[cell] as String;
                            if (!String.IsNullOrEmpty(str)) {
                                row[cell] = StringProcessors.EscapeForHtml(str);
                            }
                        }
                    }
                }

                // The store receives the state's Count as the total for paging, separately from
                // the rows of this page.
                info.Total = state.Count;
                return table;
            }
            catch (Exception ex) {
                ExceptionHelper.HandleException(ex);
            }

            return null;
        }

        /// <summary>
        /// The DataPurge permission check comes before the delete, so a failed check removes
        /// nothing; all deleted ids go to the data layer in one call.
        /// </summary>
        public static void RemoveRows(BeforeStoreChangedEventArgs e, DbTable table, String idColumnName) {
            try {
                try {
                    WebHelper.Authorization.Verify(Permission.DataPurge);
                    GridDataHandler.RemoveDataRows(table, idColumnName, e.DataHandler.ObjectData<IdOnly>().Deleted.Select(row => row.Id).ToList());
                }
                catch (Exception ex) {
                    ExceptionHelper.HandleException(ex, true);
                }
            }
            finally {
                // The store's own save is always cancelled, since the deletion is done here or has
                // failed.
                e.Cancel = true;
            }
        }

        public static void EnqueuePurgeMatchData(FilterGroup filter) {
            EnqueuePurgeData(filter, new MatchesGridState(), DbSchema.MatchData);
        }

        public static void EnqueuePurgeLogData(FilterGroup filter) {
            EnqueuePurgeData(filter, new LogsGridState(), DbSchema.LogData);
        }

        /// <summary>
        /// Builds a purge job from the filter and queues it instead of deleting rows straight away;
        /// an invalid filter, a failed permission check or a failed enqueue each throw.
        /// </summary>
        private static void EnqueuePurgeData(FilterGroup filter, DataGridState state, DbTable table) {
            if (!filter.IsValid) {
                throw new InformationException("The filer cannot be empty.");
            }

            state.Permissions = TagPermissions.NormalUser;

            WebHelper.Authorization.Verify(Permission.DataPurge);

            // Items are cleared from the filter before it is set on the state and turned into
            // conditions.
            filter.ClearItems();
            state.Filter = filter;
            var con = state.BuildFilterConditions(null, false);
            // The built conditions go to the job as text; when no condition is built, an empty
            // string is sent.
            if (!ServicesHelper.Enqueue(new PurgeDataContract(table.RawTableName, con?.ToString() ?? String.Empty, false))) {
                throw new InformationException("Scheduling of the data purging failed.");
            }
        }

        /// <summary>
        /// Only the match-data and log-data filter panel ids are recognised; an empty or unknown id
        /// returns false, and any thrown error is handled here and also gives false.
        /// </summary>
        public static Boolean PurgeFilteredRows(String filterId) {
            try {
                if (String.IsNullOrEmpty(filterId)) {
                    return false;
                }

                var filter = FiltersCache.GetFilter(filterId);
                if (filter == null) {
                    throw new InformationException("The filter was not set.");
                }

                if (filterId == MatchDataFilterId) {
                    EnqueuePurgeMatchData(filter);
                }
                else if (filterId == LogDataFilterId) {
                    EnqueuePurgeLogData(filter);
                }
                else {
                    return false;
                }

                return true;
            }
            catch (Exception ex) {
                ExceptionHelper.HandleException(ex);
            }

            return false;
        }
    }
}
