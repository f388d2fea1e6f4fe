/*
 * Describes the log grid to the shared DataGridState machinery: which filters it offers, how grid
 * column names map to database fields, and how count and select queries are built over log data
 * joined with endpoints, users and log types. The static constructor fills the filter list and the
 * alias map once, and every instance shares them. Filters are resolved through GetFilterInfo, with
 * tag filters rewritten into a subquery by FilterSqlProcessor. CreateProcessors adds a local-time
 * conversion only when the profile settings ask for it.
 */
using System.Collections.Generic;
using EvneNo.Console.Processing.Filtering;
using EvneNo.Server.Data;
using EvneNo.Server.Data.Export;
using EvneNo.Server.Data.Processing;
using static EvneNo.Server.Data.Processing.PublicDataSet;
using EvneNo.Server.Data.Security;
using EvneNo.Server.Data.SqlBuilder;
using EvneNo.Server.Data.Tags;
using EvneNo.Console.Web;
using System.Data;
using EvneNo.Server.Data.Matches;

namespace EvneNo.Console.Processing.EndpointsData
{
  /// <summary>
  /// Log data grid operations, queries and definitions.
  /// Includes definition of how the public table is built.
  /// </summary>
  public class LogsGridState : DataGridState
  {
    /// <summary>
    /// Filter definitions shared by all instances; list filters also name the table their choices
    /// come from.
    /// </summary>
    private static readonly List<FilterConfigInfo> FilterConfigInfos = new List<FilterConfigInfo>();
    /// <summary>
    /// Maps public table column names to the database fields used when sorting or filtering by a
    /// column.
    /// </summary>
    private static readonly Dictionary<string, string> AliasesMap;

    /// <summary>
    /// Profile settings, read only by CreateProcessors to decide on local-time display.
    /// </summary>
    private ProfileSettings settings;

    static LogsGridState()
    {
      FilterConfigInfos.Add(new FilterConfigInfo(new DateFilterItem((int)FilterId.Timestamp, "Date")));
      FilterConfigInfos.Add(new FilterConfigInfo(new StringFilterItem((int)FilterId.UserName, "User Name")));
      FilterConfigInfos.Add(new FilterConfigInfo(new ListFilterItem((int)FilterId.Users, "Users"), DbSchema.Users));
      FilterConfigInfos.Add(new FilterConfigInfo(new ListFilterItem((int)FilterId.Tags, "Tags"), DbSchema.Tags));
      FilterConfigInfos.Add(new FilterConfigInfo(new StringFilterItem((int)FilterId.EndpointName, "Endpoint Name")));
      FilterConfigInfos.Add(new FilterConfigInfo(new ListFilterItem((int)FilterId.Endpoints, "Endpoints"), DbSchema.Endpoints));
      FilterConfigInfos.Add(new FilterConfigInfo(new ListFilterItem((int)FilterId.LogType, "Message Type"), DbSchema.LogTypes));
      FilterConfigInfos.Add(new FilterConfigInfo(new StringFilterItem((int)FilterId.Message, "Message")));

      // A throwaway table instance supplies the column names, so the keys match the public table
      // exactly.
      var dt = new LogDataDataTable();
      AliasesMap = new Dictionary<string, string>();
      AliasesMap[dt.IdColumn.ColumnName] = DbSchema.LogData.Id;
      AliasesMap[dt.TimestampColumn.ColumnName] = DbSchema.LogData.Timestamp;
      AliasesMap[dt.EndpointColumn.ColumnName] = DbSchema.Endpoints.Name;
      AliasesMap[dt.UserColumn.ColumnName] = DbSchema.Users.Name;
      AliasesMap[dt.LogTypeColumn.ColumnName] = DbSchema.LogTypes.Name;
      AliasesMap[dt.MessageColumn.ColumnName] = DbSchema.LogData.Message;
    }

    /// <summary>
    /// Takes the settings of the current web user, so this constructor needs a web context.
    /// </summary>
    public LogsGridState()
      : base(FilterConfigInfos)
    {
      this.settings = WebHelper.Settings;
    }

    public LogsGridState(Authorization authorization, ProfileSettings settings)
      : base(FilterConfigInfos, authorization)
    {
      // A null settings argument is replaced with default settings, so CreateProcessors never
      // dereferences null.
      this.settings = settings ?? new ProfileSettings();
    }

    public override DataTable CreatePublicTable()
    {
      return new LogDataDataTable();
    }

    protected override string IdColumnName
    {
      get { return DbSchema.LogData.Id; }
    }

    protected override string EndpointIdColumnName
    {
      get { return DbSchema.LogData.EndpointId; }
    }

    protected override string UserIdColumnName
    {
      get { return DbSchema.LogData.UserId; }
    }

    protected override string GetMappedField(string field)
    {
      // The dictionary indexer throws KeyNotFoundException for any column missing from AliasesMap.
      return AliasesMap[field];
    }

