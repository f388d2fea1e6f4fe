/*
 * Builds UPDATE statement text: the table name, then the Fields joined by commas after SET, then
 * the inherited Where appended in its string form. Example: table T with fields a and b gives
 * UPDATE T SET a=...,b=... followed by the Where text.
 */
using System;
using System.Collections.Generic;
using System.Text;

namespace EvneNo.Server.Data.SqlBuilder
{
	public class SqlUpdate : SqlClauseWithWhere
	{
		public SqlUpdate(DbTable table)
			:this(table.TableName)
		{
		}
		
		public SqlUpdate(string tableName)
		{
			// Null or empty names throw here and in the setter, so ToString can count on a table
			// name.
			if (string.IsNullOrEmpty(tableName))
			{
				throw new ArgumentNullException("tableName");
			}

			TableName = tableName;
			Fields = new List<SqlUpdateField>();
		}

		public string TableName
		{
			get { return tableName; }
			set
			{
				if (string.IsNullOrEmpty(value))
				{
					throw new ArgumentNullException("value");
				}

				tableName = value;
			}
		}




		public List<SqlUpdateField> Fields { get; private set; }

		public SqlUpdateField AddField(string field, ValueMode valueMode, object value)
		{
			var item = new SqlUpdateField(field, valueMode, value);
			Fields.Add(item);
			return item;
		}

		/// <summary>
		/// Overload choice follows the argument's compile-time type: a string lands on the string
		/// overload in Value mode, while a string typed as object lands here and is used Raw.
		/// </summary>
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
			// An empty field list throws instead of producing SET with nothing after it.
			if (Fields.Count == 0)
			{
				throw new SqlBuilderException("The Fields list is empty");
			}

			var sb = new StringBuilder();
			sb.Append("UPDATE ");

			sb.Append(tableName);

			sb.Append(" SET ");
			Fields.Join<SqlUpdateField>(",", sb);

			sb.Append(Where);

			return sb.ToString();
		}

		private string tableName;
	}
}
