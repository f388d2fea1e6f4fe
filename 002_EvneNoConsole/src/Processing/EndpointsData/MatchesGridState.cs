/*
 * Defines the grid state for match records: filter definitions, the SQL used to list, count and
 * summarise matches, and the row processors and export columns for them. The static constructor
 * builds the filter list, the column-to-SQL alias map and the sort remapping once, and every
 * instance shares them. GetFilterInfo maps each filter id to a column and an optional join.
 * FilterSqlProcessor then rewrites the Match, LastAction and Tags clauses before they reach the
 * query. Per-instance ProfileSettings decide which timestamp is shown and whether local-time
 * conversion runs; permissions and MaskData decide whether match strings are filterable and
 * masked.
 */
namespace EvneNo.Console.Processing.EndpointsData
{
    using EvneNo.Console.Processing.Filtering;
    using EvneNo.Server.Data;
    using EvneNo.Server.Data.Export;
    using EvneNo.Server.Data.Matches;
    using EvneNo.Server.Data.Processing;
    using EvneNo.Server.Data.Security;
    using EvneNo.Server.Data.SqlBuilder;
    using EvneNo.Server.Data.Tags;
    using EvneNo.Console.Web;
    using System;
    using System.Collections.Generic;
    using System.Data;
    using System.Linq;

    public class MatchesGridState : DataGridState
    {
        /// <summary>
        /// Never null after construction, because both constructors assign it; GetTimeStampField
        /// and CreateProcessors read it without a check.
        /// </summary>
        private ProfileSettings settings;
        /// <summary>
        /// Built once in the static constructor and passed to the base class by both constructors,
        /// so all instances share the same filter definitions.
        /// </summary>
        private static readonly List<FilterConfigInfo> FilterConfigInfos;
        /// <summary>
        /// Maps public table column names to the SQL expression used for them; GetMappedField reads
        /// it and throws KeyNotFoundException for a column that has no entry.
        /// </summary>
        private static readonly Dictionary<string, string> AliasesMap;
        /// <summary>
        /// Sort remapping exposed through FieldMappings; it holds only the ActionType entry added
        /// below.
        /// </summary>
        private static readonly Dictionary<string, string> FieldsMappings;

