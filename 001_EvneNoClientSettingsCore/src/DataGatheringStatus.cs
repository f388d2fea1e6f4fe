namespace EvneNo.ClientSettings.Core
{
    /// <summary>
    /// State of the data gathering (search) tasks of an endpoint
    /// </summary>
    public enum DataGatheringStatus
    {
        None = 0,
        /// <summary>
        /// A task is scheduled to gather data
        /// </summary>
        Scheduled = 1,
    }
}
