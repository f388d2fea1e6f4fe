// Stand-in for Enterprise Library Logging: entries are appended to the file named by the config file's
// <loggingConfiguration fileName="..." /> section (relative to the application's base directory), else to the trace.
using System;
using System.Collections.Generic;
using System.Configuration;
using System.Diagnostics;
using System.IO;
using System.Text;
using Microsoft.Practices.EnterpriseLibrary.Common.Configuration;

namespace Microsoft.Practices.EnterpriseLibrary.Logging
{
    public class LogEntry
    {
        public LogEntry()
        {
            Categories = new List<string>();
            ExtendedProperties = new Dictionary<string, object>();
            TimeStamp = DateTime.UtcNow;
            Severity = TraceEventType.Information;
        }

        public string Message { get; set; }
        public ICollection<string> Categories { get; set; }
        public TraceEventType Severity { get; set; }
        public DateTime TimeStamp { get; set; }
        public IDictionary<string, object> ExtendedProperties { get; set; }

        public override string ToString()
        {
            var sb = new StringBuilder();
            sb.AppendFormat("{0:u} {1} [{2}] {3}", TimeStamp, Severity, string.Join(",", Categories), Message).AppendLine();
            foreach (var pair in ExtendedProperties)
                sb.AppendFormat("    {0} {1}", pair.Key, pair.Value).AppendLine();

            return sb.ToString();
        }
    }

    public static class Logger
    {
        public const string SectionName = "loggingConfiguration";
        private static readonly object sync = new object();

        /// <summary>
        /// Every entry goes to the one file, or to the trace, whatever its categories or severity.
        /// Enterprise Library routes entries by category to its configured listeners and applies
        /// its configured filters.
        /// </summary>
        public static void Write(LogEntry entry)
        {
            var section = ConfigurationManager.GetSection(SectionName) as XmlConfigurationSection;
            string fileName = section == null ? string.Empty : section.Element.GetAttribute("fileName");
            if (fileName.Length == 0)
            {
                Trace.Write(entry.ToString());
                return;
            }

            string path = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, fileName);
            lock (sync)
            {
                Directory.CreateDirectory(Path.GetDirectoryName(path));
                File.AppendAllText(path, entry.ToString());
            }
        }
    }
}
