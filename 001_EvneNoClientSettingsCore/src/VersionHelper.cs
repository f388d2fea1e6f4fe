using System;

namespace EvneNo.ClientSettings.Core
{
    /// <summary>
    /// Helper for versioning
    /// </summary>
    public class VersionHelper
    {
        /// <summary>
        /// Gets a new version number for the config.
        /// </summary>
        public static long GetNewVersion()
        {
            DateTime now = DateTime.Now;
            return long.Parse(now.ToUniversalTime().ToString("yyyyMMddHHmmssff"));
        }
    }
}
