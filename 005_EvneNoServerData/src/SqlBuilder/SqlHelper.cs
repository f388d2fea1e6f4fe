using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Data.SqlClient;

namespace EvneNo.Server.Data.SqlBuilder {
    public static class SqlHelper {
        public const string Null = "NULL";
        private const string QuotesStringFormat = "'{0}'";
        private const string UnicodeStringFormat = "N'{0}'";

        public static string GetSafeName(string name) {
            return string.Format("[{0}]", name);
        }

        public static string GetFieldName(string tableName, string fieldName) {
            return string.Format("{0}.{1}", GetSafeName(tableName), GetSafeName(fieldName));
        }

        public static string GetValue(string value) {
            return GetValue(value, ValueMode.UnicodeString);
        }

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

        public static string GetDateString(DateTime date) {
            return date.ToString("yyyyMMdd");
        }

        public static string GetDateFullString(DateTime date) {
            return date.ToString("yyyy-MM-dd HH:mm:ss.fff");
        }

        internal static string GetEncryptConvert(string value) {
            return string.Format("CONVERT(VARBINARY(MAX), EncryptByPassPhrase({0}, {1}))", GetValue(DataHelper.SqlServerPassPhrase), GetValue(value));
        }

        public static string GetXmlForValues<T>(IEnumerable<T> values) {
            StringBuilder sb = new StringBuilder();
            sb.Append("<list>");
            foreach (T value in values)
                sb.AppendFormat("<item>{0}</item>", value.ToString());
            sb.Append("</list>");
            return sb.ToString();
        }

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
