using System.Configuration;
using Microsoft.Practices.EnterpriseLibrary.Common.Configuration;

namespace EvneNo.Config
{
    /// <summary>
    /// Reads the configuration shared by the product's programs: the file named by the "CommonConfigurationFile"
    /// application setting, else the program's own configuration file.
    /// </summary>
    public static class ConfigHelper
    {
        private const string CommonConfigurationFileKey = "CommonConfigurationFile";

        public static IConfigurationSource CommonConfiguration()
        {
            string file = CommonConfigurationFile;
            if (file == null)
                return new SystemConfigurationSource();

            return new FileConfigurationSource(file);
        }

        /// <summary>
        /// The full path of the common configuration file; null when the program's own configuration file serves.
        /// </summary>
        public static string CommonConfigurationFile
        {
            get
            {
                string file = ConfigurationManager.AppSettings[CommonConfigurationFileKey];
                return string.IsNullOrEmpty(file) ? null : System.IO.Path.Combine(System.AppDomain.CurrentDomain.BaseDirectory, file);
            }
        }

        public static string GetCommonAppSettingsValue(string key)
        {
            return GetCommonAppSettingsValue(key, true);
        }

        /// <summary>
        /// Gets an application setting of the common configuration; a required one that is missing is an error.
        /// </summary>
        public static string GetCommonAppSettingsValue(string key, bool required)
        {
            string value;
            if (CommonConfigurationFile == null)
                value = ConfigurationManager.AppSettings[key];
            else
            {
                KeyValueConfigurationElement element = ((AppSettingsSection)CommonConfiguration().GetSection("appSettings")).Settings[key];
                value = element == null ? null : element.Value;
            }

            if (value != null)
                return value;

            if (required)
                throw new ConfigurationErrorsException(string.Format("The '{0}' application setting is missing.", key));

            return null;
        }
    }
}
