/*
 * A SqlSelect whose base text comes from a parsed SQL statement. ToString merges each parsed
 * clause with the builder's Fields, From, Joins, Where, grouping and Order, writing the parsed
 * text first and the added parts after it, separated by commas, spaces or the Where aggregate
 * keyword. Exists and Top are rejected.
 */
using System;
using System.Linq;
using System.Text;

namespace EvneNo.Server.Data.SqlBuilder {
    public class SqlParsedSelect : SqlSelect {
        public SqlParser Parser { get; private set; }

        /// <summary>
        /// Parsing happens here, so an invalid statement throws from the constructor.
        /// </summary>
        public SqlParsedSelect(string sql) {
            Parser = new SqlParser(sql);
        }

        public override string ToString() {
            if (Exists || Top > 0)
                throw new NotSupportedException();
            var sb = new StringBuilder();
            if (Paging != null) {
                // Paging needs an ordering for ROW_NUMBER, and either the parsed ORDER BY or the
                // Order list is enough.
                if (Order.Count == 0 && string.IsNullOrEmpty(Parser[SqlClause.OrderBy]))
                    throw new ArgumentException("The paging clause must have the sort order set.");
                Paging.AddTableAlias(sb);
            }
            sb.Append("SELECT ");
            string temp = Parser[SqlClause.Select];
            sb.Append(temp);
            if (Fields.Count > 0) {
                // A comma is written only when the parsed select list is not empty, so the added
                // fields never start with a comma.
                if (temp.Length > 0)
                    sb.Append(",");
                Fields.Join(",", sb);
            }
            if (Paging != null)
                Paging.AddRowNumber(sb, () => {
                    temp = Parser[SqlClause.OrderBy];
                    if (!string.IsNullOrEmpty(temp)) {
                        sb.Append(temp);
                        if (Order.Count > 0)
                            sb.Append(",");
                    }
                    Order.Join(",", sb);
                });
            sb.Append(FromKeyword);
            // The parsed FROM text keeps its own joins, so extra From tables follow after a comma
            // and Joins follow after a space.
            sb.Append(Parser[SqlClause.From]);
            if (From.Count > 0) {
                sb.Append(",");
                From.Join(",", sb);
            }
            if (Joins.Count > 0) {
                sb.Append(" ");
                Joins.Join(" ", sb);
            }
            temp = Parser[SqlClause.Where];
            // The parsed condition is wrapped in parentheses so the added conditions, joined by
            // the aggregate keyword, cannot change its grouping. Where.Top is changed on each
            // branch, so rendering alters the state of Where.
            if (!string.IsNullOrEmpty(temp)) {
                sb.Append(WhereKeyword);
                sb.Append("(");
                sb.Append(temp);
                sb.Append(")");
                Where.Top = false;
                if (Where.Count > 0) {
                    sb.Append(" ");
                    // The aggregate is written as its enum name in upper case.
                    sb.Append(Where.Aggregate.ToString().ToUpper());
                    sb.Append(Where);
                }
            } else {
                Where.Top = true;
                sb.Append(" ");
                sb.Append(Where);
            }
            temp = Parser[SqlClause.GroupBy];
            bool addGroupByKeyword;
            if (!string.IsNullOrEmpty(temp)) {
                // When the parsed text has a GROUP BY, AddGroupBy continues it with a comma
                // instead of writing the keyword again.
                sb.Append(GroupByKeyword);
                sb.Append(temp);
                addGroupByKeyword = false;
            } else
                addGroupByKeyword = true;
            AddGroupBy(sb, addGroupByKeyword);
            temp = Parser[SqlClause.Having];
            if (!string.IsNullOrEmpty(temp)) {
                sb.Append(" HAVING ");
                sb.Append(temp);
            }
            // Without paging, the parsed ORDER BY comes first and Order follows after a comma.
            // With paging, the outer select filters by row number instead.
            if (Paging == null) {
                temp = Parser[SqlClause.OrderBy];
                bool orderByDefined;
                if (!string.IsNullOrEmpty(temp)) {
                    sb.Append(OrderByKeyword);
                    sb.Append(temp);
                    orderByDefined = true;
                } else
                    orderByDefined = false;
                if (Order.Count > 0) {
                    if (!orderByDefined)
                        sb.Append(OrderByKeyword);
                    else
                        sb.Append(",");
                    Order.Join(",", sb);
                }
            } else
                Paging.AddRowSelect(sb);
            return sb.ToString();
        }
    }
}
