using System.Xml.Serialization;

namespace EvneNo.Scheduling
{
    /// <summary>
    /// What is done with the runs under way when a scheduled run starts.
    /// </summary>
    public enum StopTask
    {
        /// <summary>
        /// Stop nothing.
        /// </summary>
        None = 0,
        [XmlIgnore]
        RunAnyway = None,
        /// <summary>
        /// Stop the runs of the same task or job.
        /// </summary>
        ThisTask = 1,
        [XmlIgnore]
        CurrentJobOnly = ThisTask,
        /// <summary>
        /// Stop all runs.
        /// </summary>
        AllTasks = 2,
    }
}