        static MatchesGridState()
        {
            FilterConfigInfos = new List<FilterConfigInfo>();
            // Each filter id is the FilterId enum value cast to int, so the enum order defines
            // these ids; list filters also receive the schema table their values come from.
            FilterConfigInfos.Add(new FilterConfigInfo(new DateFilterItem((int) FilterId.Timestamp, "Date"), null));
            FilterConfigInfos.Add(new FilterConfigInfo(new StringFilterItem((int)FilterId.Owner, "Owner"), null));
            FilterConfigInfos.Add(new FilterConfigInfo(new StringFilterItem((int) FilterId.UserName, "User Name"), null));
            FilterConfigInfos.Add(new FilterConfigInfo(new ListFilterItem((int) FilterId.Users, "Users"), DbSchema.Users));
            FilterConfigInfos.Add(new FilterConfigInfo(new ListFilterItem((int) FilterId.Tags, "Tags"), DbSchema.Tags));
            FilterConfigInfos.Add(new FilterConfigInfo(new StringFilterItem((int) FilterId.EndpointName, "Endpoint Name"),null));
            FilterConfigInfos.Add(new FilterConfigInfo(new ListFilterItem((int) FilterId.Endpoints, "Endpoints"), DbSchema.Endpoints));
            FilterConfigInfos.Add(new FilterConfigInfo(new IntFilterItem((int)FilterId.Count, "Count"), null));
            FilterConfigInfos.Add(new FilterConfigInfo(new StringFilterItem((int) FilterId.Match, "Match"), null));
            FilterConfigInfos.Add(new FilterConfigInfo(new ListFilterItem((int) FilterId.MatchTypes, "Match Types"), DbSchema.MatchTypes));
            FilterConfigInfos.Add(new FilterConfigInfo(new StringFilterItem((int) FilterId.Location, "Location"), null));
            FilterConfigInfos.Add(new FilterConfigInfo(new ListFilterItem((int) FilterId.LocationFileType, "Location Type"), DbSchema.LocationFileTypes));
            // The Active entry is added ahead of the enum values, since the 0x3F selection below
            // is not relied on to include it; FilterSqlProcessor treats Active as 'no last action
            // recorded'.
            var lastActionFilter = new ListFilterItem((int) FilterId.LastAction, "Last Action");
            lastActionFilter.Set.Add(new ListFilterItemValue((int)MatchAction.Active, EnumUtility.GetNameFromValue(MatchAction.Active)));
            var actions = EnumUtility.GetValuesAsList<MatchAction>(0x3F);
            lastActionFilter.Set.AddRange(actions.Select(actionPair => new ListFilterItemValue(actionPair.First, actionPair.Second)));
            FilterConfigInfos.Add(new FilterConfigInfo(lastActionFilter,null));

            // A throwaway typed table, used only to read its column names so the keys stay in sync
            // with the public data set.
            var mdt = new PublicDataSet.MatchDataDataTable();
            AliasesMap = new Dictionary<string, string>();
            AliasesMap[mdt.IdColumn.ColumnName] = DbSchema.MatchData.Id;
            // The match column is sorted and filtered through its decrypting expression, not the
            // raw stored value.
            AliasesMap[mdt.MatchColumn.ColumnName] = new SqlDecryptSelectField(DbSchema.MatchData.Match).ToString();
            AliasesMap[mdt.CountColumn.ColumnName] = DbSchema.MatchData.Count;
            AliasesMap[mdt.MatchTypeColumn.ColumnName] = DbSchema.MatchTypes.Name;
            AliasesMap[mdt.EndpointColumn.ColumnName] = DbSchema.Endpoints.Name;
            AliasesMap[mdt.FileOwnerColumn.ColumnName] = DbSchema.MatchData.FileOwner;
            AliasesMap[mdt.UserColumn.ColumnName] = DbSchema.Users.Name;
            AliasesMap[mdt.LocationTypeColumn.ColumnName] = DbSchema.LocationFileTypes.Name;
            AliasesMap[mdt.LocationColumn.ColumnName] = DbSchema.MatchData.Location;
            // Empty marks the timestamp; GetMappedField swaps it for the expression from
            // GetTimeStampField, which depends on per-instance settings and so cannot be built
            // statically.
            AliasesMap[mdt.TimestampColumn.ColumnName] = string.Empty;
            AliasesMap[mdt.ActionTypeColumn.ColumnName] = DbSchema.MatchDataHistory.ActionType;
            // Both action columns resolve to the same history column, so either name sorts by the
            // stored action type.
            AliasesMap[mdt.ActionNameColumn.ColumnName] = DbSchema.MatchDataHistory.ActionType;

            FieldsMappings = new Dictionary<string, string>();
            //We need to modify sorting so it uses the id field instead of the name (that will be used in the grid)
            FieldsMappings[mdt.ActionTypeColumn.ColumnName] = mdt.ActionNameColumn.ColumnName;
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="MatchesGridState"/> class.
        /// </summary>
        public MatchesGridState() : base(FilterConfigInfos, null)
        {
            // Takes settings from WebHelper rather than a parameter, so this constructor relies on
            // that helper having settings available.
            settings = WebHelper.Settings;
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="MatchesGridState"/> class.
        /// </summary>
        /// <param name="authorization">The authorization.</param>
        public MatchesGridState(Authorization authorization, ProfileSettings settings) : base(FilterConfigInfos, authorization)
        {
            // A null settings argument falls back to default ProfileSettings, so later reads of
            // settings need no null check.
            this.settings = settings ?? new ProfileSettings();
        }

        public bool MaskData
        {
            // Masking is on when forced through the setter or when the caller's permissions lack
            // the MatchString flag; setting false does not lift masking for a caller without that
            // flag.
            get { return alwaysMask || !EnumUtility.IsFlagSet(Permissions, TagPermissions.MatchString); }
            set { alwaysMask = value; }
        }

        private bool alwaysMask;

        /// <summary>
        /// Creates a new instance of the public match data table
        /// </summary>
        public override DataTable CreatePublicTable()
        {
            return new PublicDataSet.MatchDataDataTable();
        }

        protected override string IdColumnName
        {
            get { return DbSchema.MatchData.Id; }
        }

        protected override string EndpointIdColumnName
        {
            get { return DbSchema.MatchData.EndpointId; }
        }

        protected override string UserIdColumnName
        {
            get { return DbSchema.MatchData.UserId; }
        }

        protected override string GetMappedField(string field)
        {
            string mappedField = AliasesMap[field];
            // For the timestamp, GetTimeStampField(null) yields the expression with an empty
            // alias. For example, with UseFirstMatchesTime off, it yields the CASE that prefers
            // the history timestamp.
            return mappedField == String.Empty ? GetTimeStampField(null).ToString() : mappedField;
        }

        private static SqlJoin GetHistoryJoin()
        {
            // Left outer, so matches with no LastActionId still appear, with null history columns;
            // CreateActionTypeSelectField and GetTimeStampField handle those nulls.
            return new SqlJoin(SqlJoinType.LeftOuter, DbSchema.MatchDataHistory, DbSchema.MatchDataHistory.Id, DbSchema.MatchData.LastActionId);
        }

        protected override FilterGroupSqlProcessor FilterSqlProcessor
        {
            get
            {
                // Called once per filter condition with the clause built from GetFilterInfo; it
                // returns that clause unchanged except for the three filters handled below.
                return new FilterGroupSqlProcessor((condition, clause) =>
                {
                    var filterId = (FilterId)condition.Id;
                    //Match field
                    if (filterId == FilterId.Match)
                    {
                        //By contract (see GetFilterInfo method) this filter returns a SqlCondition value. 
                        var sqlCondition = clause as SqlCondition;
                        // The decrypting comparison takes a single value, so a clause with zero or
                        // several values is rejected rather than partly applied.
                        if (sqlCondition == null || sqlCondition.Values.Count != 1)
                            throw new ApplicationException("The SQL clause object has an unexpected configuration for the Match filter.");
                        return new SqlDecryptValueCondition(DbSchema.MatchData.Match, sqlCondition.ComparisonOperator, sqlCondition.Values[0]);
                    }

                    //Last Action field
                    if (filterId == FilterId.LastAction)
                    {
                        //By contract (see GetFilterInfo method) this filter returns a SqlCondition value. 
                        var sqlCondition = clause as SqlCondition;
                        if (sqlCondition == null)
                            throw new ApplicationException("The SQL clause object has an unexpected type for the LastAction filter.");
                        //otherwise Active state will be treated as 'No state'
                        var onlyActiveItems = false;
                        // If any selected value is Active, the selection is treated as asking
                        // about matches that have no last action.
                        foreach (int value in sqlCondition.Values)
                        {
                            if (value == (int)MatchAction.Active)
                            {
                                onlyActiveItems = true;
                                break;
                            }
                        }
                        var lfc = condition as ListFilterCondition;
                        if (lfc == null)
                            throw new ApplicationException("The filter condition is expected to has the ListFilterCondition type.");
                        // The XOR picks how null last actions are treated. Contains without
                        // Active, or NotContains with Active, requires a recorded action and the
                        // clause. Contains with Active, or NotContains without Active, accepts
                        // null actions or the clause. For example, 'contains Active' becomes
                        // 'LastActionId IS NULL OR clause'.
                        if(((lfc.Operator == ListConditionOperator.Contains) ^ onlyActiveItems))
                        {
                            var s = new SqlConditions(SqlLogicalOperator.And);
                            s.Add(new SqlCondition(DbSchema.MatchData.LastActionId, SqlComparisonOperator.IsNotNull));
                            s.Add(clause);
                            return s;
                        }
                        // Covers the two remaining cases, where rows with no recorded action must
                        // be kept alongside rows matching the clause.
                        var sc = new SqlConditions(SqlLogicalOperator.Or);
                        sc.Add(new SqlCondition(DbSchema.MatchData.LastActionId, SqlComparisonOperator.IsNull));
                        sc.Add(clause);
                        return sc;

                    }

                    if (filterId == FilterId.Tags)
                    {
                        var lfc = condition as ListFilterCondition;
                        if (condition == null)
                            throw new ApplicationException("The filter condition is expected to has the ListFilterCondition type.");
                        // The clause is discarded; the tag value selects a function returning the
                        // tagged endpoints, and a correlated subquery on EndpointId tests each
                        // match row.
                        var f = TagProcessor.GetFuncGetEndpointsForTag(lfc.Value);
                        var s = new SqlSelect(new[] {f});
                        s.AddField("EndpointId");
                        s.Where.Add(SqlHelper.GetFieldName("EndpointsInTags", "EndpointId"), SqlComparisonOperator.EqualsTo, DbSchema.MatchData.EndpointId);
                        // Contains becomes EXISTS and any other operator NOT EXISTS, so the
                        // subquery tests whether the row's endpoint is in the tag's endpoint list.
                        return new SqlCondition(s.ToString(),lfc.Operator == ListConditionOperator.Contains ? SqlComparisonOperator.Exists : SqlComparisonOperator.NotExists);
                    }

                    return clause;
                });
            }
        }

        protected override FilterInfo GetFilterInfo(int id, bool needsJoins)
        {
            // The join stays null unless the field lives in a joined table and the caller asked
            // for joins.
            string field; SqlJoin join = null;
            switch ((FilterId) id)
            {
                case FilterId.Timestamp:
                    field = DbSchema.MatchData.Timestamp;
                    break;
                case FilterId.Owner:
                    field = DbSchema.MatchData.FileOwner;
                    break;
                case FilterId.UserName:
                    field = DbSchema.Users.Name;
                    if (needsJoins)
                        join = GetUsersJoin();
                    break;
                case FilterId.Users:
                    field = DbSchema.MatchData.UserId;
                    break;
                case FilterId.Tags:
                    // This field is only nominal, because FilterSqlProcessor replaces the Tags
                    // clause with an EXISTS subquery.
                    field = DbSchema.MatchData.EndpointId;break;
                case FilterId.EndpointName:
                    field = DbSchema.Endpoints.Name;
                    if (needsJoins)
                        join = GetEndpointsJoin();
                    break;
                case FilterId.Endpoints:
                    field = DbSchema.MatchData.EndpointId;
                    break;
                case FilterId.Count:
                    field = DbSchema.MatchData.Count;
                    break;
                case FilterId.Match:
                    // Without the MatchString permission, null is returned instead of a
                    // FilterInfo, so no field is given for the match filter.
                    if (!EnumUtility.IsFlagSet(Permissions, TagPermissions.MatchString))
                        return null;
                    field = DbSchema.MatchData.Match;
                    break;
                case FilterId.MatchTypes:
                    field = DbSchema.MatchData.MatchTypeId;
                    break;
                case FilterId.Location:
                    field = DbSchema.MatchData.Location;
                    break;
                case FilterId.LocationFileType:
                    field = DbSchema.MatchData.LocationFileTypeId;
                    break;
                case FilterId.LastAction:
                    field = DbSchema.MatchDataHistory.ActionType;
                    if (needsJoins)
                        join = GetHistoryJoin();
                    break;
                default:
                    // Reached only for an id outside FilterId, which the filter list built in the
                    // static constructor does not produce.
                    throw new ApplicationException("The FilterId value is invalid.");
            }
            return new FilterInfo(field, join);
        }

        protected override SqlSelect GenerateCountSqlInternal()
        {
            // The count query reads only the match table and adds no joins.
            var sql = new SqlSelect(new[] { DbSchema.MatchData });
            sql.Fields.Add(new SqlAggregateField(DbSchema.MatchData.Id, SqlAggregateFieldType.Count));
            return sql;
        }

        protected override SqlSelect GenerateSummarySqlInternal()
        {
            // Adds every join but no fields, so the summary query can refer to columns of any
            // joined table.
            var sql = new SqlSelect(new[] { DbSchema.MatchData });
            AddJoins(sql);
            return sql;
        }

        /// <summary>
        /// GenerateSelectSqlInternal and GenerateSummarySqlInternal both use this, so list and
        /// summary queries see the same joined tables.
        /// </summary>
        protected void AddJoins(SqlSelect sql)
        {
            sql.Joins.Add(GetEndpointsJoin());
            sql.Joins.Add(GetUsersJoin());
            sql.Joins.Add(new SqlJoin(SqlJoinType.LeftOuter, DbSchema.MatchTypes, DbSchema.MatchTypes.Id, DbSchema.MatchData.MatchTypeId));
            sql.Joins.Add(new SqlJoin(SqlJoinType.LeftOuter, DbSchema.LocationFileTypes, DbSchema.LocationFileTypes.Id, DbSchema.MatchData.LocationFileTypeId));
            sql.Joins.Add(GetHistoryJoin());
        }

        /// <summary>
        /// Yields the history action type masked with 0x3F, the same mask used to build the Last
        /// Action filter values, or 0 when the match has no history row.
        /// </summary>
        internal static SqlSelectField CreateActionTypeSelectField(string alias)
        {
            var field = new SqlCaseSelectField(alias);
            field.AddWhen(DbSchema.MatchDataHistory.ActionType, SqlComparisonOperator.IsNotNull, SqlCondition.GetBinaryAnd(DbSchema.MatchDataHistory.ActionType, 0x3F));
            field.ElseValue = "0";
            return field;

        }
        /// <summary>
        /// A null table gives an empty alias, the form GetMappedField uses for sort and filter
        /// expressions; a table gives the public timestamp column alias for select lists.
        /// </summary>
        private SqlSelectField GetTimeStampField(EvneNo.Server.Data.Processing.PublicDataSet.MatchDataDataTable table)
        {
            var fieldAlias = table == null ? string.Empty : table.TimestampColumn.ColumnName;
            // With UseFirstMatchesTime the original match time is shown; otherwise the CASE below
            // shows the last action's time when one exists.
            if (settings.UseFirstMatchesTime)
                return new SqlSelectField(DbSchema.MatchData.Timestamp, fieldAlias);

            var field = new SqlCaseSelectField(fieldAlias);
            field.AddWhen(DbSchema.MatchDataHistory.Timestamp, SqlComparisonOperator.IsNotNull, DbSchema.MatchDataHistory.Timestamp);
            field.ElseValue = DbSchema.MatchData.Timestamp;
            return field;
        }

        protected override SqlSelect GenerateSelectSqlInternal(DataDestination dataDestination)
        {
            var table = new PublicDataSet.MatchDataDataTable();
            //Prepare SQL
            var sql = new SqlSelect(new[] { DbSchema.MatchData });
            // The Id column is selected only for the grid; other destinations get just the visible
            // columns.
            if(dataDestination == DataDestination.Grid)
                sql.AddField(DbSchema.MatchData.Id, table.IdColumn.ColumnName);
            // The fields that follow are in the same order as the ten export columns in
            // UpdateExportConfig, Time through Last Action.
            sql.Fields.Add(GetTimeStampField(table));
            sql.AddField(DbSchema.Endpoints.Name, table.EndpointColumn.ColumnName);
            sql.AddField(DbSchema.MatchData.FileOwner, table.FileOwnerColumn.ColumnName);
            sql.AddField(DbSchema.Users.Name, table.UserColumn.ColumnName);
            sql.AddField(DbSchema.MatchTypes.Name, table.MatchTypeColumn.ColumnName);
            sql.Fields.Add(new SqlDecryptSelectField(DbSchema.MatchData.Match, table.MatchColumn.ColumnName));
            sql.AddField(DbSchema.MatchData.Count, table.CountColumn.ColumnName);
            sql.AddField(DbSchema.MatchData.Location, table.LocationColumn.ColumnName);
            sql.AddField(DbSchema.LocationFileTypes.Name, table.LocationTypeColumn.ColumnName);
            sql.Fields.Add(CreateActionTypeSelectField(table.ActionTypeColumn.ColumnName));
            AddJoins(sql);
            return sql;
        }

        internal override List<IDataProcessor> CreateProcessors()
        {
            // Processors run in list order: owner and action name come first, then optional
            // masking and local-time conversion.
            var processors = new List<IDataProcessor>();
            processors.Add(new FileOwnerDataProcessor());
            processors.Add(new ActionNameDataProcessor());
            // Masking is evaluated per call, so MaskData changes made after construction still
            // take effect.
            if (MaskData)
                processors.Add(new MaskDataProcessor());
            if(settings.DisplayDataLocalTime)
                processors.Add(new LocalTimeDataProcessor(new PublicDataSet.MatchDataDataTable().TimestampColumn.ColumnName));
            return processors;
        }

        public override Dictionary<string, string> FieldMappings
        {
            get
            {
                // Returns the shared static dictionary, so changes made through this property
                // affect every instance.
                return FieldsMappings;
            }
        }

        public override void UpdateExportConfig(DataHelper db, ExportConfig config)
        {
            // Ten columns in the order of the select list, without Id; the numbers are the values
            // given to ExportColumnConfig, and only Count is right-aligned.
            config.ColumnsConfig.AddRange(new List<ExportColumnConfig>
                {
                    new ExportColumnConfig("Time", 12),
                    new ExportColumnConfig("Endpoint", 10),
                    new ExportColumnConfig("File Owner", 10),
                    new ExportColumnConfig("User", 10),
                    new ExportColumnConfig("Type", 10),
                    new ExportColumnConfig("Match", 15),
                    new ExportColumnConfig("Count",5, FieldAlignment.Right),
                    new ExportColumnConfig("Location", 20),
                    new ExportColumnConfig("Location Type", 10),
                    new ExportColumnConfig("Last Action", 10)
                });
        }

        /// <summary>
        /// The ints of these members are the filter ids registered in the static constructor, so
        /// reordering members changes the ids used by filters.
        /// </summary>
        private enum FilterId
        {
            Timestamp,
            Owner,
            UserName,
            Users,
            Tags,
            EndpointName,
            Endpoints,
            Count,
            Match,
            MatchTypes,
            Location,
            LocationFileType,
            LastAction
        }
    }
}
