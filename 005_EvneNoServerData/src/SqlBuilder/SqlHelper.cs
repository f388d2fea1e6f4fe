/*
 * Builds pieces of SQL text: bracketed identifiers, literals formatted by ValueMode, date strings,
 * passphrase encryption expressions, an XML list of values, a delete of the top rows of a select,
 * a deadlock-priority clause, and a check of SqlException error numbers. GetFormatedValue chooses
 * first by mode and then by runtime type, and hands quoting to GetValue, which escapes text
 * through StringProcessors.EscapeForSql before quoting it.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text;
using System.Data.SqlClient;

namespace EvneNo.Server.Data.SqlBuilder {
    public static class SqlHelper {
        public const string Null = "NULL";
        private const string QuotesStringFormat = "'{0}'";
        private const string UnicodeStringFormat = "N'{0}'";

        /// <summary>
        /// The name is wrapped as given; for example "Order" becomes "[Order]".
        /// </summary>
        public static string GetSafeName(string name) {
            return string.Format("[{0}]", name);
        }

        /// <summary>
        /// For example ("Users", "Id") gives "[Users].[Id]".
        /// </summary>
        public static string GetFieldName(string tableName, string fieldName) {
            return string.Format("{0}.{1}", GetSafeName(tableName), GetSafeName(fieldName));
        }

        public static string GetValue(string value) {
            return GetValue(value, ValueMode.UnicodeString);
        }

        /// <summary>
        /// Null gives NULL in every mode. BestType writes a byte array as a hex literal, so {0x0A,
        /// 0xFF} becomes "0x0AFF", and writes other values by ToString without quotes. Every other
        /// mode quotes the escaped ToString text: N'...' for UnicodeString and '...' otherwise.
        /// </summary>
        public static string GetValue(object value, ValueMode mode) {
            if (value == null)
                return Null;
            if (mode == ValueMode.BestType) {
                byte[] data = value as byte[];
                if (data != null) {
                    StringBuilder sb = new StringBuilder();
                    sb.Append("0x");
                    foreach (byte @byte in data)
                        sb.Append(string.Format("{0:X2}", @byte));
                    return sb.ToString();
                } else
                    return value.ToString();
            } else
                return string.Format(mode == ValueMode.UnicodeString ? UnicodeStringFormat : QuotesStringFormat, StringProcessors.EscapeForSql(value.ToString()));
        }

        /// <summary>
        /// The value as the SQL takes it in the mode: text quoted in the quoting modes (and in Default),
        /// as it is in the others; other values by their type; a list as its values separated by commas.
        /// </summary>
        public static string GetFormatedValue(ValueMode mode, object value) {
            // DBNull is treated like null here.
            if (value == null || value is DBNull)
                return Null;
            switch (mode) {
                case ValueMode.String:
                case ValueMode.UnicodeString:
                case ValueMode.BestType:
                    return GetValue(value, mode);
            }
            // Default quotes a string as Unicode, while modes such as Raw insert it as it is,
            // without quotes.
            if (value is string)
                return mode == ValueMode.Default ? GetValue(value, ValueMode.UnicodeString) : (string)value;
            if (value is byte[])
                return GetValue(value, ValueMode.BestType);
            if (value is bool)
                return (bool)value ? "1" : "0";
            // Uses the invariant culture with milliseconds and writes the result as a plain quoted
            // literal.
            if (value is DateTime)
                return GetValue(((DateTime)value).ToString("yyyy-MM-dd HH:mm:ss.fff", CultureInfo.InvariantCulture), ValueMode.String);
            if (value is Guid)
                return GetValue(value, ValueMode.String);
            // An enum is written as its underlying number; for example, a member with value 3
            // gives "3".
            if (value is Enum)
                return Convert.ToInt64(value).ToString(CultureInfo.InvariantCulture);
            // Strings were handled above, so they are never split into characters here. Each item
            // is formatted with the same mode; for example, the ints {1,2,3} in Raw give "1,2,3".
            if (value is IEnumerable)
                return ((IEnumerable)value).Cast<object>().Join(",", item => GetFormatedValue(mode, item));
            // The invariant culture keeps the decimal separator as "." whatever the current
            // culture is.
            return Convert.ToString(value, CultureInfo.InvariantCulture);
        }

        /// <summary>
        /// No culture is passed here, unlike in GetFormatedValue, so the current culture's calendar
        /// applies.
        /// </summary>
        public static string GetDateString(DateTime date) {
            return date.ToString("yyyyMMdd");
        }

        public static string GetDateFullString(DateTime date) {
            return date.ToString("yyyy-MM-dd HH:mm:ss.fff");
        }

        /// <summary>
        /// The passphrase and the value both become N'...' literals through GetValue, and the
        /// encrypted result is converted to VARBINARY(MAX).
        /// </summary>
        internal static string GetEncryptConvert(string value) {
            return string.Format("CONVERT(VARBINARY(MAX), EncryptByPassPhrase({0}, {1}))", GetValue(DataHelper.SqlServerPassPhrase), GetValue(value));
        }

        /// <summary>
        /// field is inserted unquoted because it is a column expression, and the decrypted bytes
        /// are read back as NVARCHAR(MAX).
        /// </summary>
        internal static string GetDecryptConvert(string field) {
            return string.Format("CONVERT(NVARCHAR(MAX), DecryptByPassPhrase({0}, {1}))", GetValue(DataHelper.SqlServerPassPhrase), field);
        }

        /// <summary>
        /// Each value is written through ToString inside an item element; for example {1,2} gives
        /// "&lt;list&gt;&lt;item&gt;1&lt;/item&gt;&lt;item&gt;2&lt;/item&gt;&lt;/list&gt;".
        /// </summary>
        public static string GetXmlForValues<T>(IEnumerable<T> values) {
            StringBuilder sb = new StringBuilder();
            sb.Append("<list>");
            foreach (T value in values)
                sb.AppendFormat("<item>{0}</item>", value.ToString());
            sb.Append("</list>");
            return sb.ToString();
        }

        /// <summary>
        /// Sets Top on the select passed in, then joins the target table to that select as a
        /// derived table aliased DeletedRows on the id column. Only rows whose id appears among
        /// those top rows are deleted.
        /// </summary>
        public static SqlDelete CreateDeleteTopRowsSql(SqlSelect sql, uint top, DbTable tableToDelete, string id) {
            const string DeletedRowsAlias = "DeletedRows";
            sql.Top = top;
            var sd = new SqlDelete(tableToDelete);
            sd.Joins.Add(new SqlJoin(string.Format("({0}) {1}", sql.ToString(), DeletedRowsAlias), GetFieldName(tableToDelete.RawTableName, id), GetFieldName(DeletedRowsAlias, id)));
            return sd;
        }

        public static ISqlClause GetDeadLockPriority(int priority) {
            return new SqlSimpleClause(string.Format("SET DEADLOCK_PRIORITY {0}", priority));
        }

        /// <summary>
        /// Returns true when any error in the exception has the given number, and false when Errors
        /// is null.
        /// </summary>
        public static bool HasError(this SqlException ex, SqlErrorCode code) {
            if (ex.Errors == null)
                return false;
            foreach (SqlError err in ex.Errors)
                if (err.Number == (int)code)
                    return true;
            return false;
        }
    }
}
