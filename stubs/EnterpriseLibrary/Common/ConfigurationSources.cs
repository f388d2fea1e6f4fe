// Stand-in for Enterprise Library's configuration sources: the application's own config file, or another config file.
using System.Configuration;

namespace Microsoft.Practices.EnterpriseLibrary.Common.Configuration
{
    public class SystemConfigurationSource : IConfigurationSource
    {
        public ConfigurationSection GetSection(string sectionName)
        {
            return ConfigurationManager.GetSection(sectionName) as ConfigurationSection;
        }
    }

    public class FileConfigurationSource : IConfigurationSource
    {
        private readonly System.Configuration.Configuration configuration;

        public FileConfigurationSource(string configurationFilepath)
        {
            var map = new ExeConfigurationFileMap { ExeConfigFilename = configurationFilepath };
            configuration = ConfigurationManager.OpenMappedExeConfiguration(map, ConfigurationUserLevel.None);
        }

        public ConfigurationSection GetSection(string sectionName)
        {
            return configuration.GetSection(sectionName);
        }
    }

    /// <summary>
    /// A configuration section kept as its raw XML, for the stand-ins' own settings.
    /// </summary>
    public class XmlConfigurationSection : ConfigurationSection
    {
        public System.Xml.XmlElement Element { get; private set; }

        protected override void DeserializeSection(System.Xml.XmlReader reader)
        {
            var document = new System.Xml.XmlDocument();
            Element = (System.Xml.XmlElement)document.ReadNode(reader);
        }

        // Mono's System.Web keeps the sections it hands out in a dictionary: sections without configuration
        // properties would all be equal there, and every section of this type would come back as the first one read.
        public override bool Equals(object compareTo)
        {
            return ReferenceEquals(this, compareTo);
        }

        public override int GetHashCode()
        {
            return System.Runtime.CompilerServices.RuntimeHelpers.GetHashCode(this);
        }
    }
}
