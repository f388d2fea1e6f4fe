using System.Xml.Serialization;
using EvneNo.Scheduling;

namespace EvneNo.ClientSettings.Core
{
    /// <summary>
    /// How the endpoint runs a task
    /// </summary>
    public class TaskConfiguration
    {
        /// <summary>
        /// Where the task applies
        /// </summary>
        [XmlAttribute]
        public ContainerType Scope { get; set; }

        /// <summary>
        /// What is done with the instances already running when the task starts
        /// </summary>
        [XmlAttribute]
        public StopTask StopTask { get; set; }

        [XmlAttribute]
        public bool RunInUserContext { get; set; }
    }
}
