/*
 * Builds SQL text with the SqlBuilder types against the report schema tables and compares it with
 * exact expected strings. The tests cover a paged select with a join, an APPLY and a nested
 * condition group; how condition values render by type and mode; inserts and updates whose values
 * are changed after being added; a delete with a join and OR conditions; and the tokenizer and
 * parser that merge extra conditions into hand-written report SQL.
 */
using System.Collections.Generic;
using EvneNo.Server.Data;
using EvneNo.Server.Data.SqlBuilder;
using Xunit;

namespace EvneNo.Tests.Data
{
    public class SqlBuilderTests
    {
        /// <summary>
        /// Short aliases for the schema tables; their columns render as bracketed [Table].[Column]
        /// pairs.
        /// </summary>
        private static readonly ReportsDbSchema.ReportsTable Reports = ReportsDbSchema.Reports;
        private static readonly ReportsDbSchema.ReportsSetsTable Sets = ReportsDbSchema.ReportsSets;

        [Fact]
        public void PagedSortedSelectWithJoinsApplyAndConditions()
        {
            var sql = new SqlSelect(Reports);
            sql.AddField(Reports.Id);
            sql.AddField(Sets.Title, "SetTitle");
            sql.Joins.Add(new SqlJoin(SqlJoinType.LeftOuter, Sets, Sets.Id, Reports.SetId));
            // The APPLY text is used as written, with the alias bracketed, giving OUTER APPLY
            // func_Columns([Reports].[Id]) [Columns].
            sql.Joins.Add(new SqlApply(SqlApplyType.Outer, string.Format("func_Columns({0})", Reports.Id), "Columns"));
            // A list parameter renders comma-joined inside IN, here IN (1,2).
            sql.Where.Add(Reports.Style, SqlComparisonOperator.In, reportParameter: new List<int> { 1, 2 });
            sql.Where.Add(Reports.DataSql, SqlComparisonOperator.IsNull);
            // An OR group added to the AND list renders in its own parentheses.
            var any = new SqlConditions(SqlLogicalOperator.Or);
            // GetFilterMatchAny wraps the text in % and doubles the quote, so it's becomes
            // N'%it''s%'.
            any.Add(Reports.Title, SqlComparisonOperator.Like, SqlCondition.GetFilterMatchAny("it's"));
            any.Add(SqlCondition.GetBinaryAnd(Reports.Flags, 2), SqlComparisonOperator.NotEqual, 0);
            sql.Where.Add(any);
            sql.Order.Add(new SqlOrder(Reports.Sort, false));
            // Skip 20, take 10: the select moves into a PagingTable CTE with ROW_NUMBER over the
            // ORDER BY, and rows 21 to 30 are returned.
            sql.SetPagingInfo(20, 10);

            Assert.Equal("WITH [PagingTable] AS (SELECT [Reports].[Id],[ReportsSets].[Title] AS [SetTitle]"
                + ",ROW_NUMBER() OVER (ORDER BY [Reports].[Sort] DESC) AS [PagingRowNumber]"
                + " FROM [Reports] LEFT OUTER JOIN [ReportsSets] ON [ReportsSets].[Id]=[Reports].[SetId]"
                + " OUTER APPLY func_Columns([Reports].[Id]) [Columns]"
                + " WHERE [Reports].[Style] IN (1,2) AND [Reports].[DataSql] IS NULL"
                + " AND ([Reports].[Title] LIKE N'%it''s%' OR ([Reports].[Flags] & 2)<>0))"
                + " SELECT * FROM [PagingTable] WHERE [PagingRowNumber] BETWEEN 21 AND 30", sql.ToString());
        }

        [Fact]
        public void ConditionValuesFollowTheirTypeAndMode()
        {
            // Each condition shows one value rule: a null string gives IS NULL, a column compared
            // with EqualsTo gives an unquoted column, an empty IN list gives 1=0 so it matches no
            // row, and a Guid is quoted without an N prefix.
            var where = new SqlConditions();
            where.Add(Reports.Title, SqlComparisonOperator.Equal, (string)null);
            where.Add(Reports.SetId, SqlComparisonOperator.EqualsTo, Sets.Id);
            where.Add(Reports.Sort, SqlComparisonOperator.In, ValueMode.Default, new List<int>());
            where.Add(Reports.Id, SqlComparisonOperator.NotEqual, ValueMode.Default, new System.Guid("00000000-0000-0000-0000-00000000000a"));
            where.Add(new SqlSimpleClause("1=1 OR 2=2"));
            where.Add(new SqlCondition(string.Format("SELECT 1 FROM {0}", Sets.TableName), SqlComparisonOperator.NotIn));

            Assert.Equal(" WHERE [Reports].[Title] IS NULL AND [Reports].[SetId]=[ReportsSets].[Id] AND 1=0"
                + " AND [Reports].[Id]<>'00000000-0000-0000-0000-00000000000a' AND (1=1 OR 2=2)"
                + " AND NOT EXISTS (SELECT 1 FROM [ReportsSets])", where.ToString());
        }

