// Stand-in for Microsoft.Deployment.WindowsInstaller.Session: the installer's properties, held in memory,
// and its log, written to the trace listeners.
using System;
using System.Collections.Generic;
using System.Diagnostics;

namespace Microsoft.Deployment.WindowsInstaller
{
    public class Session
    {
        private readonly Dictionary<string, string> properties = new Dictionary<string, string>();

        // an unset property reads as an empty string, as in Windows Installer
        public string this[string property]
        {
            get
            {
                string value;
                return properties.TryGetValue(property, out value) ? value : string.Empty;
            }
            set { properties[property] = value ?? string.Empty; }
        }

        public void Log(string msg)
        {
            Trace.WriteLine(msg);
        }
    }
}
