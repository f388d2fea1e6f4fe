// Stand-in for Microsoft.Web.Administration.ServerManager: reads the sites and their bindings from
// %windir%/System32/inetsrv/config/applicationHost.config, the file IIS 7 keeps them in.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Xml.Linq;

namespace Microsoft.Web.Administration
{
    public sealed class ServerManager : IDisposable
    {
        private List<Site> sites;

        public List<Site> Sites
        {
            get
            {
                if (sites == null)
                {
                    string path = Path.Combine(Environment.GetEnvironmentVariable("windir") ?? string.Empty,
                        "System32", "inetsrv", "config", "applicationHost.config");
                    // Only each site's name and its bindings' protocol and information are read;
                    // Microsoft.Web.Administration also exposes site ids, applications and other
                    // attributes.
                    sites = XDocument.Load(path).Root.Element("system.applicationHost").Element("sites").Elements("site")
                        .Select(s => new Site((string)s.Attribute("name"), s.Elements("bindings").Elements("binding")
                            .Select(b => new Binding((string)b.Attribute("protocol"), (string)b.Attribute("bindingInformation")))))
                        .ToList();
                }
                return sites;
            }
        }

        public void Dispose()
        {
            sites = null;
        }
    }

    public sealed class Site
    {
        internal Site(string name, IEnumerable<Binding> bindings)
        {
            Name = name;
            Bindings = bindings.ToList();
        }

        public string Name { get; private set; }

        public List<Binding> Bindings { get; private set; }
    }

    public sealed class Binding
    {
        internal Binding(string protocol, string bindingInformation)
        {
            Protocol = protocol;
            BindingInformation = bindingInformation;
        }

        public string Protocol { get; private set; }

        public string BindingInformation { get; private set; }
    }
}
