/*
 * Builds a WHERE clause or a parenthesized group from conditions joined by one logical operator.
 * The Add overloads create SqlCondition items and return them so callers can change them later.
 * Because the class is itself an ISqlWhereClause, a group can be nested as an item of another.
 */
using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;

namespace EvneNo.Server.Data.SqlBuilder
{
    /// <summary>
    /// Conditions joined by one logical operator: the WHERE clause of a statement (Top),
    /// or a group in parentheses.
    /// </summary>
    public class SqlConditions : List<ISqlWhereClause>, ISqlWhereClause
    {
        // The [Table].[Field] form of SqlHelper.GetFieldName: a text value in that form names a column.
        private static readonly Regex FieldName = new Regex(@"^\[[^\]]+\]\.\[[^\]]+\]$");

        /// <summary>
        /// The default is the top-level clause, with its items joined by AND.
        /// </summary>
        public SqlConditions()
            : this(SqlLogicalOperator.And, true)
        {
        }

        public SqlConditions(SqlLogicalOperator aggregate)
            : this(aggregate, false)
        {
        }

        public SqlConditions(SqlLogicalOperator aggregate, bool top)
        {
            Aggregate = aggregate;
            Top = top;
        }

        public SqlLogicalOperator Aggregate { get; set; }
        public bool Top { get; set; }

        private SqlCondition AddCondition(SqlCondition condition)
        {
            Add(condition);
            return condition;
        }

        public SqlCondition Add(string field, SqlComparisonOperator comparisonOperator)
        {
            return AddCondition(new SqlCondition(field, comparisonOperator));
        }

        public SqlCondition Add(string field, SqlComparisonOperator comparisonOperator, string value)
        {
            // A string shaped like [Table].[Field] is taken as a column and used raw, so F =
            // [T].[C] compares two columns. Other strings, including null, use Value mode.
            return AddCondition(new SqlCondition(field, comparisonOperator,
                value != null && FieldName.IsMatch(value) ? ValueMode.Raw : ValueMode.Value, value));
        }

        public SqlCondition Add(string field, SqlComparisonOperator comparisonOperator, object value)
        {
            return AddCondition(new SqlCondition(field, comparisonOperator, value));
        }

        public SqlCondition Add(string field, SqlComparisonOperator comparisonOperator, IEnumerable<int> reportParameter)
        {
            // The integers stay raw and SqlCondition spreads them into one value each, as an IN
            // list needs.
            return AddCondition(new SqlCondition(field, comparisonOperator, ValueMode.Raw, reportParameter));
        }

        public SqlCondition Add(string field, SqlComparisonOperator comparisonOperator, ValueMode valueMode, object value)
        {
            return AddCondition(new SqlCondition(field, comparisonOperator, valueMode, value));
        }

        public override string ToString()
        {
            // Null items and items whose text is blank are dropped, so an empty nested group
            // leaves no dangling operator.
            var items = this.Select(item => GetItemSql(item)).Where(sql => sql.Length > 0).ToList();
            if (items.Count == 0)
                return string.Empty;

            string conditions = items.Join(" " + Aggregate.ToString().ToUpper() + " ");
            // For example, two items joined by And give " WHERE a=1 AND b=2" at the top and " (a=1
            // AND b=2)" when nested. The leading space lets the text be appended directly.
            return Top ? " WHERE " + conditions : " (" + conditions + ")";
        }

        private static string GetItemSql(ISqlWhereClause item)
        {
            string sql = item == null ? null : item.ToString();
            sql = sql == null ? string.Empty : sql.Trim();
            // a condition given as text may hold operators of its own
            return sql.Length > 0 && item is SqlSimpleClause ? "(" + sql + ")" : sql;
        }
    }
}
