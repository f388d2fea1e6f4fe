/*
 * Builds the text of one JOIN clause: "<join> <table> ON <left>=<right>". All constructors lead to
 * the four-argument one, which validates the arguments, and a join without a type is an inner
 * join. The table and field texts are written as given, with no quoting.
 */
using System;

namespace EvneNo.Server.Data.SqlBuilder
{
    public class SqlJoin : ISqlJoin
    {
        public SqlJoin(string tableName, string leftField, string rightField)
            : this(SqlJoinType.Inner, tableName, leftField, rightField)
        {
        }

        public SqlJoin(DbTable table, string leftField, string rightField)
            : this(SqlJoinType.Inner, table, leftField, rightField)
        {
        }

        /// <summary>
        /// A null table passes a null name on, which the main constructor rejects with
        /// ArgumentException.
        /// </summary>
        public SqlJoin(SqlJoinType type, DbTable table, string leftField, string rightField)
            : this(type, table == null ? null : table.TableName, leftField, rightField)
        {
        }

        public SqlJoin(SqlJoinType type, string tableName, string leftField, string rightField)
        {
            // A value outside the SqlJoinType enum is rejected here, before any field is set.
            if (!EnumUtility.IsDefined(type))
                throw new ArgumentOutOfRangeException("type");
            if (string.IsNullOrEmpty(tableName))
                throw new ArgumentException("tableName is null or empty.", "tableName");
            if (string.IsNullOrEmpty(leftField))
                throw new ArgumentException("leftField is null or empty.", "leftField");
            if (string.IsNullOrEmpty(rightField))
                throw new ArgumentException("rightField is null or empty.", "rightField");

            Type = type;
            TableName = tableName;
            LeftField = leftField;
            RightField = rightField;
        }

        public SqlJoinType Type { get; private set; }
        public string TableName { get; private set; }
        public string LeftField { get; private set; }
        public string RightField { get; private set; }

        public override string ToString()
        {
            string join;
            switch (Type)
            {
                case SqlJoinType.Left:
                    join = "LEFT OUTER JOIN";
                    break;
                case SqlJoinType.Right:
                    join = "RIGHT OUTER JOIN";
                    break;
                // Inner and any other type that passes validation both give INNER JOIN.
                default:
                    join = "INNER JOIN";
                    break;
            }

            // Example: Left, "Tags", "a", "b" gives "LEFT OUTER JOIN Tags ON a=b".
            return string.Format("{0} {1} ON {2}={3}", join, TableName, LeftField, RightField);
        }
    }
}
