/*
 * SqlClauseWithWhere holds a condition set that is created on first use. SqlSelect collects
 * fields, tables, joins, orderings and flags, and ToString renders them into one SELECT statement.
 * The statement can be wrapped as an EXISTS test giving 1 or 0, or placed in a WITH expression for
 * row-number paging. PagingInfo writes the three paging pieces at the points where ToString calls
 * it, and SqlParsedSelect reuses the keywords and AddGroupBy.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;

namespace EvneNo.Server.Data.SqlBuilder {
    public class SqlClauseWithWhere : ISqlClause {
        private SqlConditions where;

        public SqlConditions Where {
            get {
                // The set is created on first read, so readers never see null.
                return where == null ? where = new SqlConditions() : where;
            }
            set {
                where = value;
                // An assigned set is switched to Top, the form that SqlSelect.ToString appends
                // without writing WHERE itself.
                if (where != null && !where.Top)
                    where.Top = true;
            }
        }
    }

    public class SqlSelect : SqlClauseWithWhere {
        public class PagingInfo {
            public int StartRow { get; private set; }
            public int MaxRow { get; private set; }
            public string TableAlias { get; private set; }
            public string RowAlias { get; private set; }

            /// <summary>
            /// Both aliases are bracketed here, so the defaults render as "[PagingTable]" and
            /// "[PagingRowNumber]".
            /// </summary>
            public PagingInfo(int startRow, int maxRow, string tableAlias, string rowAlias) {
                if (string.IsNullOrEmpty(tableAlias))
                    throw new ArgumentException("tableAlias is null or empty.", "tableAlias");
                if (string.IsNullOrEmpty(rowAlias))
                    throw new ArgumentException("rowAlias is null or empty.", "rowAlias");
                StartRow = startRow;
                MaxRow = maxRow;
                TableAlias = SqlHelper.GetSafeName(tableAlias);
                RowAlias = SqlHelper.GetSafeName(rowAlias);
            }

            internal void AddTableAlias(StringBuilder sb) {
                sb.Append("WITH ");
                sb.Append(TableAlias);
                sb.Append(" AS (");
            }

            internal void AddRowNumber(StringBuilder sb, Action addOrderBy) {
                sb.Append(",ROW_NUMBER() OVER (ORDER BY ");
                addOrderBy();
                sb.Append(") AS ");
                sb.Append(RowAlias);
            }

            /// <summary>
            /// Closes the WITH expression and keeps the rows whose number lies between StartRow and
            /// MaxRow, inclusive. The whole statement then reads as: WITH [PagingTable] AS (SELECT
            /// ...,ROW_NUMBER() OVER (ORDER BY ...) AS [PagingRowNumber] FROM ...) SELECT * FROM
            /// [PagingTable] WHERE ...
            /// </summary>
            internal void AddRowSelect(StringBuilder sb) {
                sb.Append(") SELECT * FROM ");
                sb.Append(TableAlias);
                sb.Append(WhereKeyword);
                sb.Append(new SqlCondition(RowAlias, SqlComparisonOperator.Between, ValueMode.Raw, StartRow, MaxRow).ToString());
            }
        }

        private const string PagingTableAlias = "PagingTable";
        private const string PagingRowAlias = "PagingRowNumber";

        protected const string FromKeyword = " FROM ";
        protected const string WhereKeyword = " WHERE ";
        protected const string GroupByKeyword = " GROUP BY ";
        protected const string OrderByKeyword = " ORDER BY ";

        /// <summary>
        /// this() runs first and creates the lists that AddRange fills. A null or empty array
        /// leaves From empty.
        /// </summary>
        public SqlSelect(params string[] from)
            : this() // Para que AddRange se inicialice
        {
            if (from != null && from.Length > 0)
                From.AddRange(from);
        }

        /// <summary>
        /// Only the TableName of each table is added.
        /// </summary>
        public SqlSelect(params DbTable[] from)
            : this() // Para que AddRange se inicialice
        {
            if (from != null && from.Length > 0)
                From.AddRange(from.Select(table => table.TableName));
        }

        public SqlSelect() {
            From = new List<string>();
            Fields = new List<SqlSelectField>();
            Joins = new List<ISqlJoin>();
            Order = new List<SqlOrder>();
        }

        public bool Exists { get; set; }
        public List<SqlSelectField> Fields { get; private set; }
        public List<string> From { get; private set; }
        public List<ISqlJoin> Joins { get; private set; }
        public List<SqlOrder> Order { get; private set; }
        public bool Group { get; set; }
        public bool Distinct { get; set; }
        public uint Top { get; set; }
        public SqlSelect.PagingInfo Paging { get; set; }

        public void SetPagingInfo(int offset, int maxRows) {
            SetPagingInfo(offset, maxRows, PagingTableAlias, PagingRowAlias);
        }

        public void SetPagingInfo(int offset, int maxRows, string tableAlias, string rowAlias) {
            // offset counts from zero, while row numbers start at 1; for example, offset 20 and
            // maxRows 10 give rows 21 through 30.
            Paging = new PagingInfo(offset + 1, offset + maxRows, tableAlias, rowAlias);
        }

        public void AddField(string field, string alias) {
            Fields.Add(new SqlSelectField(field, alias));
        }

        public void AddField(string field) {
            AddField(field, null);
        }

        /// <summary>
        /// When Group is set, every non-aggregate field goes into GROUP BY. The flag chooses
        /// between writing the keyword and continuing an existing GROUP BY with a comma. Nothing is
        /// written when every field is an aggregate.
        /// </summary>
        protected void AddGroupBy(StringBuilder sb, bool addGroupByKeyword) {
            if (Group) {
                var lst = Fields.Where(field => !(field is SqlAggregateField)).ToList();
                if (lst.Count > 0) {
                    if (addGroupByKeyword)
                        sb.Append(GroupByKeyword);
                    else
                        sb.Append(",");
                    lst.Join(",", sb);
                }
            }
        }

        /// <summary>
        /// At least one field and one table are required.
        /// </summary>
        public override string ToString() {
            if (Fields.Count == 0)
                throw new SqlBuilderException("The Fields list is empty");
            if (From.Count == 0)
                throw new SqlBuilderException("The From list is empty.");
            StringBuilder sb = new StringBuilder();
            // The EXISTS wrapper turns the whole statement into a single 1 or 0.
            if (Exists)
                sb.Append("SELECT CASE WHEN (EXISTS(");
            if (Paging != null) {
                if (Order.Count == 0)
                    throw new ArgumentException("The paging clause must have the sort order set.");
                Paging.AddTableAlias(sb);
            }
            sb.Append("SELECT ");
            // A Top of 0 means no TOP clause is written.
            if (Top > 0) {
                sb.Append("TOP ");
                sb.Append(Top);
                sb.Append(" ");
            }
            if (Distinct)
                sb.Append("DISTINCT ");
            Fields.Join(",", sb);
            if (Paging != null)
                Paging.AddRowNumber(sb, () => Order.Join(",", sb));
            sb.Append(FromKeyword);
            From.Join(",", sb);
            if (Joins.Count > 0) {
                sb.Append(" ");
                Joins.Join(" ", sb);
            }
            sb.Append(Where);
            AddGroupBy(sb, true);
            // With paging, the ordering appears only inside ROW_NUMBER, and the outer select adds
            // no ORDER BY.
            if (Paging == null && Order.Count > 0) {
                sb.Append(OrderByKeyword);
                Order.Join(",", sb);
            }
            if (Paging != null)
                Paging.AddRowSelect(sb);
            if (Exists)
                sb.Append(")) THEN 1 ELSE 0 END");
            return sb.ToString();
        }
    }
}
