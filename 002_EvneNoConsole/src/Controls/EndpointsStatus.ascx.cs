/*
 * Serves the data for four Coolite grids about endpoints: a property list for one endpoint, and
 * paged lists of tasks, policies and endpoints for a node picked in the tree. Each store refresh
 * handler builds a query with the SqlSelect builder, reads rows through RowReader on its own
 * DataHelper, and binds the collected objects to its store. The three list handlers follow the
 * same steps. InternalStoreRefreshInfo turns the request's paging, sort and data parameters into a
 * NodesState. The node type then picks the joins and filters. UpdateTotalCount reuses the finished
 * query to work out the row total. A failure in any handler goes to ExceptionHelper and the store
 * is not bound.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Web.UI;
using EvneNo.ClientSettings.Core;
using Coolite.Ext.Web;
using EvneNo.Console.Processing;
using EvneNo.Console.Processing.EndpointsData;
using EvneNo.Console.Processing.Management;
using EvneNo.Console.Web;
using EvneNo.Server.Data;
using EvneNo.Server.Data.Matches;
using EvneNo.Server.Data.Processing;
using EvneNo.Server.Data.SqlBuilder;
using EvneNo.Server.Data.Tags;
using EvneNo.Web;

namespace EvneNo.Console.Controls
{
    /// <summary>
    /// Keeps no request state of its own beyond the page controls; each handler opens and disposes
    /// its own DataHelper.
    /// </summary>
    public class EndpointsStatus : UserControl
    {

        #region Objects

        /// <summary>
        /// Table-valued function applied once per endpoint row in the tasks query; its result
        /// columns are reached through the alias below.
        /// </summary>
        private const string FuncGetTasksForEndpoint = "func_Data_GetTasksForEndpoint";

        /// <summary>
        /// Alias given to the applied tasks function; TasksSchemaTable returns it as its table
        /// name, so its fields match this alias.
        /// </summary>
        private const string FuncGetTasksForEndpointAlias = "Tasks";

        /// <summary>
        /// Table-valued function applied once per endpoint row in the policies query.
        /// </summary>
        private const string FuncGetPoliciesForEndpoint = "func_Data_GetPoliciesForEndpoint";

        private const string FuncGetPoliciesForEndpointAlias = "Policies";

        /// <summary>
        /// Built once and shared by every request; the handlers only read its field names.
        /// </summary>
        private static readonly TasksSchemaTable TasksSchema = new TasksSchemaTable();

        private static readonly PoliciesSchemaTable PoliciesSchema = new PoliciesSchemaTable();

        /// <summary>
        /// Describes the columns returned by the tasks function so they can be used in SqlSelect
        /// fields and orders like any table column.
        /// </summary>
        private class TasksSchemaTable : DbTable
        {

            #region Properties

            /// <summary>
            /// The apply alias is returned in place of a real table name so fields from this schema
            /// line up with the OUTER APPLY added in TasksStoreOnRefreshData.
            /// </summary>
            public override string RawTableName
            {
                get
                {
                    return FuncGetTasksForEndpointAlias;
                }
            }

            public string Id { get; private set; }

            public string Name { get; private set; }

            public string Type { get; private set; }

            public string LastRunTime { get; private set; }

            public string LastRunState { get; private set; }

            #endregion

            /// <summary>
            /// Each property holds the name GetFieldName gives for one result column of the tasks
            /// function.
            /// </summary>
            public TasksSchemaTable()
            {
                Id = GetFieldName("TaskId");
                Name = GetFieldName("TaskName");
                Type = GetFieldName("TaskType");
                LastRunTime = GetFieldName("LastRunTime");
                LastRunState = GetFieldName("LastRunState");
            }
        }

        /// <summary>
        /// Describes the columns returned by the policies function; its table name is the Policies
        /// apply alias.
        /// </summary>
        private class PoliciesSchemaTable : DbTable
        {

            #region Properties

            public override string RawTableName
            {
                get
                {
                    return FuncGetPoliciesForEndpointAlias;
                }
            }

            public string Id { get; private set; }

            public string Name { get; private set; }

            public string Version { get; private set; }

            public string AppliedVersion { get; private set; }

            #endregion

            public PoliciesSchemaTable()
            {
                Id = GetFieldName("PolicyId");
                Name = GetFieldName("PolicyName");
                Version = GetFieldName("Version");
                AppliedVersion = GetFieldName("AppliedVersion");
            }

        }

        /// <summary>
        /// Adds the decoded node selection to the shared paging and sort information.
        /// </summary>
        private class InternalStoreRefreshInfo : StoreRefreshInfo
        {

            #region Properties

            public NodesState Nodes { get; private set; }

            #endregion

            #region Constructor

            /// <summary>
            /// An empty data parameter gives an endpoint-type selection with no ids set. Otherwise
            /// NodesIdsHelper parses the string, and an invalid result throws, so the handlers
            /// never work on a malformed selection.
            /// </summary>
            public InternalStoreRefreshInfo(StoreRefreshDataEventArgs e)
                : base(e)
            {
                if (string.IsNullOrEmpty(Data))
                {
                    Nodes = new NodesState { NodesType = NodeType.Endpoint };
                }
                else
                {
                    Nodes = NodesIdsHelper.BuildNodesState(Data);
                    if (!Nodes.IsValid)
                    {
                        throw new ApplicationException("The nodes IDs are invalid.");
                    }
                }
            }

            #endregion

        }

        /// <summary>
        /// One name/value row of the details grid; Category is one of the three category constants
        /// below.
        /// </summary>
        private class DetailsItem
        {

            #region Properties

            public string Name { get; set; }

            public string Value { get; set; }

            public string Category { get; set; }

            #endregion

            #region Constructor

            public DetailsItem(string name, string value, string category)
            {
                Name = name;
                Value = value;
                Category = category;
            }

            #endregion

        }

        #region UI objects

        protected Store detailsStore;
        protected Store tasksStore;
        protected Store policiesStore;
        protected Store endpointsStore;
        protected GridPanel detailsGrid;
        protected Tab tasksTab;
        protected GridPanel tasksGrid;
        protected Tab policiesTab;
        protected GridPanel policiesGrid;
        protected Tab endpointsTab;
        protected GridPanel endpointsGrid;
        /// <summary>
        /// Category values given to DetailsItem rows; the text is used exactly as written.
        /// </summary>
        private const string CategoryGeneral = "General";
        private const string CategoryIPs = "IP Addresses";
        private const string CategoryMacs = "Mac Addressess";

        #endregion

        #endregion

        #region UI event handlers

        protected void Page_Load(object sender, EventArgs e)
        {

        }

        /// <summary>
        /// Fills the details grid for the single endpoint named by the id parameter. If no endpoint
        /// row matches, the list stays empty, no addresses are looked up, and the grid binds to
        /// nothing.
        /// </summary>
        protected void DetailsStoreOnRefreshData(object sender, StoreRefreshDataEventArgs e)
        {
            try
            {
                int endpointId;

                string nodeId = e.Parameters["id"];

                // Only endpoint node ids are accepted here; any other node type is rejected and
                // ends in the catch block.
                if (NodesIdsHelper.ParseNodeId(nodeId, out endpointId) != NodeType.Endpoint)
                {
                    throw new ApplicationException(string.Format("The node ID could not be parsed.", nodeId));
                }

                List<DetailsItem> directlyMappable = new List<DetailsItem>();

                using (DataHelper db = new DataHelper())
                {
                    // The reader ordinals used below follow this field order: 0 name, 1 registered
                    // id, 2 client version, 3 type, 4 state, 5 platform.
                    SqlSelect sql = new SqlSelect(DbSchema.Endpoints);

                    sql.AddField(DbSchema.Endpoints.Name);
                    sql.AddField(DbSchema.Endpoints.RegisteredId);
                    sql.AddField(DbSchema.Endpoints.ClientVersion);
                    sql.AddField(DbSchema.Endpoints.Type);
                    sql.AddField(DbSchema.Endpoints.State);
                    sql.AddField(DbSchema.Endpoints.Platform);

                    sql.Where.Add(DbSchema.Endpoints.Id, SqlComparisonOperator.Equals, endpointId);

                    using (RowReader reader = new RowReader(sql, CommandBehavior.SingleRow, db))
                    {
                        if (reader.Read())
                        {
                            directlyMappable.Add(new DetailsItem("Host Name", reader.GetString(0), CategoryGeneral));
                            
                            // A null registered id is shown as an empty string.
                            Guid? guid = reader.GetNGuid(1);
                            directlyMappable.Add(new DetailsItem("Guid", guid != null ? guid.Value.ToString() : string.Empty, CategoryGeneral));
      
		                    // Platform is read from ordinal 5 but added before Type, so the
		                    // display order differs from the select order.
		                    directlyMappable.Add(new DetailsItem("Client Version", reader.GetNString(2), CategoryGeneral));
			                directlyMappable.Add(new DetailsItem("Platform", reader.GetNString(5), CategoryGeneral));
                            // The stored integers are cast to the enums; ToString gives the member
                            // name, or the number itself when no member matches.
                            directlyMappable.Add(new DetailsItem("Type", ((LocationType)reader.GetInt(3)).ToString(), CategoryGeneral));
                            directlyMappable.Add(new DetailsItem("State", ((EndpointState)reader.GetInt(4)).ToString(), CategoryGeneral));
                        }
                    }

                    // Addresses are only read when the endpoint row was found.
                    if (directlyMappable.Count > 0)
                    {
                        // Numbering restarts at 1 for each category. For example, two IPs and one
                        // MAC give IP rows Address 1 and Address 2 and a MAC row Address 1.
                        int count = 1;
                        foreach (Pair<int, byte[]> ip in EndpointsDataHandler.SelectIps(db, endpointId))
                        {
                            // Second holds the raw address bytes, which ConversionHelper turns
                            // into text.
                            directlyMappable.Add(new DetailsItem(string.Format("Address {0}", count), ConversionHelper.IPAddressToString(ip.Second), CategoryIPs));
                            count++;
                        }

                        count = 1;
                        foreach (Pair<int, byte[]> mac in EndpointsDataHandler.SelectMacs(db, endpointId))
                        {
                            directlyMappable.Add(new DetailsItem(string.Format("Address {0}", count), ConversionHelper.MacAddressToString(mac.Second), CategoryMacs));
                            count++;
                        }
                    }
                }

                detailsStore.DataSource = directlyMappable;
                detailsStore.DataBind();
            }
            catch (Exception ex)
            {
                ExceptionHelper.HandleException(ex, true);
            }
        }

        /// <summary>
        /// Sets the grid's total row count. On the first page, fewer rows than the page size means
        /// the query already returned everything, so that count is used; for example, Start 0,
        /// Limit 50 and 12 rows gives 12. Otherwise the same query, with its joins and filters, is
        /// turned into a COUNT over Endpoints.Id and run again. The SqlSelect passed in is changed
        /// in place and can't be reused for the data query afterwards.
        /// </summary>
        private static void UpdateTotalCount(StoreRefreshDataEventArgs e, DataHelper db, SqlSelect sql, int sourceCount)
        {
            if (e.Start == 0 && sourceCount < e.Limit)
            {
                e.TotalCount = sourceCount;
            }
            else
            {
                // Paging and ordering are removed so the count covers all matching rows and the
                // aggregate query carries no ORDER BY.
                sql.Paging = null;
                sql.Order.Clear();

                sql.Fields.Clear();
                // Because the joins stay, this counts the rows produced by any OUTER APPLY rather
                // than distinct endpoints.
                sql.Fields.Add(new SqlAggregateField(DbSchema.Endpoints.Id, SqlAggregateFieldType.Count));

                e.TotalCount = db.ExecuteIntScalar(sql);
            }
        }

        /// <summary>
        /// Lists task rows for the selected nodes, one per endpoint and task, paged and sorted as
        /// the grid asks. Only endpoints with a registered id are included.
        /// </summary>
        protected void TasksStoreOnRefreshData(object sender, StoreRefreshDataEventArgs e)
        {
            try
            {
                InternalStoreRefreshInfo info = new InternalStoreRefreshInfo(e);

                NodesState nodes = info.Nodes;

                List<object> tasks = new List<object>();

                // When no node ids are given, nothing is queried and the store binds to an empty
                // list; the total stays 0, as the base constructor set it.
                if (nodes.Nodes.Count > 0)
                {
                    SqlSelect sql = new SqlSelect(DbSchema.Endpoints);

                    sql.AddField(DbSchema.Endpoints.Id);
                    sql.AddField(DbSchema.Endpoints.Name);

                    sql.AddField(TasksSchema.Name);
                    sql.AddField(TasksSchema.Type);
                    sql.AddField(TasksSchema.LastRunTime);
                    sql.AddField(TasksSchema.LastRunState);
                    sql.Where.Add(DbSchema.Endpoints.RegisteredId, SqlComparisonOperator.IsNotNull);

                    // Paging applies to the joined rows, so one endpoint's tasks can be split
                    // across pages.
                    sql.SetPagingInfo(info.Start, info.Limit);

                    // When AddToList returns false, the rows are sorted ascending by task id so
                    // that paging still has a fixed order.
                    if (!info.Order.AddToList(sql.Order))
                    {
                        sql.Order.Add(new SqlOrder(TasksSchema.Id, true));
                    }

                    // Tag selections get the tag-endpoint link table joined here, ahead of the
                    // nested-tags join the switch adds.
                    if (nodes.NodesType == NodeType.DynamicTag || nodes.NodesType == NodeType.SimpleTag)
                    {
                        sql.Joins.Add(new SqlJoin(DbSchema.TagsEndpoints, DbSchema.Endpoints.Id, DbSchema.TagsEndpoints.EndpointId));
                    }

                    using (DataHelper db = new DataHelper())
                    {
                        // The cases chain through goto. Tag types add the nested-tags join, and an
                        // endpoint selection adds an IN filter on the selected ids. Both then run
                        // the AllEndpoints case, which adds the apply, reads the rows and sets the
                        // total. AllEndpoints on its own reads every registered endpoint.
                        switch (nodes.NodesType)
                        {
                            case NodeType.SimpleTag:
                            case NodeType.DynamicTag:
                            {
                                // Nested tags are resolved from the first selected node only.
                                sql.Joins.Add(TagProcessor.GetFuncGetNestedTagsJoin(nodes.FirstNode));
                                goto case NodeType.AllEndpoints;
                            }
                            case NodeType.Endpoint:
                            {
                                sql.Where.Add(DbSchema.Endpoints.Id, SqlComparisonOperator.In, SqlExpressionContainer.ValueModeIds, nodes.Nodes);
                                goto case NodeType.AllEndpoints;
                            }
                            case NodeType.AllEndpoints:
                            {
                                // The apply text is the function name with the endpoint id column
                                // as its argument, aliased Tasks; OUTER keeps endpoints that have
                                // no tasks.
                                sql.Joins.Add(new SqlApply(SqlApplyType.Outer, string.Format("{0}({1})", FuncGetTasksForEndpoint, DbSchema.Endpoints.Id), FuncGetTasksForEndpointAlias));

                                using (RowReader reader = new RowReader(sql, db))
                                {
                                    while (reader.Read())
                                    {
                                        // Ordinals: 0 endpoint id, 1 endpoint name, then 2 to 5
                                        // for task name, type, last run time and last run state. A
                                        // null state is shown as the TaskHistoryState name for 0,
                                        // while a null type stays null.
                                        int? lastState = reader.GetNInt(5);

                                        // an endpoint without tasks has one row of NULLs (OUTER APPLY)
                                        tasks.Add(new
                                        {
                                            EndpointId = NodesIdsHelper.GenerateEndpointNodeId(reader.GetInt(0), NodesIdsHelper.AllEndpointsNodeId),
                                            Name = reader.GetString(1),
                                            TaskName = reader.GetNString(2),
                                            TaskType = reader.IsNull(3) ? null : EnumUtility.GetNameFromValue((TaskType)reader.GetByte(3)),
                                            LastRunTime = reader.GetNDateTime(4),
                                            LastRunState = EnumUtility.GetNameFromValue((TaskHistoryState)(lastState != null ? lastState.Value : 0))
                                        });
                                    }
                                }

                                // Runs after the reader is disposed and uses the same connection
                                // for the count query.
                                UpdateTotalCount(e, db, sql, tasks.Count);

                                break;
                            }
                            // Any other node type fails the request through the catch block, and
                            // the store is not bound.
                            default:
                            {
                                throw new ApplicationException("The node type is invalid.");
                            }
                        }
                    }
                }

                // Also reached with an empty list when no nodes were selected.
                tasksStore.DataSource = tasks;
                tasksStore.DataBind();
            }
            catch (Exception ex)
            {
                ExceptionHelper.HandleException(ex, true);
            }
        }

        /// <summary>
        /// Lists policy rows per endpoint for the selected nodes, with the same selection, join,
        /// paging and count steps as the tasks handler.
        /// </summary>
        protected void PoliciesStoreOnRefreshData(object sender, StoreRefreshDataEventArgs e)
        {
            try
            {
                InternalStoreRefreshInfo info = new InternalStoreRefreshInfo(e);

                NodesState nodes = info.Nodes;

                List<object> policies = new List<object>();

                if (nodes.Nodes.Count > 0)
                {
                    SqlSelect sql = new SqlSelect(DbSchema.Endpoints);

                    sql.AddField(DbSchema.Endpoints.Id);
                    sql.AddField(DbSchema.Endpoints.Name);

                    sql.AddField(PoliciesSchema.Name);
                    sql.AddField(PoliciesSchema.Version);
                    sql.AddField(PoliciesSchema.AppliedVersion);

                    sql.SetPagingInfo(info.Start, info.Limit);

                    // When the grid gives no sort, rows are ordered ascending by policy id.
                    if (!info.Order.AddToList(sql.Order))
                    {
                        sql.Order.Add(new SqlOrder(PoliciesSchema.Id, true));
                    }

                    if (nodes.NodesType == NodeType.DynamicTag || nodes.NodesType == NodeType.SimpleTag)
                    {
                        sql.Joins.Add(new SqlJoin(DbSchema.TagsEndpoints, DbSchema.Endpoints.Id, DbSchema.TagsEndpoints.EndpointId));
                    }

                    using (DataHelper db = new DataHelper())
                    {
                        switch (nodes.NodesType)
                        {
                            case NodeType.SimpleTag:
                            case NodeType.DynamicTag:
                            {
                                sql.Joins.Add(TagProcessor.GetFuncGetNestedTagsJoin(nodes.FirstNode));
                                goto case NodeType.AllEndpoints;
                            }
                            case NodeType.Endpoint:
                            {
                                sql.Where.Add(DbSchema.Endpoints.Id, SqlComparisonOperator.In, SqlExpressionContainer.ValueModeIds, nodes.Nodes);
                                goto case NodeType.AllEndpoints;
                            }
                            case NodeType.AllEndpoints:
                            {
                                // The policies function is applied per endpoint under the alias
                                // Policies; endpoints without policies still return one row.
                                sql.Joins.Add(new SqlApply(SqlApplyType.Outer, string.Format("{0}({1})", FuncGetPoliciesForEndpoint, DbSchema.Endpoints.Id), FuncGetPoliciesForEndpointAlias));

                                using (RowReader reader = new RowReader(sql, db))
                                {
                                    // State comes from PoliciesDataHandler comparing the version
                                    // at ordinal 3 with the applied version at ordinal 4, which
                                    // may be null. A null version, as in the no-policy row, leaves
                                    // State null.
                                    while (reader.Read())
                                    {
                                        // an endpoint without policies has one row of NULLs (OUTER APPLY)
                                        policies.Add(new
                                        {
                                            EndpointId = NodesIdsHelper.GenerateEndpointNodeId(reader.GetInt(0), NodesIdsHelper.AllEndpointsNodeId),
                                            Name = reader.GetString(1),
                                            PolicyName = reader.GetNString(2),
                                            State = reader.IsNull(3) ? null : PoliciesDataHandler.GetState(reader.GetLong(3), reader.GetNLong(4))
                                        });
                                    }
                                }

                                // Counts the joined endpoint-policy rows, as in the tasks handler.
                                UpdateTotalCount(e, db, sql, policies.Count);

                                break;
                            }
                            default:
                            {
                                throw new ApplicationException("The node type is invalid.");
                            }
                        }
                    }
                }

                policiesStore.DataSource = policies;
                policiesStore.DataBind();
            }
            catch (Exception ex)
            {
                ExceptionHelper.HandleException(ex, true);
            }
        }

        /// <summary>
        /// Lists the registered endpoints in the selection, one row each with its last poll time.
        /// No function is applied, so the count matches the number of endpoints.
        /// </summary>
        protected void EndpointsStoreOnRefreshData(object sender, StoreRefreshDataEventArgs e)
        {
            try
            {
                InternalStoreRefreshInfo info = new InternalStoreRefreshInfo(e);

                NodesState nodes = info.Nodes;

                List<object> endpoints = new List<object>();

                if (nodes.Nodes.Count > 0)
                {
                    SqlSelect sql = new SqlSelect(DbSchema.Endpoints);

                    sql.AddField(DbSchema.Endpoints.Id);
                    sql.AddField(DbSchema.Endpoints.Name);
                    sql.AddField(DbSchema.Endpoints.LastPoll);

                    sql.Where.Add(DbSchema.Endpoints.RegisteredId, SqlComparisonOperator.IsNotNull);

                    sql.SetPagingInfo(info.Start, info.Limit);

                    if (!info.Order.AddToList(sql.Order))
                    {
                        sql.Order.Add(new SqlOrder(DbSchema.Endpoints.Id, true));
                    }

                    // UpdateTotalCount overwrites this once the rows are read, so this value
                    // remains only if a later step throws.
                    e.TotalCount = 200;

                    using (DataHelper db = new DataHelper())
                    {
                        // The tag join is added inside the using block here, but it still comes
                        // before the nested-tags join.
                        if (nodes.NodesType == NodeType.DynamicTag || nodes.NodesType == NodeType.SimpleTag)
                        {
                            sql.Joins.Add(new SqlJoin(DbSchema.TagsEndpoints, DbSchema.Endpoints.Id, DbSchema.TagsEndpoints.EndpointId));
                        }

                        switch (nodes.NodesType)
                        {
                            case NodeType.SimpleTag:
                            case NodeType.DynamicTag:
                            {
                                sql.Joins.Add(TagProcessor.GetFuncGetNestedTagsJoin(nodes.FirstNode));
                                goto case NodeType.AllEndpoints;
                            }
                            case NodeType.Endpoint:
                            {
                                sql.Where.Add(DbSchema.Endpoints.Id, SqlComparisonOperator.In, SqlExpressionContainer.ValueModeIds, nodes.Nodes);
                                goto case NodeType.AllEndpoints;
                            }
                            case NodeType.AllEndpoints:
                            {
                                // Ordinals: 0 endpoint id, 1 name, 2 last poll time, which may be
                                // null.
                                using (RowReader reader = new RowReader(sql, db))
                                {
                                    // Ids are returned as endpoint node ids under the
                                    // all-endpoints node, whichever node was selected.
                                    while (reader.Read())
                                    {
                                        endpoints.Add(new
                                        {
                                            EndpointId = NodesIdsHelper.GenerateEndpointNodeId(reader.GetInt(0), NodesIdsHelper.AllEndpointsNodeId),
                                            Name = reader.GetString(1),
                                            LastPoll = reader.GetNDateTime(2)
                                        });
                                    }
                                }

                                UpdateTotalCount(e, db, sql, endpoints.Count);

                                break;
                            }
                            default:
                            {
                                throw new ApplicationException("The node type is invalid.");
                            }
                        }
                    }
                }

                endpointsStore.DataSource = endpoints;
                endpointsStore.DataBind();
            }
            catch (Exception ex)
            {
                ExceptionHelper.HandleException(ex, true);
            }
        }

        #endregion

    }
}
