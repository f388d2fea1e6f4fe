/*
 * Splits one SELECT statement into its six top-level clauses by scanning it character by
 * character. It tracks quoted strings, parenthesis depth and "--" comments, so that keywords
 * inside strings or subqueries do not end a clause. Text goes into one StringBuilder per
 * SqlClause, and the indexer returns it trimmed. After parsing, ParseMainTable scans the FROM text
 * again up to the first join keyword to get the main table and its alias.
 */
using System;
using System.Linq;
using System.IO;
using System.Text;

namespace EvneNo.Server.Data.SqlBuilder {
    public class SqlParser {
        /// <summary>
        /// Append keeps the character, NoAppend drops it, and Abort ends the scan of the current
        /// line only.
        /// </summary>
        protected enum ProcessBodyResult { Append, NoAppend, Abort }
        /// <summary>
        /// Keeps the current line and position so that IsToken can look ahead from the character
        /// being processed, and can move the position past a matched keyword.
        /// </summary>
        protected class InternalParser {
            private string line;
            private int count;
            private int pos;

            public StringBuilder CurrentClause { get; set; }

            public void Parse(StringReader reader, Func<char, ProcessBodyResult> processBody) {
                if (CurrentClause == null)
                    CurrentClause = new StringBuilder();
                if (reader == null)
                    throw new ArgumentNullException("reader", "reader is null.");
                if (processBody == null)
                    throw new ArgumentNullException("processBody", "processBody is null.");
                // Only characters at depth zero, outside strings, and not starting a "--" comment
                // are passed to processBody. Quotes and parentheses are always appended and never
                // reach it, and a "--" outside a string drops the rest of its line.
                int brackets = 0; // Es para robocar los parentesis
                bool inString = false; // Flag para el string del SQL
                char actualChar;
                line = null;
                count = pos = 0;
                while ((line = reader.ReadLine()) != null) {
                    // ReadLine strips line breaks, so lines are joined with a single space.
                    if (CurrentClause.Length > 0)
                        CurrentClause.Append(" ");
                    count = line.Length;
                    pos = 0;
                    while (pos < line.Length) {
                        actualChar = line[pos];
                        bool append = true;
                        // Inside a string, '' is an escaped quote: the first quote is appended
                        // here and the second by the normal append below, so 'it''s' stays in
                        // string mode.
                        if (inString) {
                            if (actualChar == '\'')
                                if (pos < (count - 1) && line[pos + 1] == '\'') {
                                    CurrentClause.Append(actualChar);
                                    pos++;
                                } else
                                    inString = false;
                        } else if (actualChar == '\'')
                            inString = true;
                        else if (actualChar == '(')
                            brackets++;
                        else if (actualChar == ')') {
                            brackets--;
                            if (brackets < 0)
                                throw new SqlParserException("An unmatched closing bracket was found.");
                        } else if (IsToken("--", false)) // Eliminar comentarios
                            break;
                        else if (brackets == 0) {
                            ProcessBodyResult rslt = processBody(actualChar);
                            // After a separated keyword matches, IsToken has already moved pos
                            // past it, so NoAppend drops the keyword's first letter and the
                            // increment below skips the whitespace after it.
                            if (rslt == ProcessBodyResult.NoAppend)
                                append = false;
                            else if (rslt == ProcessBodyResult.Abort)
                                break;
                        }
                        if (append) CurrentClause.Append(actualChar);
                        pos++;
                    }
                }
                // After the last line, unbalanced parentheses or an unclosed string throw
                // SqlParserException.
                if (brackets != 0)
                    throw new SqlParserException("Brackets in the SQL statement do not match.");
                if (inString)
                    throw new SqlParserException("Strings in the SQL statement are not composed correctly.");
            }

            public bool IsToken(string token) {
                return IsToken(token, true);
            }

            /// <summary>
            /// Matches case-insensitively at pos. When the token must be separated, the character
            /// before it may not be a letter, digit or underscore, and the character after it must
            /// be whitespace or the end of the line. So "from" matches in "a from t" but not in
            /// "fromdate", and "group by" needs exactly one space between its words.
            /// </summary>
            protected bool IsToken(string token, bool separated) {
                bool matchs = (string.Compare(token, 0, line, pos, token.Length, true) == 0);
                if (matchs) {
                    if (separated) {
                        if (pos > 0 && (char.IsLetterOrDigit(line[pos - 1]) || line[pos - 1] == '_'))
                            return false;
                        int newpos = pos + token.Length;
                        if (newpos == count || char.IsWhiteSpace(line[newpos])) // Separador
                        {
                            pos = newpos;
                            return true;
                        }
                    } else
                        return true;
                }
                return false;
            }
        }

        private static readonly string[] ClauseKeywords;
        private static readonly string[] JoinKeywords;
        private const SqlClause LastClause = SqlClause.OrderBy;

        /// <summary>
        /// Clauses are indexed by (int)SqlClause, so this table must hold one keyword per distinct
        /// enum value, in enum order.
        /// </summary>
        static SqlParser() {
            ClauseKeywords = new string[] { "select", "from", "where", "group by", "having", "order by" };
            JoinKeywords = new string[] { "join", "inner join", "left outer join", "left join", "right outer join", "right join", "full outer join", "full join", "union join", "cross join" };
            if (ClauseKeywords.Length != Enum.GetValues(typeof(SqlClause)).Cast<SqlClause>().Distinct().Count())
                throw new ApplicationException("The number of clauses is incorrect.");
        }

