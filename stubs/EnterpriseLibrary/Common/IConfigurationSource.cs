// Stand-in for Enterprise Library's configuration source: hands out sections of a .NET configuration file.
using System.Configuration;

namespace Microsoft.Practices.EnterpriseLibrary.Common.Configuration
{
    public interface IConfigurationSource
    {
        ConfigurationSection GetSection(string sectionName);
    }
}