        [Fact]
        public void InsertSelectsTheNewIdAndTakesValuesSetLater()
        {
            var insert = new SqlInsert(ReportsDbSchema.SavedReports, true);
            // A string value renders as an N'' literal with its quote doubled: N'a''b'.
            insert.AddField(ReportsDbSchema.SavedReports.Title, "a'b");
            insert.AddField(ReportsDbSchema.SavedReports.Access, 1);
            // AddField returns the field, whose Value can be replaced until rendering; Raw bytes
            // render as a hex literal, 0x0AFF here.
            var definition = insert.AddField(ReportsDbSchema.SavedReports.Definition, ValueMode.Raw, new byte[0]);
            definition.Value = new byte[] { 0x0A, 0xFF };

            Assert.Equal("INSERT INTO [SavedReports] ([Title],[Access],[Definition]) VALUES (N'a''b',1,0x0AFF);SELECT SCOPE_IDENTITY()",
                insert.ToString());
        }

        [Fact]
        public void UpdateAndDeleteWithConditions()
        {
            var update = new SqlUpdate(Reports);
            update.AddField(Reports.Title, "t");
            update.AddField(Reports.Sort, 2);
            // Where.Add returns the condition, and SetValue replaces its 0 with 5 before
            // rendering.
            var id = update.Where.Add(Reports.Id, SqlComparisonOperator.Equal, 0);
            id.SetValue(5);
            Assert.Equal("UPDATE [Reports] SET [Reports].[Title]=N't',[Reports].[Sort]=2 WHERE [Reports].[Id]=5", update.ToString());

            var delete = new SqlDelete(Reports);
            // A join built without a type renders as INNER JOIN.
            delete.Joins.Add(new SqlJoin(Sets, Sets.Id, Reports.SetId));
            // Switching Aggregate joins the top-level conditions with OR, without outer
            // parentheses; Is without a value renders IS NULL.
            delete.Where.Aggregate = SqlLogicalOperator.Or;
            delete.Where.Add(Sets.FolderId, SqlComparisonOperator.Is);
            delete.Where.Add(Sets.Title, SqlComparisonOperator.Equals, "old");
            Assert.Equal("DELETE [Reports] FROM [Reports] INNER JOIN [ReportsSets] ON [ReportsSets].[Id]=[Reports].[SetId]"
                + " WHERE [ReportsSets].[FolderId] IS NULL OR [ReportsSets].[Title]=N'old'", delete.ToString());
        }

        [Fact]
        public void ReportSqlIsTokenizedParsedAndMerged()
        {
            // The {QUERY} markers bound the part the tokenizer exposes as MainSql; {DRILLDOWN} is
            // a placeholder filled before tokenizing.
            const string reportSql = "SELECT Name, COUNT(*) AS Total FROM ({QUERY}SELECT Endpoints.Name FROM MatchData md"
                + " INNER JOIN Endpoints ON Endpoints.Id = md.EndpointId WHERE md.Type = '{DRILLDOWN}'{/QUERY}) q GROUP BY Name";
            // Replace is expected to match the token regardless of case and insert the value as
            // given, so the caller doubles the quote first.
            string sql = SqlTokenizer.Replace(reportSql, "DrillDown", "x'y".Replace("'", "''"));
            var tokenizer = new SqlTokenizer(sql, "QUERY");

            // The parser returns the main table and its alias as a pair, MatchData and md.
            var select = new SqlParsedSelect(tokenizer.MainSql);
            Assert.Equal("MatchData", select.Parser.MainTable.First);
            Assert.Equal("md", select.Parser.MainTable.Second);
            // MergeSql puts the extended select back between the markers, with the existing WHERE
            // and the added condition each in parentheses joined by AND.
            select.Where.Add("md.EndpointId", SqlComparisonOperator.In, reportParameter: new List<int> { 7 });

            Assert.Equal("SELECT Name, COUNT(*) AS Total FROM (SELECT Endpoints.Name FROM MatchData md"
                + " INNER JOIN Endpoints ON Endpoints.Id = md.EndpointId WHERE (md.Type = 'x''y') AND (md.EndpointId IN (7)))"
                + " q GROUP BY Name", tokenizer.MergeSql(select).ToString());
            // An unclosed parenthesis makes the parser throw SqlParserException.
            Assert.Throws<SqlParserException>(() => new SqlParsedSelect("SELECT a FROM (b"));
        }
    }
}
