    /*
     * Serves three Ajax calls for an endpoints summary. Each call parses the node list into a
     * NodesState and stops early when it is invalid. GetData combines six counting subqueries into
     * one SELECT, each narrowed to the chosen endpoints or tag by AddCommonSql. GetEndpointData
     * lists each endpoint with its latest finished search. GetChartData loads a report through
     * ReportInfo and adds a ReportFilterProvider unless all endpoints are selected. Exceptions go
     * to ExceptionHelper, and the call then returns null.
     */
    using System;
using System.Collections.Generic;
using System.Web.UI;
using Coolite.Ext.Web;
using System.Linq;
using System.Data;
using System.Text;
using EvneNo.Server.Data;
using EvneNo.Server.Data.Matches;
using EvneNo.Server.Data.Security;
using EvneNo.Server.Data.SqlBuilder;
using EvneNo.Server.Data.Tags;
using EvneNo.Console.Processing;
using EvneNo.Console.Processing.Reports;
using EvneNo.Console.Processing.EndpointsData;
using EvneNo.Console.Web;

namespace EvneNo.Console.Controls
{
    [AjaxMethodProxyID(IDMode = AjaxMethodProxyIDMode.Alias, Alias = "EndpointsSummary")]
    public partial class Summary : UserControl
    {
        /// <summary>
        /// Pairs a display name, which becomes the column alias and result key, with its own query.
        /// </summary>
        class SummaryDataScalar
        {
            public SummaryDataScalar(string name, Func<SqlSelect> createSql)
            {
                Name = name;
                // The factory runs right away, so each scalar holds its own SqlSelect;
                // AddCommonSql later changes that object in place.
                Sql = createSql();
            }

            public string Name { get; private set; }
            public SqlSelect Sql { get; private set; }
        }

        /// <summary>
        /// Narrows a report's SQL to the selected nodes; GetSummaryChartReportInfo does not create
        /// it when all endpoints are selected.
        /// </summary>
        class ReportFilterProvider : IReportFilterProvider
        {
            /// <summary>
            /// The report query must expose this MatchData column, because both filter branches
            /// refer to it by name.
            /// </summary>
            private const string EndpointsField = "MatchData.EndpointId";

            NodesState nodes;

            public ReportFilterProvider(NodesState nodes)
            {
                this.nodes = nodes;
            }

            /// <summary>
            /// Endpoint nodes become an IN filter on the endpoint id. For any other node type, the
            /// query joins to TagsEndpoints and the nested-tag join for FirstNode only, so other
            /// tag nodes are ignored. With no nodes and no endpoint type, the query is left
            /// unchanged.
            /// </summary>
            public void InjectFilter(DataHelper db, SqlParsedSelect sql)
            {
                if (nodes.NodesType == NodeType.Endpoint)
                {
                    sql.Where.Add(EndpointsField, SqlComparisonOperator.In, reportParameter: nodes.Nodes);
                    return;
                }

                if (nodes.HasNodes)
                {
                    sql.Joins.Add(new SqlJoin(DbSchema.TagsEndpoints, DbSchema.TagsEndpoints.EndpointId, EndpointsField));
                    sql.Joins.Add(TagProcessor.GetFuncGetNestedTagsJoin(nodes.FirstNode));
                }
            }
        }


        protected void Page_Load(object sender, EventArgs e) { }

        [AjaxMethod]
        public ChartGenerator.ChartDataResponse GetChartData(string reportId, string nodesList, float height)
        {
            try
            {
                var nodes = NodesIdsHelper.BuildNodesState(nodesList);
                if (!nodes.IsValid)
                    return new ChartGenerator.ChartDataResponse { HasData = false };

                using (var db = new DataHelper())
                {
                    // ReportNodeData turns the client's report string into the Guid that
                    // ReportInfo loads.
                    var reportInfo = GetSummaryChartReportInfo(WebHelper.Authorization, new ReportNodeData(reportId).ReportId, nodes);
                    // Convert.ToInt32 rounds the float height to the nearest whole number, with
                    // halves going to even: 300.5 becomes 300. Drill-down is turned off for this
                    // summary chart.
                    return new ChartGenerator(reportInfo, reportInfo.GetData(db), Convert.ToInt32(height), disableDrillDown: true).Response;
                }
            }
            catch (Exception e)
            {
                ExceptionHelper.HandleException(e);
                // The client receives null after any failure, not an empty response.
                return null;
            }
        }

        [AjaxMethod]
        public System.Collections.Generic.List<object> GetData(string nodesList)
        {
            try
            {
                var nodes = NodesIdsHelper.BuildNodesState(nodesList);
                if (!nodes.IsValid)
                    return null;

                var data = new List<object>();
                // Each dictionary entry becomes one row object, with the already formatted count
                // as value and the scalar name as name.
                foreach (var pair in BindScalars(nodes))
                    data.Add(new { value = pair.Value, name = pair.Key });

                return data;
            }
            catch (Exception e)
            {
                ExceptionHelper.HandleException(e);
                return null;
            }
        }

