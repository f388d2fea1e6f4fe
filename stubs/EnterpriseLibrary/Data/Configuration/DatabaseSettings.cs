// Stand-in for Enterprise Library Data's configuration section <dataConfiguration defaultDatabase="..." />.
using System.Configuration;

namespace Microsoft.Practices.EnterpriseLibrary.Data.Configuration
{
    public class DatabaseSettings : ConfigurationSection
    {
        public const string SectionName = "dataConfiguration";

        /// <summary>
        /// Read-only here, unlike Enterprise Library's settable one.
        /// </summary>
        [ConfigurationProperty("defaultDatabase")]
        public string DefaultDatabase
        {
            get { return (string)this["defaultDatabase"]; }
        }
    }
}
