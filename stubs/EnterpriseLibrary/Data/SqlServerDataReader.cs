// Part of the SQL Server stand-in: a reader over PostgreSQL's that names its columns as the T-SQL wrote them
// (PostgreSQL folds names to lower case; SQL Server keeps the case of the query).
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Text.RegularExpressions;

namespace Microsoft.Practices.EnterpriseLibrary.Data
{
    internal class SqlServerDataReader : DbDataReader
    {
        private static readonly Regex Name = new Regex(@"\[([^\]]+)\]|'([^']+)'|\b([A-Za-z_]\w*)\b");
        private readonly DbDataReader reader;
        private readonly Dictionary<string, string> names;

        public SqlServerDataReader(DbDataReader reader, string tsql)
        {
            this.reader = reader;
            names = NamesOf(tsql);
        }

        /// <summary>
        /// The names of a T-SQL text by their lower-case form, as first written.
        /// </summary>
        public static Dictionary<string, string> NamesOf(string tsql)
        {
            var result = new Dictionary<string, string>();
            foreach (Match m in Name.Matches(tsql ?? string.Empty))
            {
                // The first spelling in the text wins for each name; SQL Server instead names a
                // plain column as its table declares it, and an aliased one as the alias is
                // written.
                string name = m.Groups[1].Success ? m.Groups[1].Value : m.Groups[2].Success ? m.Groups[2].Value : m.Groups[3].Value;
                string key = name.ToLowerInvariant();
                if (!result.ContainsKey(key))
                    result.Add(key, name);
            }
            return result;
        }

        public static string NameOf(Dictionary<string, string> names, string name)
        {
            string written;
            return names.TryGetValue(name, out written) ? written : name;
        }

        /// <summary>
        /// A column whose name does not occur in the text keeps PostgreSQL's lower-case or ?column?
        /// name; SqlDataReader gives an empty string for an unnamed column.
        /// </summary>
        public override string GetName(int ordinal) { return NameOf(names, reader.GetName(ordinal)); }
        public override int GetOrdinal(string name) { return reader.GetOrdinal(name); }
        public override object this[int ordinal] { get { return reader[ordinal]; } }
        public override object this[string name] { get { return reader[name]; } }
        public override int Depth { get { return reader.Depth; } }
        public override int FieldCount { get { return reader.FieldCount; } }
        public override bool HasRows { get { return reader.HasRows; } }
        public override bool IsClosed { get { return reader.IsClosed; } }
        public override int RecordsAffected { get { return reader.RecordsAffected; } }
        public override bool GetBoolean(int ordinal) { return reader.GetBoolean(ordinal); }
        public override byte GetByte(int ordinal) { return reader.GetByte(ordinal); }
        public override long GetBytes(int ordinal, long dataOffset, byte[] buffer, int bufferOffset, int length) { return reader.GetBytes(ordinal, dataOffset, buffer, bufferOffset, length); }
        public override char GetChar(int ordinal) { return reader.GetChar(ordinal); }
        public override long GetChars(int ordinal, long dataOffset, char[] buffer, int bufferOffset, int length) { return reader.GetChars(ordinal, dataOffset, buffer, bufferOffset, length); }
        public override string GetDataTypeName(int ordinal) { return reader.GetDataTypeName(ordinal); }
        public override DateTime GetDateTime(int ordinal) { return reader.GetDateTime(ordinal); }
        public override decimal GetDecimal(int ordinal) { return reader.GetDecimal(ordinal); }
        public override double GetDouble(int ordinal) { return reader.GetDouble(ordinal); }
        public override Type GetFieldType(int ordinal) { return reader.GetFieldType(ordinal); }
        public override float GetFloat(int ordinal) { return reader.GetFloat(ordinal); }
        public override Guid GetGuid(int ordinal) { return reader.GetGuid(ordinal); }
        public override short GetInt16(int ordinal) { return reader.GetInt16(ordinal); }
        public override int GetInt32(int ordinal) { return reader.GetInt32(ordinal); }
        public override long GetInt64(int ordinal) { return reader.GetInt64(ordinal); }
        public override string GetString(int ordinal) { return reader.GetString(ordinal); }
        public override object GetValue(int ordinal) { return reader.GetValue(ordinal); }
        public override int GetValues(object[] values) { return reader.GetValues(values); }
        public override bool IsDBNull(int ordinal) { return reader.IsDBNull(ordinal); }
        public override bool NextResult() { return reader.NextResult(); }
        public override bool Read() { return reader.Read(); }
        public override IEnumerator GetEnumerator() { return new DbEnumerator(this); }
        /// <summary>
        /// The schema table carries PostgreSQL's column names, not GetName's restored spellings;
        /// SqlDataReader's schema names match GetName.
        /// </summary>
        public override DataTable GetSchemaTable() { return reader.GetSchemaTable(); }
        public override void Close() { reader.Close(); }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
                reader.Dispose();
            base.Dispose(disposing);
        }
    }
}