        [AjaxMethod]
        public System.Collections.Generic.List<object> GetEndpointData(string nodesList)
        {
            try
            {
                var nodes = NodesIdsHelper.BuildNodesState(nodesList);
                if (!nodes.IsValid)
                    return null;

                var data = new List<object>();

                // search data
                var sql = CreateSearchSql();
                // The order of fields matters: Name is column 0 and LastSearched is column 1, and
                // the reader below reads them by those positions.
                sql.AddField(DbSchema.Endpoints.Name);
                sql.Fields.Add(new SqlAggregateField(DbSchema.SearchDetails.SearchEnd, SqlAggregateFieldType.Max, "LastSearched"));
                // Searches without an end time are skipped, so LastSearched reflects only finished
                // searches, and GetDateTime(1) does not meet a null from this filter.
                sql.Where.Add(DbSchema.SearchDetails.SearchEnd, SqlComparisonOperator.IsNotNull);
                sql.Joins.Add(new SqlJoin(DbSchema.Endpoints, DbSchema.Endpoints.Id, DbSchema.MatchLocations.EndpointId));

                AddCommonSql(sql, nodes);

                // Grouping is needed because Max is selected together with the plain Name field.
                sql.Group = true;
                sql.Order.Add(new SqlOrder("LastSearched", false));

                // The setting is read once before the loop, so every row uses the same time mode.
                bool displayDataLocalTime = WebHelper.Settings.DisplayDataLocalTime;

                using (var db = new DataHelper())
                using (var reader = new RowReader(sql, db))
                    while (reader.Read())
                        data.Add(new { endpoint = reader.GetString(0),  lastsearch = displayDataLocalTime ? reader.GetDateTime(1).ToLocalTime() : reader.GetDateTime(1)});

                return data;
            }
            catch (Exception e)
            {
                ExceptionHelper.HandleException(e);
                return null;
            }
        }

        /// <summary>
        /// Chains SearchDetails to MatchDataHistory, Matches and MatchLocations. This puts
        /// MatchLocations.EndpointId in the query, which AddCommonSql and the endpoint counts rely
        /// on.
        /// </summary>
        static SqlSelect CreateSearchSql()
        {
            var sql = new SqlSelect(new [] {DbSchema.SearchDetails});
            sql.Joins.Add(new SqlJoin(DbSchema.MatchDataHistory, DbSchema.MatchDataHistory.SearchId, DbSchema.SearchDetails.Id));
            sql.Joins.Add(new SqlJoin(DbSchema.Matches, DbSchema.Matches.Id, DbSchema.MatchDataHistory.MatchId));
            sql.Joins.Add(new SqlJoin(DbSchema.MatchLocations, DbSchema.MatchLocations.Id, DbSchema.Matches.MatchLocationId));
            return sql;
        }

        /// <summary>
        /// The caller's query must already include MatchLocations. The query is left unfiltered
        /// when there are no nodes or all endpoints are selected. Endpoint nodes become an IN list,
        /// and a tag node adds the same two joins used by ReportFilterProvider.
        /// </summary>
        static void AddCommonSql(SqlSelect sql, NodesState nodes)
        {
            if (nodes.HasNodes && !nodes.IsAllEndpoints)
            {
                if (nodes.NodesType == NodeType.Endpoint)
                    sql.Where.Add(DbSchema.MatchLocations.EndpointId, SqlComparisonOperator.In, reportParameter: nodes.Nodes);
                else
                {
                    sql.Joins.Add(new SqlJoin(DbSchema.TagsEndpoints, DbSchema.TagsEndpoints.EndpointId, DbSchema.MatchLocations.EndpointId));
                    sql.Joins.Add(TagProcessor.GetFuncGetNestedTagsJoin(nodes.FirstNode));
                }
            }
        }

        /// <summary>
        /// Runs all scalars in one round trip and returns the formatted counts keyed by the column
        /// aliases.
        /// </summary>
        static Dictionary<string, string> BindScalars(NodesState nodes)
        {
            var scalars = GetSummaryDataScalars();
            var data = new Dictionary<string, string>();

            using (var db = new DataHelper())
            {
                // The filters must be added before the formatting below turns each SqlSelect into
                // text.
                scalars.ForEach(s => AddCommonSql(s.Sql, nodes));

                var sql = new StringBuilder("SELECT ");
                // The result looks like SELECT (q1) as 'Number of Searches',(q2) as '...'. The
                // names are placed inside quotes as they are, so a name containing a quote would
                // break the statement.
                scalars.Join(",", sql, s => string.Format("({0}) as '{1}'", s.Sql, s.Name));

                using (var reader = new RowReader(new SqlSimpleClause(sql.ToString()), CommandBehavior.SingleRow, db))
                {
                    if (reader.Read())
                        for (int i = 0; i < reader.Reader.FieldCount; i++)
                            data[reader.Reader.GetName(i)] = reader.IsNull(i) ? string.Empty : reader.GetInt(i).ToString("#,#");
                }
            }

            return data;
        }

