// Stand-in for Enterprise Library Data's DatabaseProviderFactory: builds the default Database
// (the dataConfiguration section's defaultDatabase, else the config file's first connection string) over PostgreSQL.
using System;
using System.Configuration;
using System.Linq;
using Microsoft.Practices.EnterpriseLibrary.Common.Configuration;
using Microsoft.Practices.EnterpriseLibrary.Data.Configuration;

namespace Microsoft.Practices.EnterpriseLibrary.Data
{
    public class DatabaseProviderFactory
    {
        private readonly IConfigurationSource configurationSource;

        public DatabaseProviderFactory(IConfigurationSource configurationSource)
        {
            this.configurationSource = configurationSource;
        }

        public Database CreateDefault()
        {
            var section = configurationSource.GetSection("connectionStrings") as ConnectionStringsSection;
            var connectionStrings = section != null ? section.ConnectionStrings : ConfigurationManager.ConnectionStrings;
            var settings = configurationSource.GetSection(DatabaseSettings.SectionName) as DatabaseSettings;

            // Entries inherited from machine.config are not present in the file itself.
            ConnectionStringSettings found = settings != null && !string.IsNullOrEmpty(settings.DefaultDatabase)
                ? connectionStrings[settings.DefaultDatabase]
                : connectionStrings.Cast<ConnectionStringSettings>().FirstOrDefault(cs => cs.ElementInformation.IsPresent);
            if (found == null)
                throw new InvalidOperationException("The default database connection string is not configured.");

            return new Database(found.ConnectionString);
        }
    }
}
