/*
 * Builds the filter options for one report and later adds the user's filter conditions to that
 * report's query. SetUp loads the report's SQL, strips special tokens and clauses, and adds one
 * field per filter column. It then reads only the schema to turn each column's data type into a
 * date, string or lookup-list filter item, stored in Config. InjectSql reuses the same column
 * lookup to build the WHERE conditions for the columns a filter uses. Both paths store primary key
 * details they learn in the shared primaryKeys list.
 */
using System;
using System.Data;
using System.Collections.Generic;
using System.Linq;
using EvneNo.Server.Data;
using EvneNo.Server.Data.SqlBuilder;
using EvneNo.Console.Processing.Filtering;

namespace EvneNo.Console.Processing.Reports
{
    public class ReportFilterInfo
    {
        const string SpGetReportFilterColumns = "Reports_GetReportFilterColumns";
        const string FilterConditionValueToken = "VALUE";
        const string FilterConditionXmlValueToken = "XMLVALUE";


        /// <summary>
        /// Supplied by the caller and filled in by CreateFilterColumns, so entries added here are
        /// seen by anyone else holding the same list.
        /// </summary>
        PrimaryKeyInfoList primaryKeys;
        bool isSetup = false;


        /// <summary>
        /// Leaves Id, Config, Columns and primaryKeys unset, so SetUp and InjectSql cannot run on
        /// an instance built this way.
        /// </summary>
        protected ReportFilterInfo()
        { }

        public ReportFilterInfo(Guid id, PrimaryKeyInfoList primaryKeys)
        {
            Id = id;
            Config = new List<FilterItem>();
            Columns = new List<ReportColumnInfo>();
            this.primaryKeys = primaryKeys;
        }

        public Guid Id { get; private set; }
        public List<FilterItem> Config { get; private set; }
        public List<ReportColumnInfo> Columns { get; private set; }

        public void SetUp(DataHelper db)
        {
            // Makes SetUp run once; the flag is set only on the two successful returns, so a call
            // that throws can be retried.
            if (isSetup) return;

            // Picks DataSql when Style is 0 and the FullDataSql flag bit is set, and falls back to
            // Sql in every other case.
            var select = new SqlSelect(ReportsDbSchema.Reports);
            var caseSql = new SqlCaseSelectField("Sql");
            var cond = new SqlConditions(SqlLogicalOperator.And, false);
            cond.Add(ReportsDbSchema.Reports.Style, SqlComparisonOperator.Equals, 0);
            cond.Add(SqlCondition.GetBinaryAnd(ReportsDbSchema.Reports.Flags, (int)ReportFlags.FullDataSql), SqlComparisonOperator.DoesNotEqual, 0);
            caseSql.AddWhen(cond, ReportsDbSchema.Reports.DataSql);
            caseSql.ElseValue = ReportsDbSchema.Reports.Sql;
            select.Fields.Add(caseSql);
            select.Where.Add(ReportsDbSchema.Reports.Id, SqlComparisonOperator.Equals, Id.ToString());

            string sqlText = db.ExecuteNStringScalar(select);
            if (string.IsNullOrEmpty(sqlText))
                throw new ApplicationException("The report's SQL definition was not found.");

            // When a QUERY range exists, only its contents are kept, and the token edits below
            // work on that text.
            if (SqlTokenizer.HasRangeToken(sqlText, "QUERY"))
                sqlText = SqlTokenizer.GetRange(sqlText, "QUERY");

            sqlText = SqlTokenizer.Replace(sqlText, "DRILLDOWN", "NULL");

            if (SqlTokenizer.HasRangeToken(sqlText, "ENDPOINTS"))
                sqlText = SqlTokenizer.ReplaceRange(sqlText, "ENDPOINTS", string.Empty);

            var sql = new SqlParsedSelect(sqlText);
            // Removes ordering, grouping, totals, TOP and DISTINCT, so the query is reduced to
            // plain rows before filter fields are added and its schema is read.
            sql.Parser[SqlClause.OrderBy] = string.Empty;
            sql.Parser[SqlClause.GroupBy] = string.Empty;
            sql.Parser[SqlClause.Totals] = string.Empty;
            sql.Parser[SqlClause.Top] = string.Empty;
            sql.Parser[SqlClause.Distinct] = string.Empty;

            // Passing null for the needed columns adds every filter column as a field of sql, and
            // addJoins adds the lookup joins.
            Columns = CreateFilterColumns(db, sql, null, true);

            if (Columns.Count == 0)
            {
                isSetup = true;
                return;
            }

            // Use a schema only command to get the data types
            var lookupLists = new List<Pair<ListFilterItem, PrimaryKeyInfo>>();
            using (var reader = new RowReader(sql, CommandBehavior.SchemaOnly, db))
            {
                var fieldCount = reader.Reader.FieldCount;
                // Types are matched to Columns by position, so the returned field count must equal
                // the number of filter columns.
                if (fieldCount != Columns.Count)
                    throw new ApplicationException("Unexpected number of columns in the reports SQL definition.");

                for (int i = 0; i < fieldCount; i++)
                {
                    var column = Columns[i];
                    var type = reader.Reader.GetFieldType(i);

                    FilterItem filterItem;
                    if (type == typeof(DateTime))
                        filterItem = new DateFilterItem(column.Id, column.Title);
                    else if (type == typeof(string))
                        filterItem = new StringFilterItem(column.Id, column.Title);
                    else if (type == typeof(int))
                    {
                        // Integer columns become list filters only when they carry a primary key;
                        // plain numbers get no filter.
                        if (!column.PrimaryKeyId.HasValue)
                            continue;

                        var item = new ListFilterItem(column.Id, column.Title);
                        // The lookup pair is kept so its values can be loaded after the schema
                        // reader is closed.
                        var primaryKey = primaryKeys.List[column.PrimaryKeyId.Value];

                        lookupLists.Add(new Pair<ListFilterItem, PrimaryKeyInfo>(item, primaryKey));
                        filterItem = item;
                    }
                    else continue;

                    Config.Add(filterItem);
                }
            }

            // List source contains table names that are processed in the user's context.
            // If they are unable to retrieve any values, we must remove the filter columns
            // to prevent usage when the resulting set is surely going to be always empty.
            foreach (var list in lookupLists)
            {
                // A list with no values is removed from Config, but the column stays in Columns.
                list.First.Set = list.Second.GetListOfValues(db);

                if (list.First.Set.Count == 0)
                    Config.Remove(list.First);
            }

            isSetup = true;
        }