        /// <summary>
        /// Builds a fresh list of six scalars on each call, so the filters added in BindScalars
        /// never build up across requests.
        /// </summary>
        static List<SummaryDataScalar> GetSummaryDataScalars()
        {
            // A last action of None or Ignore counts as unprotected. The Protected query uses
            // NotIn and the Unprotected query uses In on this same list, so together they split
            // the matches that have a last action.
            var unsecuredActionTypes = new List<int> { (int)MatchAction.None, (int)MatchAction.Ignore };

            return new List<SummaryDataScalar>
            {
                 new SummaryDataScalar("Number of Endpoints Searched", () =>
                 {
                    var sql = CreateSearchSql();
                    sql.Fields.Add(new SqlAggregateField(DbSchema.MatchLocations.EndpointId, SqlAggregateFieldType.Count) { Distinct = true });
                    sql.Where.Add(DbSchema.SearchDetails.SearchEnd, SqlComparisonOperator.IsNotNull);
                    return sql;
                 }),
                new SummaryDataScalar("Number of Endpoints with Matches", () =>
                {
                    // Counts endpoints that have any match location, with no search join, so this
                    // can differ from the searched-endpoints figure.
                    var sql = new SqlSelect(new[] { DbSchema.MatchLocations });
                    sql.Fields.Add(new SqlAggregateField(DbSchema.MatchLocations.EndpointId, SqlAggregateFieldType.Count) { Distinct = true });
                    return sql;
                }),
                new SummaryDataScalar("Number of Searches", () =>
                {
                    var sql = CreateSearchSql();
                    sql.Fields.Add(new SqlAggregateField(DbSchema.SearchDetails.Id, SqlAggregateFieldType.Count) { Distinct = true });
                    // Unlike the endpoint count, this uses SearchStart, so searches that have
                    // started but not finished are included.
                    sql.Where.Add(DbSchema.SearchDetails.SearchStart, SqlComparisonOperator.IsNotNull);
                    return sql;
                }),
                new SummaryDataScalar("Number of Matches", () =>
                {
                    var sql = new SqlSelect(new[] { DbSchema.Matches });
                    // Adds up each match's LastCount instead of counting match rows.
                    sql.Fields.Add(new SqlAggregateField(DbSchema.Matches.LastCount, SqlAggregateFieldType.Sum));
                    // The join supplies MatchLocations.EndpointId for AddCommonSql to filter on.
                    sql.Joins.Add(new SqlJoin(DbSchema.MatchLocations, DbSchema.Matches.MatchLocationId, DbSchema.MatchLocations.Id));
                    return sql;
                }),
                new SummaryDataScalar("Number of Matches Protected", () =>
                {
                    var sql = new SqlSelect(new[] { DbSchema.Matches });
                    sql.Fields.Add(new SqlAggregateField(DbSchema.Matches.LastCount, SqlAggregateFieldType.Sum));
                    sql.Joins.Add(new SqlJoin(DbSchema.MatchDataHistory, DbSchema.MatchDataHistory.Id, DbSchema.Matches.LastActionId));
                    sql.Joins.Add(new SqlJoin(DbSchema.MatchLocations, DbSchema.MatchLocations.Id, DbSchema.Matches.MatchLocationId));
                    sql.Where.Add(DbSchema.MatchDataHistory.ActionType, SqlComparisonOperator.NotIn, reportParameter: unsecuredActionTypes);
                    return sql;
                }),
                new SummaryDataScalar("Number of Matches Unprotected", () =>
                {
                    var sql = new SqlSelect(new[] { DbSchema.Matches });
                    sql.Fields.Add(new SqlAggregateField(DbSchema.Matches.LastCount, SqlAggregateFieldType.Sum));
                    sql.Joins.Add(new SqlJoin(DbSchema.MatchDataHistory, DbSchema.MatchDataHistory.Id, DbSchema.Matches.LastActionId));
                    sql.Joins.Add(new SqlJoin(DbSchema.MatchLocations, DbSchema.MatchLocations.Id, DbSchema.Matches.MatchLocationId));
                    sql.Where.Add(DbSchema.MatchDataHistory.ActionType, SqlComparisonOperator.In, reportParameter: unsecuredActionTypes);
                    return sql;
                })
            };
        }

        /// <summary>
        /// A null filter provider means the report runs unfiltered. The DataHelper here serves only
        /// the ReportInfo constructor, and GetChartData opens its own for GetData.
        /// </summary>
        static ReportInfo GetSummaryChartReportInfo(Authorization auth, Guid id, NodesState nodes)
        {
            using (var db = new DataHelper())
                return new ReportInfo(db, id, nodes.IsAllEndpoints ? null : new ReportFilterProvider(nodes), auth, string.Empty);
        }
    }
}
