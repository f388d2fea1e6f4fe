namespace EvneNo.ServerService.Properties
{
    internal sealed partial class Settings : global::System.Configuration.ApplicationSettingsBase
    {
        private static Settings defaultInstance = ((Settings)(global::System.Configuration.ApplicationSettingsBase.Synchronized(new Settings())));

        public static Settings Default
        {
            get { return defaultInstance; }
        }

        /// <summary>
        /// Milliseconds the service waits for the running job when it is stopped or paused.
        /// </summary>
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("30000")]
        public int TimeOut
        {
            get { return ((int)(this["TimeOut"])); }
        }

        /// <summary>
        /// The folder of the uploaded files; a relative path is relative to the service's folder.
        /// </summary>
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("Uploads")]
        public string UploadFolder
        {
            get { return ((string)(this["UploadFolder"])); }
        }

        /// <summary>
        /// Seconds between two checks of the schedules.
        /// </summary>
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("60")]
        public int TimerInterval
        {
            get { return ((int)(this["TimerInterval"])); }
        }

        /// <summary>
        /// Seconds after which the schedules are read again from the database.
        /// </summary>
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("300")]
        public int SchedulesRefresh
        {
            get { return ((int)(this["SchedulesRefresh"])); }
        }
    }
}