        public void InjectSql(DataHelper db, SqlSelect sqlDefinition, FilterGroup filter)
        {
            InjectSql(db, sqlDefinition, filter, true);
        }

        public void InjectSql(DataHelper db, SqlSelect sqlDefinition, FilterGroup filter, bool addJoins)
        {
            // Only the columns the filter refers to are read. Their definitions are not added as
            // fields, but their joins are still added when addJoins is true.
            var columns = CreateFilterColumns(db, sqlDefinition, filter.GetUsedColumns(), addJoins);
            var columnsMap = columns.ToDictionary(item => item.Id, item => item.Definition);

            sqlDefinition.Where.Add(filter.GetSql(columnsMap, delegate(IFilterCondition condition, ISqlWhereClause clause)
            {
                // See if it has a custom injection
                var matched = columns.FirstOrDefault(c => c.Id == condition.Id);
                // Returning null here means a condition whose column is not among this report's
                // filter columns.
                if (matched == null) return null;

                // Without a custom condition, the clause built by the filter is used unchanged.
                if (string.IsNullOrEmpty(matched.Condition))
                    return clause;

                var cond = condition as ListFilterCondition;
                if (cond == null)
                    throw new ApplicationException("Custom conditions are not supported for other than list conditions.");

                string result;
                // XMLVALUE is checked first, so a condition holding both tokens gets only the XML
                // form.
                if (SqlTokenizer.HasToken(matched.Condition, FilterConditionXmlValueToken))
                    result = SqlTokenizer.Replace(matched.Condition,
                        FilterConditionXmlValueToken, SqlHelper.GetXmlForValues(cond.Value));
                else if (SqlTokenizer.HasToken(matched.Condition, FilterConditionValueToken))
                    result = SqlTokenizer.Replace(matched.Condition,
                        FilterConditionValueToken, cond.Value.Join(","));
                else
                    result = matched.Condition;

                // A negated list is wrapped whole: the condition x then becomes NOT (x).
                if (cond.Operator == ListConditionOperator.DoesNotContain)
                    result = string.Format("NOT ({0})", result);

                return new SqlSimpleClause(result);
            }));
        }

        List<ReportColumnInfo> CreateFilterColumns(DataHelper db, SqlSelect sqlDefinition,
            List<int> neededColumns, bool addJoins)
        {
            var result = new List<ReportColumnInfo>();
            // Records the primary key sources already joined, so several columns sharing one
            // source add only one join per call.
            var addedSources = new List<Guid>();

            using (var reader = new RowReader(SpGetReportFilterColumns, CommandBehavior.Default, db, Id))
                while (reader.Read())
                {
                    // Columns 0 to 5 of the procedure result describe the filter column; columns 6
                    // to 8 are read only when a primary key has to be built.
                    var primaryKeyId = reader.GetNGuid(3);
                    var columnId = reader.GetInt(0);

                    if (neededColumns != null && !neededColumns.Contains(columnId))
                        continue;

                    var column = new ReportColumnInfo(columnId,
                        reader.GetString(1), reader.GetString(2), primaryKeyId, reader.GetNString(4), reader.GetNString(5));

                    result.Add(column);

                    // Fields are added only on the SetUp path, where neededColumns is null.
                    if (neededColumns == null)
                        sqlDefinition.AddField(column.Definition);

                    if (!addJoins || !primaryKeyId.HasValue)
                        continue;

                    // A cached primary key is reused; otherwise one is built from this row and
                    // stored for later calls.
                    var primaryKey = primaryKeys[primaryKeyId.Value];
                    if (primaryKey == null)
                    {
                        primaryKey = new PrimaryKeyInfo(reader.GetString(6), reader.GetString(7),
                            reader.GetNString(8));
                        primaryKeys[primaryKeyId.Value] = primaryKey;
                    }

                    // A column with no foreign key adds no join, and its source is not marked, so
                    // a later column with a foreign key can still add the join.
                    if (!string.IsNullOrEmpty(column.ForeignKey) && !addedSources.Contains(primaryKeyId.Value))
                    {
                        addedSources.Add(primaryKeyId.Value);
                        sqlDefinition.Joins.Add(new SqlJoin(primaryKey.TableDefinition,
                            column.ForeignKey, primaryKey.PrimaryKeyColumn));
                    }
                }

            return result;
        }
    }
}
