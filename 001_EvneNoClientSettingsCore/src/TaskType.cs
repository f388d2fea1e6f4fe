namespace EvneNo.ClientSettings.Core
{
    /// <summary>
    /// Defines the type of a task
    /// </summary>
    public enum TaskType
    {
        Unspecified = 0,
        /// <summary>
        /// A background search
        /// </summary>
        Search,
        /// <summary>
        /// A manual, scheduled, search
        /// </summary>
        SearchNow,
        /// <summary>
        /// An export of the logs
        /// </summary>
        LogsExport
    }
}
