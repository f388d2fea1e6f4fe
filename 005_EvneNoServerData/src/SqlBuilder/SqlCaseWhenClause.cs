/*
 * One WHEN ... THEN pair of a CASE expression; the constructor requires a condition and a
 * non-empty value.
 */
using System;

namespace EvneNo.Server.Data.SqlBuilder
{
    public class SqlCaseWhenClause
    {
        public SqlCaseWhenClause(ISqlWhereClause condition, string value)
        {
            if (condition == null)
                throw new ArgumentNullException("condition", "condition is null.");
            if (string.IsNullOrEmpty(value))
                throw new ArgumentException("value is null or empty.", "value");

            Condition = condition;
            Value = value;
        }

        public ISqlWhereClause Condition { get; private set; }
        public string Value { get; private set; }

        public override string ToString()
        {
            // The condition is trimmed because clause text can carry leading spaces, as
            // SqlConditions output does.
            return string.Format("WHEN {0} THEN {1}", Condition.ToString().Trim(), Value);
        }
    }
}
