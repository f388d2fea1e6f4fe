// Stand-in for Enterprise Library Exception Handling: policies from the config file's <exceptionHandling> section:
// <exceptionPolicies><add name="policy"><exceptionTypes><add type="Exception type" postHandlingAction="None|NotifyRethrow|ThrowNewException">
//   <exceptionHandlers><add kind="Logging" logCategory="General" /> <add kind="Replace|Wrap" exceptionMessage="..." exceptionType="type" /></exceptionHandlers>
// </add></exceptionTypes></add></exceptionPolicies>
using System;
using System.Configuration;
using System.Diagnostics;
using System.Xml;
using Microsoft.Practices.EnterpriseLibrary.Common.Configuration;
using Microsoft.Practices.EnterpriseLibrary.Logging;

namespace Microsoft.Practices.EnterpriseLibrary.ExceptionHandling
{
    public class ExceptionHandlingException : Exception
    {
        public ExceptionHandlingException(string message)
            : base(message)
        {
        }
    }

    public static class ExceptionPolicy
    {
        public const string SectionName = "exceptionHandling";

        /// <summary>
        /// Handles the exception by the named policy; returns whether the caller should rethrow.
        /// </summary>
        public static bool HandleException(Exception exceptionToHandle, string policyName, out Exception exceptionToThrow)
        {
            exceptionToThrow = null;
            XmlElement policy = FindPolicy(policyName);
            XmlElement entry = FindExceptionType(policy, exceptionToHandle.GetType());
            if (entry == null)
                return true;

            Exception current = exceptionToHandle;
            foreach (XmlElement handler in entry.SelectNodes("exceptionHandlers/add"))
                current = RunHandler(handler, current, exceptionToHandle);

            switch (entry.GetAttribute("postHandlingAction"))
            {
                case "None":
                    return false;
                case "ThrowNewException":
                    exceptionToThrow = current;
                    return true;
                default:
                    return true;
            }
        }

        private static XmlElement FindPolicy(string policyName)
        {
            var section = ConfigurationManager.GetSection(SectionName) as XmlConfigurationSection;
            XmlElement policy = section == null ? null : (XmlElement)section.Element.SelectSingleNode(
                string.Format("exceptionPolicies/add[@name='{0}']", policyName));
            if (policy == null)
                throw new ExceptionHandlingException(string.Format("The exception policy '{0}' is not configured.", policyName));

            return policy;
        }

        /// <summary>
        /// Finds the configured type nearest to the exception's type in its inheritance chain.
        /// </summary>
        private static XmlElement FindExceptionType(XmlElement policy, Type type)
        {
            for (; type != null; type = type.BaseType)
            {
                foreach (XmlElement entry in policy.SelectNodes("exceptionTypes/add"))
                {
                    if (Type.GetType(entry.GetAttribute("type"), false) == type)
                        return entry;
                }
            }

            return null;
        }

        private static Exception RunHandler(XmlElement handler, Exception current, Exception original)
        {
            switch (handler.GetAttribute("kind"))
            {
                case "Logging":
                    // The entry carries only the exception's message, with Error severity and the
                    // full text as an extended property. Enterprise Library's logging handler also
                    // takes severity, title, event id, priority and a formatter from its
                    // configuration.
                    var entry = new LogEntry { Message = original.Message, Severity = TraceEventType.Error };
                    entry.Categories.Add(handler.GetAttribute("logCategory"));
                    entry.ExtendedProperties["Exception"] = original.ToString();
                    Logger.Write(entry);
                    return current;
                case "Replace":
                    // The configured message is used as written. Enterprise Library's Replace and
                    // Wrap handlers replace a {handlingInstanceID} token in it with an id for each
                    // handling.
                    return (Exception)Activator.CreateInstance(Type.GetType(handler.GetAttribute("exceptionType"), true),
                        handler.GetAttribute("exceptionMessage"));
                case "Wrap":
                    return (Exception)Activator.CreateInstance(Type.GetType(handler.GetAttribute("exceptionType"), true),
                        handler.GetAttribute("exceptionMessage"), current);
                default:
                    throw new ExceptionHandlingException(string.Format("Unknown exception handler '{0}'.", handler.GetAttribute("kind")));
            }
        }
    }
}
