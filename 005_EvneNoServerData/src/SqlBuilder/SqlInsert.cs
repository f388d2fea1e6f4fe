/*
 * Builds the text of one INSERT statement for a table. Callers add the columns and their values
 * with AddField, and ToString then writes the column list and the value list in the order the
 * fields were added. When AddSelectId is set, a second statement is appended that returns the
 * identity of the new row.
 */
using System;
using System.Collections.Generic;
using System.Text;

namespace EvneNo.Server.Data.SqlBuilder
{
    public class SqlInsert : ISqlClause
    {
        public SqlInsert(DbTable table)
            : this(table, false)
        {
        }

        /// <summary>
        /// A null table passes a null name on, and the string constructor then throws
        /// ArgumentNullException.
        /// </summary>
        public SqlInsert(DbTable table, bool addSelectId)
            : this(table == null ? null : table.TableName)
        {
            // This is set after the chained constructor has already validated the name and created
            // the Fields list.
            AddSelectId = addSelectId;
        }

        public SqlInsert(string tableName)
        {
            if (string.IsNullOrEmpty(tableName))
                throw new ArgumentNullException("tableName");

            TableName = tableName;
            Fields = new List<SqlUpdateField>();
        }

        public string TableName { get; private set; }
        public List<SqlUpdateField> Fields { get; private set; }

        /// <summary>
        /// The statement also selects the identity of the inserted row.
        /// </summary>
        public bool AddSelectId { get; set; }

        public SqlUpdateField AddField(string field, ValueMode valueMode, object value)
        {
            var item = new SqlUpdateField(field, valueMode, value);
            Fields.Add(item);
            return item;
        }

        public SqlUpdateField AddField(string field, object value)
        {
            var item = new SqlUpdateField(field, value);
            Fields.Add(item);
            return item;
        }

        public SqlUpdateField AddField(string field, string value)
        {
            var item = new SqlUpdateField(field, value);
            Fields.Add(item);
            return item;
        }

        public override string ToString()
        {
            // An INSERT with no columns is not valid SQL, so an empty Fields list fails here
            // rather than in the database.
            if (Fields.Count == 0)
                throw new SqlBuilderException("The Fields list is empty");

            var sb = new StringBuilder();
            sb.Append("INSERT INTO ");
            sb.Append(TableName);
            sb.Append(" (");
            // Columns are written comma-separated, each cut to its bare name by GetColumnName.
            Fields.Join(",", sb, field => GetColumnName(field.Field));
            sb.Append(") VALUES (");
            // Each value is formatted according to its own ValueMode, so the values stay in the
            // same order as the columns above.
            Fields.Join(",", sb, field => SqlHelper.GetFormatedValue(field.ValueMode, field.Value));
            sb.Append(")");
            if (AddSelectId)
                sb.Append(";SELECT SCOPE_IDENTITY()");
            return sb.ToString();
        }

        // The column list names the columns of the table alone: [Table].[Field] -> [Field].
        private static string GetColumnName(string field)
        {
            // Example: "[Users].[Name]" has "].[" at index 6, and Substring(8) gives "[Name]". A
            // name with no "].[" is returned unchanged.
            int index = field.LastIndexOf("].[", StringComparison.Ordinal);
            return index < 0 ? field : field.Substring(index + 2);
        }
    }
}
