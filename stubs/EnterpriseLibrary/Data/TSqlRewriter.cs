// Part of the SQL Server stand-in: rewrites the T-SQL constructs that the product emits into PostgreSQL.
// String literals are set aside first and put back unchanged; everything else is rewritten rule by rule:
//   [Name] -> "name" (lower case: the schema's identifiers are lower-case), dbo. / [dbo]. -> dropped,
//   N'..' -> '..', AS 'alias' -> AS "alias", 0x0A0B -> '\x0A0B'::bytea, SET DEADLOCK_PRIORITY n -> dropped,
//   SCOPE_IDENTITY() -> lastval(), CONVERT(VARBINARY(MAX)|NVARCHAR(MAX), x) -> CAST(x AS bytea|text),
//   SELECT TOP n .. -> SELECT .. LIMIT n, OUTER APPLY x a -> LEFT JOIN LATERAL x a ON TRUE,
//   CROSS APPLY -> CROSS JOIN LATERAL, DELETE t FROM t JOIN .. -> DELETE FROM t WHERE ctid IN (SELECT t.ctid FROM t JOIN ..),
//   UPDATE t SET t.c=.. -> UPDATE t SET c=.. (PostgreSQL takes no table name on an assigned column),
//   LIKE 'pattern' -> LIKE 'pattern' ESCAPE '' (a backslash, as in Windows paths, is no escape in T-SQL).
using System.Collections.Generic;
using System.Text;
using System.Text.RegularExpressions;

namespace Microsoft.Practices.EnterpriseLibrary.Data
{
    public static class TSqlRewriter
    {
        private const char LiteralStart = '\u0001';
        private const char LiteralEnd = '\u0002';

        private static readonly Regex DboPrefix = new Regex(@"(?<![\w\].""])(\[dbo\]|dbo)\.", RegexOptions.IgnoreCase);
        private static readonly Regex BracketName = new Regex(@"\[([^\]]*)\]");
        private static readonly Regex BinaryLiteral = new Regex(@"(?<!\w)0x([0-9A-Fa-f]*)");
        private static readonly Regex DeadlockPriority = new Regex(@"\bSET\s+DEADLOCK_PRIORITY\s+[-\w]+\s*;?", RegexOptions.IgnoreCase);
        private static readonly Regex ScopeIdentity = new Regex(@"\bSCOPE_IDENTITY\s*\(\s*\)", RegexOptions.IgnoreCase);
        private static readonly Regex ConvertCall = new Regex(@"\bCONVERT\s*\(\s*(VARBINARY|N?VARCHAR)\s*\(\s*MAX\s*\)\s*,", RegexOptions.IgnoreCase);
        private static readonly Regex Top = new Regex(@"\bSELECT\s+TOP\s+(\d+)\s+", RegexOptions.IgnoreCase);
        private static readonly Regex Apply = new Regex(@"\b(OUTER|CROSS)\s+APPLY\s+", RegexOptions.IgnoreCase);
        private static readonly Regex JoinedDelete = new Regex(@"^\s*DELETE\s+(""[^""]*""|\w+)\s+FROM\s+\1\s+(.*)$", RegexOptions.IgnoreCase | RegexOptions.Singleline);
        private static readonly Regex UpdatedTable = new Regex(@"^\s*UPDATE\s+(""[^""]*""|\w+)\s+SET\s", RegexOptions.IgnoreCase);
        private static readonly Regex LikeLiteral = new Regex(@"\bLIKE\s+(" + LiteralStart + @"\d+" + LiteralEnd + ")", RegexOptions.IgnoreCase);
        private static readonly Regex Masked = new Regex(LiteralStart + @"(\d+)" + LiteralEnd);

        public static string ToPostgreSql(string sql)
        {
            if (string.IsNullOrEmpty(sql))
                return sql;

            var literals = new List<string>();
            string text = MaskLiterals(sql, literals);
            text = DboPrefix.Replace(text, string.Empty);
            text = BracketName.Replace(text, m => "\"" + m.Groups[1].Value.ToLowerInvariant() + "\"");
            text = BinaryLiteral.Replace(text, m => "'\\x" + m.Groups[1].Value + "'::bytea");
            text = DeadlockPriority.Replace(text, string.Empty);
            text = ScopeIdentity.Replace(text, "lastval()");
            text = RewriteConvert(text);
            text = RewriteTop(text);
            text = RewriteApply(text);
            text = JoinedDelete.Replace(text, "DELETE FROM $1 WHERE ctid IN (SELECT $1.ctid FROM $1 $2)");
            text = RewriteUpdateSet(text);
            text = LikeLiteral.Replace(text, "LIKE $1 ESCAPE ''");
            return Masked.Replace(text, m => literals[int.Parse(m.Groups[1].Value)]);
        }

