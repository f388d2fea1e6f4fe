/*
 * Base class for paged grids that builds the SQL for a row count, a page of rows and a grouped
 * summary. Each Generate*Sql method asks the subclass for a base SqlSelect, then AddCommonSql
 * limits it to the selected endpoints or tag and adds the user's filter conditions. AddCommonSql
 * works out the permissions as it goes. Once Permissions has been assigned, permissionsCalculated
 * stays true and later calls reuse the stored value. When the permissions turn out to be None, the
 * selected nodes are cleared. GetFilterConfig fills list filters from primary key definitions and
 * stores each definition it loads in the caller's PrimaryKeyInfoList.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Data;

using EvneNo.Server.Data;
using EvneNo.Server.Data.Security;
using EvneNo.Server.Data.SqlBuilder;
using EvneNo.Server.Data.Export;
using EvneNo.Server.Data.Processing;
using EvneNo.Server.Data.Tags;

using EvneNo.Console.Processing.Filtering;

namespace EvneNo.Console.Processing.EndpointsData
{
    public abstract class DataGridState: GridState
    {
        /// <summary>
        /// Pairs a filter item with an optional table. When the table is given, GetFilterConfig
        /// fills the item's value set from that table, and the item must then be a ListFilterItem
        /// or GetFilterConfig throws.
        /// </summary>
        protected class FilterConfigInfo
        {
            public FilterConfigInfo(FilterItem item, DbTable primaryKey = null)
            {
                if (item == null)
                    throw new ArgumentNullException("item", "item is null.");

                Item = item;
                PrimaryKey = primaryKey;
            }


            public FilterItem Item { get; private set; }

            public DbTable PrimaryKey { get; private set; }
        }

        /// <summary>
        /// Produced by the subclass's GetFilterInfo. Field is the SQL field a filter column maps
        /// to, and Join is the join needed to reach that field, which may be null.
        /// </summary>
        public class FilterInfo
        {
            public FilterInfo(string field, SqlJoin join)
            {
                if (string.IsNullOrEmpty(field))
                    throw new ArgumentException("field is null or empty.", "field");

                Field = field;
                Join = join;
            }


            public string Field { get; private set; }

            public SqlJoin Join { get; private set; }
        }


        
        /// <summary>
        /// While false, AddCommonSql works permissions out from Authorization or the selected
        /// endpoints. Once true, the stored value is reused without checking again.
        /// </summary>
        protected bool permissionsCalculated = false;

        private NodesState nodes;
        private TagPermissions permissions;

        public Authorization Authorization
        {
            get;
            set;
        }

        /// <summary>
        /// Starts with no permissions, a zero count, record-based offsets and an empty node
        /// selection.
        /// </summary>
        protected DataGridState(List<FilterConfigInfo> filterConfig, Authorization authorization = null)
        {
            FilterConfig = filterConfig;
            Authorization = authorization;

            permissions = TagPermissions.None;
            Count = 0;
            OffsetType = GridStateOffsetType.Record;
            nodes = new NodesState();
        }

        public int Count { get; internal set; }

        protected List<FilterConfigInfo> FilterConfig { get; set; }

        public NodesState Nodes
        {
            get
            {
                return nodes;
            }

            set
            {
                // Never stores null, because AddCommonSql reads nodes.IsAllEndpoints before any
                // null check.
                nodes = value ?? new NodesState();
            }
        }

        public TagPermissions Permissions
        {
            get
            {
                return permissions;
            }

            // Assigning here marks the permissions as calculated, so AddCommonSql will not
            // recompute them later.
            set
            {
                permissions = value;
                permissionsCalculated = true;
            }
        }
    
        public virtual bool CanExport
        {
            get
            {
                return Permissions.IsFlagSet(TagPermissions.Export);
            }
        }

        /// <summary>
        /// Left outer join of Users on Users.Id equal to the subclass's user id column, so rows
        /// with no matching user are kept.
        /// </summary>
        protected SqlJoin GetUsersJoin()
        {
            return new SqlJoin(SqlJoinType.LeftOuterJoin, DbSchema.Users, DbSchema.Users.Id, UserIdColumnName);
        }


        protected SqlJoin GetEndpointsJoin()
        {
            return new SqlJoin(SqlJoinType.LeftOuterJoin, DbSchema.Endpoints, DbSchema.Endpoints.Id, EndpointIdColumnName);
        }


        /// <summary>
        /// The defaults below return null or false, and subclasses override them. A null
        /// FilterSqlProcessor is passed on to Filter.GetSql as it is.
        /// </summary>
        public virtual Dictionary<string, string> FieldMappings { get { return null; } }

        internal virtual List<IDataProcessor> CreateProcessors()
        {
            return null;
        }

        protected virtual Filtering.FilterGroupSqlProcessor FilterSqlProcessor
        {
            get
            {
                return null;
            }
        }

        public virtual bool IgnoreFilter
        {
            get
            {
                return false;
            }
        }

        protected abstract SqlSelect GenerateCountSqlInternal();

        /// <summary>
        /// The endpoint join and filter joins are added only when the subclass's count query has no
        /// joins of its own.
        /// </summary>
        internal virtual SqlSelect GenerateCountSql()
        {
            SqlSelect sql = GenerateCountSqlInternal();
            AddCommonSql(sql, sql.Joins.Count == 0);
            return sql;
        }

        /// <summary>
        /// Copies the grid's order into sql. Paging is applied only when PageSize is above zero,
        /// using the offset and PageSize held by GridState.
        /// </summary>
        protected void AddOrderAndPagingInfo(SqlSelect sql, string fallbackField)
        {
            Order.AddToList(sql.Order);
            if (PageSize > 0)
            {
                if (Order.Count == 0)
                {
                    // if there is no order then add default one, otherwise paging
                    // may produce incorrect results because rows are not well ordered.
                    sql.Order.Add(new SqlOrder(fallbackField, true));
                }

                sql.SetPagingInfo(offset, PageSize);
            }
        }

        protected abstract SqlSelect GenerateSelectSqlInternal(DataDestination dataDestination);

        /// <summary>
        /// needsJoins is always false here, so AddCommonSql adds no Endpoints join or filter joins.
        /// The subclass's select must already reach every filter field and the Endpoints table that
        /// the tag join refers to.
        /// </summary>
        internal virtual SqlSelect GenerateSelectSql(DataDestination dataDestination)
        {
            SqlSelect sql = GenerateSelectSqlInternal(dataDestination);
            AddCommonSql(sql, false);

            // Order fields are rewritten to mapped SQL fields before AddOrderAndPagingInfo copies
            // them into sql. IdColumnName is the fallback order when paging is on and no order is
            // set.
            Order.UpdateFields(field => GetMappedField(field));

            AddOrderAndPagingInfo(sql, IdColumnName);

            return sql;
        }

        /// <summary>
        /// Turns sql into a grouped query. It selects the mapped groupBy field and adds a COUNT of
        /// each mapped summary field. Each value then adds an equality condition on the groupBy
        /// field to a single And group. For example, groupBy "Status", fields ["Id"] and values [3]
        /// give COUNT(mapped Id) grouped by mapped Status, with mapped Status = 3 as a parameter.
        /// </summary>
        protected void AddSummarySql(SqlSelect sql, string groupBy, List<string> summaryFields, List<object> values)
        {
            if (string.IsNullOrEmpty(groupBy))
                throw new ArgumentException("groupBy is null or empty.", "groupBy");
            if (summaryFields == null || summaryFields.Count == 0)
                throw new ArgumentException("summaryFields");
            if (values == null || values.Count == 0)
                throw new ArgumentException("values");

            // The group is added to Where while still empty. Because the same object is filled
            // later, the conditions still reach sql.
            SqlConditions conds = new SqlConditions(SqlLogicalOperator.And);
            sql.Where.Add(conds);

            sql.Group = true;

            string groupByField = GetMappedField(groupBy);
            sql.AddField(groupByField);

            foreach (string summaryField in summaryFields)
            {
                // at the moment we support only the count function
                sql.Fields.Add(new SqlAggregateField(GetMappedField(summaryField), SqlAggregateFieldType.Count));
            }


            foreach (object value in values)
            {
                // String values go in with ValueMode.TextField, and any other type is sent as a
                // parameter value.
                conds.Add(groupByField, SqlComparisonOperator.Equal, (value is string) ? ValueMode.TextField : ValueMode.ParameterValue, value);
            }
        }


        protected abstract SqlSelect GenerateSummarySqlInternal();

        internal virtual SqlSelect GenerateSummarySql(string groupBy, List<string> summaryFields, List<object> values)
        {
            // Summary fields and conditions are added before the common endpoint, tag and filter
            // SQL.
            SqlSelect sql = GenerateSummarySqlInternal();
            AddSummarySql(sql, groupBy, summaryFields, values);
            AddCommonSql(sql, sql.Joins.Count == 0);
            return sql;
        }

        protected abstract string GetMappedField(string field);

        /// <summary>
        /// Returns the configured items in order, sharing one DataHelper across them. For an item
        /// with a table, its primary key definition is looked up by name in primaryKeys; if it is
        /// missing, it is read from FilterPrimaryKeys and stored under its Id so later lookups
        /// reuse it. The list's values are then loaded into the item.
        /// </summary>
        public List<FilterItem> GetFilterConfig(PrimaryKeyInfoList primaryKeys)
        {
            List<FilterItem> filterConfigResult = new List<FilterItem>();
            using (DataHelper db = new DataHelper())
            {
                foreach (FilterConfigInfo itemInfo in FilterConfig)
                {
                    if (itemInfo.PrimaryKey != null)
                    {
                        ListFilterItem filterItem = itemInfo.Item as ListFilterItem;
                        if (filterItem == null)
                            throw new ApplicationException("The filter item with the primary key defined is not a list item.");

                        string dbTableName = itemInfo.PrimaryKey.RawTableName;
                        // Table names are matched ignoring case.
                        PrimaryKeyInfo keyInfo = primaryKeys.List.Values.FirstOrDefault(key => string.Compare(key.TableDefinition, dbTableName, true) == 0);
                        if (keyInfo == null)
                        {
                            SqlSelect sql = new SqlSelect(DbSchema.FilterPrimaryKeys);
                            sql.AddField(DbSchema.FilterPrimaryKeys.Id);
                            sql.AddField(DbSchema.FilterPrimaryKeys.PrimaryKeyColumn);
                            sql.AddField(DbSchema.FilterPrimaryKeys.DisplayColumn);
                            sql.Where.Add(DbSchema.FilterPrimaryKeys.TableDefinition, SqlComparisonOperator.Equal, dbTableName);

                            // Only the first matching row is read. Finding none throws.
                            using (RowReader reader = new RowReader(sql, CommandBehavior.SingleRow, db))
                            {
                                if (!reader.Read())
                                {
                                    throw new ApplicationException(string.Format("The table that was needed for filtering was not found among the primary keys definitions: '{0}'", dbTableName));
                                }

                                // Columns are read by position in AddField order: 0 is Id, 1 is
                                // PrimaryKeyColumn, 2 is DisplayColumn.
                                keyInfo = new PrimaryKeyInfo(reader.GetString(1), dbTableName, reader.GetString(2));
                                primaryKeys[reader.GetGuid(0)] = keyInfo;
                            }
                        }

                        filterItem.Set = keyInfo.GetListOfValues(db);
                    }

                    filterConfigResult.Add(itemInfo.Item);
                }
            }

            return filterConfigResult;
        }


        /// <summary>
        /// Returns null when the filter is ignored, missing or not valid after clean-up. Each used
        /// column id must have a config entry, or this throws. A null from GetFilterInfo leaves the
        /// column out of the id-to-field map. process runs once for each mapped column so the
        /// caller can add joins.
        /// </summary>
        public SqlConditions BuildFilterConditions(Action<FilterInfo> process, bool needsJoins)
        {
            if (IgnoreFilter || Filter == null || !Filter.IsValidAfterCleanUp())
                return null;

            Dictionary<int, string> idToFields = new Dictionary<int, string>();

            foreach (int id in Filter.GetUsedColumns())
            {
                FilterConfigInfo configInfo = FilterConfig.FirstOrDefault(item => item.Item.Id == id);
                if (configInfo == null)
                    throw new ApplicationException("The filter information was not found in the configuration.");

                FilterInfo filterInfo = GetFilterInfo(id, needsJoins); 
                if (filterInfo != null)
                {
                    idToFields[id] = filterInfo.Field;

                    if (process != null)
                        process(filterInfo);
                }
            }

            return Filter.GetSql(idToFields, FilterSqlProcessor);
        }

        protected abstract string IdColumnName { get; }

        protected abstract string EndpointIdColumnName { get; }

        protected abstract string UserIdColumnName { get; }

        protected abstract FilterInfo GetFilterInfo(int id, bool needsJoins);

        /// <summary>
        /// Sets Permissions to the minimum across the selected endpoints' permissions, which marks
        /// them as calculated. The node list is then replaced by the ids returned from
        /// PermissionsHelper.
        /// </summary>
        protected void UpdateEndpointPermissions()
        {
            EndpointsPermissionsList nodesInfo = PermissionsHelper.GetEndpointsPermissions(nodes.Nodes);

            Permissions = PermissionInfoList.GetMinimalTagPermissions(nodesInfo, item => item.Permissions);
            nodes.Nodes = nodesInfo.Select(info => info.Id).ToList();
        }

        /// <summary>
        /// Called last by every Generate*Sql method. It applies the node selection and then the
        /// filter, and it needs Authorization unless Permissions was already assigned.
        /// </summary>
        protected void AddCommonSql(SqlSelect sql, bool needsJoins)
        {
            if (!permissionsCalculated)
            {
                permissions = TagPermissions.None;
                if (Authorization == null)    // in tests it's null
                    throw new ArgumentNullException("authorization");
            }

            bool hasEndpointsJoin = false;
            // All endpoints means only a permission check against AllEndpointsPermissionId and no
            // row restriction. Endpoint nodes add an IN condition on the endpoint id column. A tag
            // node adds joins to TagsEndpoints and to the tag's nested tags.
            if (!nodes.IsAllEndpoints)   // add tags condition
            {
                if (nodes != null && nodes.HasNodes)
                {
                    if (nodes.NodesType == NodeType.Endpoint)
                    {
                        if (!permissionsCalculated)
                        {
                            UpdateEndpointPermissions();
                        }

                        // With no permission, no restriction is added here and the selection is
                        // cleared.
                        if (Permissions != TagPermissions.None)
                        {
                            sql.Where.Add(EndpointIdColumnName, SqlComparisonOperator.In, ValueMode.ParameterValue, Nodes.Nodes);
                        }
                        else
                        {
                            nodes.ClearNodes();
                        }
                    }
                    else
                    {
                        // Tag mode needs exactly one selected node.
                        if (nodes.Nodes.Count != 1)
                            throw new ApplicationException("Only one tag can be selected at a time.");

                        if (needsJoins)
                        {
                            sql.Joins.Add(GetEndpointsJoin());
                            hasEndpointsJoin = true;
                        }

                        // This join refers to Endpoints.Id, so the Endpoints table must come
                        // either from the join above or from the subclass's query.
                        sql.Joins.Add(new SqlJoin(DbSchema.TagsEndpoints, DbSchema.TagsEndpoints.EndpointId, DbSchema.Endpoints.Id));

                        if (!permissionsCalculated)
                            Permissions = Authorization.Check(nodes.FirstNode);

                        if (Permissions != TagPermissions.None)
                        {
                            sql.Joins.Add(TagProcessor.GetFuncGetNestedTagsJoin(nodes.FirstNode));
                        }
                        else
                        {
                            nodes.ClearNodes();
                        }
                    }
                }
            }
            else
            {
                if (!permissionsCalculated)
                    Permissions = Authorization.Check(PermissionsHelper.AllEndpointsPermissionId);
            }


            // Skips the first filter join on the Endpoints table when one was already added above,
            // so that table is not joined twice. Any further Endpoints joins are still added.
            bool endpointsJoinTested = false;
            SqlConditions conds = BuildFilterConditions(
                filterInfo => {
                    if (needsJoins && filterInfo.Join != null)
                    {
                        SqlJoin join = filterInfo.Join;

                        // avoid two joins for endpoints (there is always one endpoint join added internally)
                        if (hasEndpointsJoin && !endpointsJoinTested && join.TableName.Equals(DbSchema.Endpoints.TableName))
                        {
                            endpointsJoinTested = true;
                        }
                        else
                        {
                            sql.Joins.Add(filterInfo.Join);
                        }
                    }
                }, needsJoins
            );

            // An empty condition group is left out of Where.
            if (conds != null && conds.Count > 0)
                sql.Where.Add(conds);
        }

        /// <summary>
        /// Does nothing by default, and subclasses override it to change the export settings.
        /// </summary>
        public virtual void UpdateExportConfig(DataHelper db, ExportConfig config)
        {
        }

        public abstract DataTable CreatePublicTable();
    }
}
