/*
 * Builds the text of a SQL DELETE statement for one table, with optional joins and the WHERE
 * clause inherited from SqlClauseWithWhere.
 */
using System;
using System.Collections.Generic;
using System.Text;

namespace EvneNo.Server.Data.SqlBuilder
{
    public class SqlDelete : SqlClauseWithWhere
    {
        public SqlDelete(string tableName)
            : this()
        {
            if (string.IsNullOrEmpty(tableName))
                throw new ArgumentException("tableName is null or empty.", "tableName");

            From = tableName;
        }

        public SqlDelete(DbTable from)
            : this()
        {
            if (from == null)
                throw new ArgumentNullException("from", "from is null.");

            From = from.TableName;
        }

        /// <summary>
        /// The other constructors chain to this one, so Joins is never null after construction.
        /// </summary>
        public SqlDelete()
        {
            Joins = new List<ISqlJoin>();
        }

        public string From { get; private set; }
        public List<ISqlJoin> Joins { get; private set; }

        public override string ToString()
        {
            var result = new StringBuilder();

            result.Append("DELETE");
            result.Append(" ");

            // For a table named Contacts, the text is "DELETE FROM Contacts" with no joins. With
            // joins it becomes "DELETE Contacts FROM Contacts" followed by the joins.
            if (Joins.Count > 0)
            {
                // DELETE pchs FROM PriorityContacts pchs LEFT JOIN ... 
                // MySQL sintax for joined table deleting. See: http://dev.mysql.com/doc/refman/5.0/en/delete.html

                result.Append(From);
                result.Append(" ");
            }

            result.Append("FROM");
            result.Append(" ");
            result.Append(From);

            if (Joins.Count > 0)
            {
                result.Append(" ");
                Joins.Join(" ", result);
            }

            // Where is appended with no space added in front of it.
            result.Append(Where);

            return result.ToString();
        }
    }
}