        /// <summary>
        /// Sets the string literals aside (N prefix dropped; a literal after AS becomes a quoted alias)
        /// and keeps bracketed names whole, so that no rule sees inside them.
        /// </summary>
        private static string MaskLiterals(string sql, List<string> literals)
        {
            var sb = new StringBuilder();
            for (int i = 0; i < sql.Length; i++)
            {
                char c = sql[i];
                if (c == '[')
                {
                    int close = sql.IndexOf(']', i);
                    if (close < 0)
                        close = sql.Length - 1;
                    sb.Append(sql, i, close - i + 1);
                    i = close;
                }
                else if (c == '\'')
                {
                    int end = i + 1;
                    while (end < sql.Length && (sql[end] != '\'' || (end + 1 < sql.Length && sql[end + 1] == '\'')))
                        end += sql[end] == '\'' ? 2 : 1;
                    string literal = sql.Substring(i, System.Math.Min(end, sql.Length - 1) - i + 1);
                    int length = sb.Length;
                    if (length > 0 && char.ToUpperInvariant(sb[length - 1]) == 'N' && (length == 1 || !IsNameChar(sb[length - 2])))
                        sb.Length = length - 1;
                    if (EndsWithAs(sb))
                        sb.Append('"').Append(literal.Substring(1, literal.Length - 2).Replace("''", "'")).Append('"');
                    else
                    {
                        sb.Append(LiteralStart).Append(literals.Count).Append(LiteralEnd);
                        literals.Add(literal);
                    }
                    i = end;
                }
                else
                    sb.Append(c);
            }
            return sb.ToString();
        }

        private static bool EndsWithAs(StringBuilder sb)
        {
            int i = sb.Length - 1;
            while (i >= 0 && char.IsWhiteSpace(sb[i]))
                i--;
            return i >= 1 && char.ToUpperInvariant(sb[i]) == 'S' && char.ToUpperInvariant(sb[i - 1]) == 'A' && (i == 1 || !IsNameChar(sb[i - 2]));
        }

        private static bool IsNameChar(char c)
        {
            return char.IsLetterOrDigit(c) || c == '_' || c == '@' || c == '#' || c == '$';
        }

        /// <summary>
        /// Index of the parenthesis that closes the level the text is at, at <paramref name="start"/>
        /// (or of a ';' on that level, or the text's end).
        /// </summary>
        private static int EndOfLevel(string text, int start)
        {
            int depth = 0;
            for (int i = start; i < text.Length; i++)
            {
                if (text[i] == '(')
                    depth++;
                else if (text[i] == ')' && depth-- == 0)
                    return i;
                else if (text[i] == ';' && depth == 0)
                    return i;
            }
            return text.Length;
        }

        private static string RewriteConvert(string text)
        {
            for (Match m = ConvertCall.Match(text); m.Success; m = ConvertCall.Match(text))
            {
                int close = EndOfLevel(text, m.Index + m.Length);
                string type = m.Groups[1].Value.ToUpperInvariant() == "VARBINARY" ? "bytea" : "text";
                text = text.Substring(0, m.Index) + "CAST(" + text.Substring(m.Index + m.Length, close - m.Index - m.Length).Trim()
                    + " AS " + type + ")" + text.Substring(System.Math.Min(close + 1, text.Length));
            }
            return text;
        }

        private static string RewriteTop(string text)
        {
            for (Match m = Top.Match(text); m.Success; m = Top.Match(text))
            {
                int end = EndOfLevel(text, m.Index + m.Length);
                text = text.Substring(0, m.Index) + "SELECT " + text.Substring(m.Index + m.Length, end - m.Index - m.Length).TrimEnd()
                    + " LIMIT " + m.Groups[1].Value + text.Substring(end);
            }
            return text;
        }

        /// <summary>
        /// OUTER APPLY source alias -> LEFT JOIN LATERAL source alias ON TRUE; the source is a parenthesized
        /// query or a function call.
        /// </summary>
        private static string RewriteApply(string text)
        {
            for (Match m = Apply.Match(text); m.Success; m = Apply.Match(text))
            {
                bool outer = m.Groups[1].Value.ToUpperInvariant() == "OUTER";
                int i = m.Index + m.Length;
                while (i < text.Length && (IsNameChar(text[i]) || text[i] == '.' || text[i] == '"'))
                    i++;
                i = SkipSpaces(text, i);
                if (i < text.Length && text[i] == '(')
                    i = EndOfLevel(text, i + 1) + 1;
                i = SkipSpaces(text, i);
                if (string.Compare(text, i, "AS ", 0, 3, true) == 0)
                    i = SkipSpaces(text, i + 3);
                while (i < text.Length && (IsNameChar(text[i]) || text[i] == '"'))
                    i++;
                text = text.Substring(0, m.Index) + (outer ? "LEFT JOIN LATERAL " : "CROSS JOIN LATERAL ")
                    + text.Substring(m.Index + m.Length, i - m.Index - m.Length) + (outer ? " ON TRUE" : string.Empty) + text.Substring(i);
            }
            return text;
        }

        /// <summary>
        /// Drops the table name from the columns that an UPDATE assigns (after SET or a comma).
        /// </summary>
        private static string RewriteUpdateSet(string text)
        {
            Match m = UpdatedTable.Match(text);
            if (!m.Success)
                return text;

            var assigned = new Regex(@"(\bSET\s+|,\s*)" + Regex.Escape(m.Groups[1].Value) + @"\.(""[^""]*""|\w+)\s*=", RegexOptions.IgnoreCase);
            return assigned.Replace(text, "$1$2=");
        }

        private static int SkipSpaces(string text, int i)
        {
            while (i < text.Length && char.IsWhiteSpace(text[i]))
                i++;
            return i;
        }
    }
}
