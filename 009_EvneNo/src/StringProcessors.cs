using System;

namespace EvneNo
{
    /// <summary>
    /// A set of pre configured delegates to process strings for display or database storage.
    /// </summary>
    public static class StringProcessors
    {
        /// <summary>
        /// Escapes the string as appropriate for HTML output.
        /// </summary>
        public static readonly Func<string, string> EscapeForHtml = data => data.Replace("&", "&amp;").Replace("'", "&apos;").Replace("\"", "&quot;").Replace(">", "&gt;").Replace("<", "&lt;");



        /// <summary>
        /// Changes all forward slashes to back slashes.
        /// </summary>
        public static readonly Func<string, string> ChangeSlash = data => data.Replace('/', '\\');

         /// <summary>
        /// Escapes (by duplication) a string that contains single-quotes for use in sql passed through Ext.NET::DataAccessManager/SqlStore/GridPanel/others.
        /// </summary>
        public static readonly Func<string, string> EscapeForSql = data => data.Replace("'", "''");
       
        /// <summary>
        /// quotes a csv column
        /// </summary>
        public static readonly Func<string, string> Quoter = data => "\"" + data.Replace("\"", "\"\"") + "\"";

         /// <summary>
        /// Escapes single quotes with a backslash.
        /// </summary>
        public static readonly Func<string, string> EscapeSingleQuotes = data => data.Replace("'", "\\'");




    }
}