        public SqlParser() { }

        public SqlParser(string sql) {
            Parse(sql);
        }

        /// <summary>
        /// Indexed by (int)SqlClause.
        /// </summary>
        private StringBuilder[] clauses = new StringBuilder[ClauseKeywords.Length];

        public StringsPair MainTable { get; private set; }

        /// <summary>
        /// An unset clause reads as an empty string. The setter replaces the clause text entirely.
        /// </summary>
        public string this[SqlClause clause] {
            get {
                if (!clause.IsDefined())
                    throw new ArgumentOutOfRangeException("clause");
                StringBuilder sb = clauses[(int)clause];
                return sb == null ? string.Empty : sb.ToString().Trim();
            }
            set {
                if (!clause.IsDefined())
                    throw new ArgumentOutOfRangeException("clause");
                clauses[(int)clause] = new StringBuilder(value);
            }
        }

        /// <summary>
        /// Every clause is reset before parsing, so a reused parser keeps no earlier text.
        /// </summary>
        public void Parse(string sql) {
            if (string.IsNullOrEmpty(sql))
                throw new ArgumentException("sql is null or empty.", "sql");
            for (int i = 0; i < ClauseKeywords.Length; i++)
                clauses[i] = new StringBuilder();
            foreach (StringBuilder sb in clauses)
                sb.Length = 0;
            // clauseToSearch is the next clause allowed to start. For SELECT and FROM, only that
            // keyword is tried. From WHERE on, every keyword up to ORDER BY is tried, so optional
            // clauses can be skipped but the scan never goes back. For example, after FROM, "order
            // by" may follow directly, but after WHERE, "from" is no longer searched.
            SqlClause clauseToSearch = SqlClause.Select;
            using (StringReader reader = new StringReader(sql.Trim())) {
                InternalParser prsr = new InternalParser();
                prsr.Parse(reader, c => {
                    ProcessBodyResult rslt = ProcessBodyResult.Append;
                    if (char.IsWhiteSpace(c))
                        return rslt;
                    if (clauseToSearch <= SqlClause.OrderBy) {
                        SqlClause upTo = clauseToSearch <= SqlClause.From ? clauseToSearch : SqlClause.OrderBy;
                        for (SqlClause cl = clauseToSearch; cl <= upTo; cl++)
                            if (prsr.IsToken(ClauseKeywords[(int)cl])) {
                                prsr.CurrentClause = clauses[(int)cl];
                                clauseToSearch = cl + 1;
                                rslt = ProcessBodyResult.NoAppend;
                                break;
                            }
                        // The first top-level, non-whitespace character must begin "select", or
                        // the parse stops here.
                        if (clauseToSearch <= SqlClause.Select)
                            throw new SqlParserException("The SELECT clause was not found at the beginning of the SQL statement.");
                    }
                    return rslt;
                });
            }
            // SELECT and FROM are both required, and the message names whichever one is empty.
            foreach (SqlClause cl in new SqlClause[] { SqlClause.Select, SqlClause.From })
                if (this[cl].Length == 0)
                    throw new SqlParserException(string.Format("The {0} clause was not properly built.", ClauseKeywords[(int)cl].ToUpper()));
            if (this[SqlClause.Select].Length == 0 || this[SqlClause.From].Length == 0)
                throw new SqlParserException("The SELECT FROM clause was not found in the SQL statement.");
            ParseMainTable();
        }

        /// <summary>
        /// Only top-level characters outside strings and parentheses reach the callback, so only
        /// those are collected. Scanning stops at the first join keyword on the line.
        /// </summary>
        protected void ParseMainTable() {
            StringBuilder extracted = new StringBuilder();
            using (var reader = new StringReader(this[SqlClause.From])) {
                InternalParser prsr = new InternalParser();
                prsr.Parse(reader, c => {
                    if (!char.IsWhiteSpace(c)) {
                        for (int i = 0; i < JoinKeywords.Length; i++)
                            if (prsr.IsToken(JoinKeywords[i]))
                                return ProcessBodyResult.Abort;
                    }
                    extracted.Append(c);
                    return ProcessBodyResult.Append;
                });
            }
            // "dbo.Users u" gives (dbo.Users, u), "Users AS u" gives (Users, u), "AS u" gives (u,
            // u), and "Users" gives (Users, Users). More than three words, as in "a x, b y",
            // throws.
            string[] parts = extracted.ToString().Trim().Split(new char[] { ' ' }, StringSplitOptions.RemoveEmptyEntries);
            if (parts == null || parts.Length == 0 || parts.Length > 3)
                throw new SqlParserException("The FROM clause was not properly parsed.");
            if (parts.Length == 3) {
                if (string.Compare(parts[1], "as", true) != 0)
                    throw new SqlParserException("The AS keyword was expected, but not found in the FROM clause.");
                MainTable = new StringsPair(parts[0], parts[2]);
            } else if (parts.Length == 2) {
                if (string.Compare(parts[0], "as", true) == 0)
                    MainTable = new StringsPair(parts[1], parts[1]);
                else
                    MainTable = new StringsPair(parts[0], parts[1]);
            } else
                MainTable = new StringsPair(parts[0], parts[0]);
        }
    }
}
