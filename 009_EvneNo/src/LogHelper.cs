/*
 * Writes Enterprise Library log entries tagged with one category and carrying a dictionary of
 * context values held by the instance. A caller fills Context directly, through the constructor
 * callback or with AddExceptionContext, then calls LogError, and each entry takes the context as
 * it is at that moment.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using Microsoft.Practices.EnterpriseLibrary.Logging;

namespace EvneNo
{
    /// <summary>
    /// Writes log entries of a category with a context of named values.
    /// </summary>
    public class LogHelper
    {
        public const string InternalCategory = "Internal";
        public const string GeneralCategory = "General";

        public static LogHelper CreateInternalLog()
        {
            return new LogHelper(InternalCategory);
        }

        public static LogHelper CreateGeneralLog()
        {
            return new LogHelper(GeneralCategory);
        }

        public LogHelper(string category)
        {
            Category = category;
            Context = new Dictionary<string, object>();
        }

        public LogHelper(string category, Action<IDictionary<string, object>> fillContext)
            : this(category)
        {
            // The callback runs after the chained constructor has created Context, so it can add
            // to it.
            fillContext(Context);
        }

        public string Category { get; private set; }

        /// <summary>
        /// Values written with each entry.
        /// </summary>
        public IDictionary<string, object> Context { get; private set; }

        public void AddExceptionContext(Exception ex)
        {
            // Replaces any earlier "Exception" value with the full text of this exception, stack
            // trace included.
            Context["Exception"] = ex.ToString();
        }

        public void LogError(string message)
        {
            var entry = new LogEntry { Message = message, Severity = TraceEventType.Error };
            entry.Categories.Add(Category);
            // Context is copied into the entry at each call, so later changes to Context reach
            // only later entries.
            foreach (var pair in Context)
                entry.ExtendedProperties[pair.Key] = pair.Value;

            Logger.Write(entry);
        }
    }
}