    protected override FilterGroupSqlProcessor FilterSqlProcessor
    {
      get
      {
        // The callback receives each filter condition with the clause already built for it, and
        // returns either that clause or a replacement.
        return new FilterGroupSqlProcessor((condition, clause) =>
          {
            var filterId = (FilterId)condition.Id;
            if (filterId == FilterId.Tags)
            { // special join is needed when filtering by tags
              var lc = condition as ListFilterCondition;
              // A tag filter arriving in any other condition type cannot supply the tag list, so
              // it fails loudly.
              if (lc == null)
              {
                throw new System.ApplicationException("The filter condition is expected to has the ListFilterCondition type.");
              }

              // The subquery picks endpoint ids for the chosen tags and ties them to the outer log
              // row's endpoint id.
              var selectTags = new SqlSelect(TagProcessor.GetFuncGetEndpointsForTag(lc.Value));
              selectTags.AddField(DbSchema.EndpointsInTags.EndpointId);
              selectTags.Where.Add(SqlHelper.GetFieldName(DbSchema.EndpointsInTags.Table, DbSchema.EndpointsInTags.EndpointId), SqlComparisonOperator.Equal, DbSchema.LogData.EndpointId);
              // "Contains" becomes IN and every other list operator becomes NOT IN.
              var sqlCondition = new SqlCondition(selectTags.ToString(), lc.Operator == ListConditionOperator.Contains ? SqlComparisonOperator.In : SqlComparisonOperator.NotIn);
              return sqlCondition;
            }

            return clause;
          }
       );
      }
    }

    /// <summary>
    /// Maps a filter id to the database field it tests, plus a join when that field lives in
    /// another table and the caller asks for joins.
    /// </summary>
    protected override FilterInfo GetFilterInfo(int id, bool needsJoins)
    {
      string field;
      SqlJoin join = null;

      switch ((FilterId)id)
      {
        case FilterId.Timestamp:
          field = DbSchema.LogData.Timestamp;
          break;
        case FilterId.UserName:
          field = DbSchema.Users.Name;
          if (needsJoins) join = base.GetUsersJoin();
          break;
        case FilterId.Users:
          field = DbSchema.LogData.UserId;
          break;
        case FilterId.Tags:
          // The tag filter points at the endpoint id here; the real tag test is built in
          // FilterSqlProcessor.
          field = DbSchema.LogData.EndpointId;
          break;
        case FilterId.EndpointName:
          field = DbSchema.Endpoints.Name;
          if (needsJoins) join = base.GetEndpointsJoin();
          break;
        case FilterId.Endpoints:
          field = DbSchema.LogData.EndpointId;
          break;
        case FilterId.LogType:
          field = DbSchema.LogData.LogTypeId;
          break;
        case FilterId.Message:
          field = DbSchema.LogData.Message;
          break;
        default:
          // Any id outside the FilterId values reaches this branch.
          throw new System.ApplicationException("The FilterId value is invalid."); ;
      }

      return new FilterInfo(field, join);
    }

    protected override SqlSelect GenerateCountSqlInternal()
    {
      var select = new SqlSelect(DbSchema.LogData);
      // Counts log rows without joins, so it does not depend on the joined tables.
      select.Fields.Add(new SqlAggregateField(DbSchema.LogData.Id, SqlAggregateFieldType.Count));

      return select;
    }

    protected override SqlSelect GenerateSelectSqlInternal(DataDestination dataDestination)
    {
      var dt = new LogDataDataTable();

      var selectAttibs = new SqlSelect(DbSchema.LogData);
      // The id column is selected only for the grid; other destinations leave it out.
      if (dataDestination == DataDestination.Grid)
      {
        selectAttibs.AddField(DbSchema.LogData.Id, dt.IdColumn.ColumnName);
      }
      selectAttibs.AddField(DbSchema.LogData.Timestamp, dt.TimestampColumn.ColumnName);
      selectAttibs.AddField(DbSchema.Endpoints.Name, dt.EndpointColumn.ColumnName);
      selectAttibs.AddField(DbSchema.Users.Name, dt.UserColumn.ColumnName);
      selectAttibs.AddField(DbSchema.LogTypes.Name, dt.LogTypeColumn.ColumnName);
      selectAttibs.AddField(DbSchema.LogData.Message, dt.MessageColumn.ColumnName);

      selectAttibs.Joins.Add(GetEndpointsJoin());
      selectAttibs.Joins.Add(GetUsersJoin());
      // The log type is joined here directly, while the endpoint and user joins come from the base
      // class.
      selectAttibs.Joins.Add(new SqlJoin(SqlJoinType.Inner, DbSchema.LogTypes, DbSchema.LogTypes.Id, DbSchema.LogData.LogTypeId));

      return selectAttibs;
    }

    protected override SqlSelect GenerateSummarySqlInternal()
    {
      // This grid offers no summary row.
      throw new System.NotSupportedException();
    }

    public override void UpdateExportConfig(DataHelper db, ExportConfig config)
    {
      // Five export columns in the same order as the non-id selected fields, each with its width.
      config.ColumnsConfig.AddRange(new List<ExportColumnConfig>()
      {
        new ExportColumnConfig("Time", 12d),
        new ExportColumnConfig("Endpoint", 12d),
        new ExportColumnConfig("User", 12d),
        new ExportColumnConfig("Message Type", 20d),
        new ExportColumnConfig("Message", 41d)
      });
    }

    internal override List<IDataProcessor> CreateProcessors()
    {
      // A converter for the timestamp column is returned only when local time is wanted; otherwise
      // null means no processing.
      if (settings.DisplayDataLocalTime)
      {
        return new List<IDataProcessor>() { new LocalTimeDataProcessor(new LogDataDataTable().TimestampColumn.ColumnName) };
      }

      return null;
    }

    #region FilterId enum

    /// <summary>
    /// The numeric values 0 to 7 serve as filter ids through the casts above, so reordering members
    /// changes the stored ids.
    /// </summary>
    private enum FilterId
    {
      Timestamp,
      UserName,
      Users,
      Tags,
      EndpointName,
      Endpoints,
      LogType,
      Message
    }

    #endregion
  }
}
