using System;
using System.Text.RegularExpressions;

namespace EvneNo.Server.Data.SqlBuilder
{
    /// <summary>
    /// The tokens of a stored SQL text (the reports' SQL and titles): {NAME} stands for a value,
    /// {NAME} .. {/NAME} marks a range of the text. Names are compared ignoring case.
    /// </summary>
    public class SqlTokenizer
    {
        private const string TokenFormat = "{{{0}}}";
        private const string RangeEndFormat = "{{/{0}}}";

        public SqlTokenizer(string sql, string rangeToken)
        {
            if (string.IsNullOrEmpty(sql))
                throw new ArgumentException("sql is null or empty.", "sql");
            if (string.IsNullOrEmpty(rangeToken))
                throw new ArgumentException("rangeToken is null or empty.", "rangeToken");

            Sql = sql;
            RangeToken = rangeToken;
            MainSql = GetRange(sql, rangeToken) ?? sql;
        }

        public string Sql { get; private set; }
        public string RangeToken { get; private set; }

        /// <summary>
        /// The SQL in the range, or all of it when it has no range.
        /// </summary>
        public string MainSql { get; private set; }

        /// <summary>
        /// The SQL with the main SQL, as the select builds it (or as it is when none is given), in its place.
        /// </summary>
        public ISqlClause MergeSql(SqlSelect mainSql)
        {
            string main = mainSql == null ? MainSql : mainSql.ToString();
            return new SqlSimpleClause(HasRangeToken(Sql, RangeToken) ? ReplaceRange(Sql, RangeToken, main) : main);
        }

        public static bool HasToken(string text, string token)
        {
            return IndexOf(text, string.Format(TokenFormat, token), 0) >= 0;
        }

        public static string Replace(string text, string token, string value)
        {
            if (text == null)
                return null;

            return Regex.Replace(text, Regex.Escape(string.Format(TokenFormat, token)), match => value ?? string.Empty, RegexOptions.IgnoreCase);
        }

        public static bool HasRangeToken(string text, string token)
        {
            int start, end;
            return FindRange(text, token, out start, out end);
        }

        /// <summary>
        /// The text in the range, or null when there is no range.
        /// </summary>
        public static string GetRange(string text, string token)
        {
            int start, end;
            if (!FindRange(text, token, out start, out end))
                return null;

            start += string.Format(TokenFormat, token).Length;
            return text.Substring(start, end - start);
        }

        /// <summary>
        /// The text with the range, its tokens included, replaced by the value.
        /// </summary>
        public static string ReplaceRange(string text, string token, string value)
        {
            int start, end;
            if (!FindRange(text, token, out start, out end))
                return text;

            return text.Substring(0, start) + value + text.Substring(end + string.Format(RangeEndFormat, token).Length);
        }

        private static bool FindRange(string text, string token, out int start, out int end)
        {
            end = -1;
            start = IndexOf(text, string.Format(TokenFormat, token), 0);
            if (start >= 0)
                end = IndexOf(text, string.Format(RangeEndFormat, token), start);
            return end >= 0;
        }

        private static int IndexOf(string text, string value, int startIndex)
        {
            return text == null ? -1 : text.IndexOf(value, startIndex, StringComparison.OrdinalIgnoreCase);
        }
    }
}
