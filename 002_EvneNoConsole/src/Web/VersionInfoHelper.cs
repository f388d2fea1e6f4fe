/*
 * Reports installation details: the version and date of the newest VersionInfo row, and the
 * version of the default settings definitions.
 */
using System;
using EvneNo.ClientSettings.Core;
using EvneNo.Console.Processing.Management;
using EvneNo.Server.Data;
using EvneNo.Server.Data.SqlBuilder;

namespace EvneNo.Console.Web
{
    public static class VersionInfoHelper
    {
        /// <summary>
        /// Takes the top row by descending Date; a null or empty version yields a fixed placeholder
        /// text.
        /// </summary>
        public static string GetVersion(DataHelper db)
        {
            SqlSelect select = new SqlSelect(DbSchema.VersionInfo);
            select.Top = 1;

            select.AddField(DbSchema.VersionInfo.Version);
            select.Order.Add(new SqlOrder(DbSchema.VersionInfo.Date, false));

            string result = db.ExecuteNStringScalar(select);

            if (string.IsNullOrEmpty(result))
            {
                return "version info unavailable";
            }

            return result;
        }

        public static string GetInstallDate(DataHelper db)
        {
            SqlSelect select = new SqlSelect(DbSchema.VersionInfo);
            select.Top = 1;

            select.AddField(DbSchema.VersionInfo.Date);
            select.Order.Add(new SqlOrder(DbSchema.VersionInfo.Date, false));

            // Uses the current culture's short date pattern.
            return db.ExecuteScalar<DateTime>(select).ToShortDateString();
        }

        public static long GetCurrentDefinitionsVersion()
        {
            var contentDefinitions = PoliciesDataHandler.GetDefaultSettingDefinitions();

            // When there are no default definitions, the version is 0.
            return contentDefinitions == null ? 0 : contentDefinitions.Version;
        }
    }
}
