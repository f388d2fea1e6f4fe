/*
 * Builds a CASE expression as a select field under an alias. Conditions go into When in the order
 * they are added, and each is rendered by SqlCaseWhenClause. Expression joins them with spaces and
 * closes with an optional ELSE and END.
 */
using System.Collections.Generic;
using System.Text;

namespace EvneNo.Server.Data.SqlBuilder
{
    public class SqlCaseSelectField : SqlSelectField
    {
        /// <summary>
        /// The base gets a null field because Expression is overridden to build its text from When.
        /// </summary>
        public SqlCaseSelectField(string alias)
            : base(null, alias)
        {
            When = new List<SqlCaseWhenClause>();
        }

        public List<SqlCaseWhenClause> When { get; private set; }

        /// <summary>
        /// The expression selected when no condition is met; NULL when it is not set.
        /// </summary>
        public string ElseValue { get; set; }

        public void AddWhen(ISqlWhereClause condition, string value)
        {
            When.Add(new SqlCaseWhenClause(condition, value));
        }

        public void AddWhen(string field, SqlComparisonOperator compOperator, string value)
        {
            AddWhen(new SqlCondition(field, compOperator), value);
        }

        public override string Expression
        {
            get
            {
                // This check runs when the SQL is built, not when the field is created.
                if (When.Count == 0)
                    throw new SqlBuilderException("The When list is empty");

                // For example, two clauses and ElseValue 0 give CASE WHEN a=1 THEN 'x' WHEN a=2
                // THEN 'y' ELSE 0 END.
                var sb = new StringBuilder();
                sb.Append("CASE ");
                When.Join(" ", sb);
                if (ElseValue != null)
                {
                    sb.Append(" ELSE ");
                    sb.Append(ElseValue);
                }
                sb.Append(" END");
                return sb.ToString();
            }
        }
    }
}
