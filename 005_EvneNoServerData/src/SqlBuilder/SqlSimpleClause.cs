using System;

namespace EvneNo.Server.Data.SqlBuilder
{
    /// <summary>
    /// SQL given as text: a whole statement, a condition or a join.
    /// </summary>
    public class SqlSimpleClause : ISqlClause, ISqlWhereClause, ISqlJoin
    {
        public SqlSimpleClause(string sql)
        {
            if (sql == null)
                throw new ArgumentNullException("sql", "sql is null.");

            Sql = sql;
        }

        public string Sql { get; private set; }

        public override string ToString()
        {
            return Sql;
        }
    }
}
