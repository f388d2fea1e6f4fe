/*
 * Renders an APPLY join of a table expression under an alias. The constructor rejects an undefined
 * apply type and an empty expression or alias, so ToString can always produce OUTER APPLY or CROSS
 * APPLY text.
 */
using System;

namespace EvneNo.Server.Data.SqlBuilder
{
    /// <summary>
    /// OUTER or CROSS APPLY of a table expression (a table function) under an alias.
    /// </summary>
    public class SqlApply : ISqlJoin
    {
        public SqlApply(SqlApplyType type, string expression, string alias)
        {
            if (!EnumUtility.IsDefined(type))
                throw new ArgumentOutOfRangeException("type");
            if (string.IsNullOrEmpty(expression))
                throw new ArgumentException("expression is null or empty.", "expression");
            if (string.IsNullOrEmpty(alias))
                throw new ArgumentException("alias is null or empty.", "alias");

            Type = type;
            Expression = expression;
            Alias = alias;
        }

        public SqlApplyType Type { get; private set; }
        public string Expression { get; private set; }
        public string Alias { get; private set; }

        public override string ToString()
        {
            // Any type other than Outer prints CROSS. The alias goes through
            // SqlHelper.GetSafeName, but the expression is inserted unchanged.
            return string.Format("{0} APPLY {1} {2}", Type == SqlApplyType.Outer ? "OUTER" : "CROSS", Expression, SqlHelper.GetSafeName(Alias));
        }
    }
}
