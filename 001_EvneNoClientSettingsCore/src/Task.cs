using System;
using System.Xml.Serialization;
using EvneNo.Scheduling;
using EvneNo.Serialization;

namespace EvneNo.ClientSettings.Core
{
    /// <summary>
    /// A task that the endpoints run on its schedule.
    /// </summary>
    public class Task : Schedule
    {
        public Task()
        {
            Configuration = new TaskConfiguration();
        }

        /// <summary>
        /// ID of the task; the database keeps it in its own column.
        /// </summary>
        [XmlAttribute]
        public Guid ID { get; set; }

        public bool ShouldSerializeID()
        {
            return !DbSerialization;
        }

        [XmlAttribute]
        public string Name { get; set; }

        public bool ShouldSerializeName()
        {
            return !DbSerialization;
        }

        /// <summary>
        /// ID of the published task that this draft task stands for; kept in the database only.
        /// </summary>
        [XmlAttribute]
        public Guid LinkedID { get; set; }

        public bool ShouldSerializeLinkedID()
        {
            return DbSerialization;
        }

        [XmlAttribute]
        public TaskType TaskType { get; set; }

        public TaskConfiguration Configuration { get; set; }

        /// <summary>
        /// Whether ToXmlString writes the task for the database rather than for the endpoints
        /// </summary>
        [XmlIgnore]
        public bool DbSerialization { get; set; }

        public static Task FromXmlString(string xml)
        {
            return Serializer.Deserialize<Task>(xml);
        }

        /// <summary>
        /// Whether the definition (schedule, type, configuration) differs from the one of the given task
        /// </summary>
        public bool IsVersionChange(Task task)
        {
            return task == null || GetDbDefinition() != task.GetDbDefinition();
        }

        private string GetDbDefinition()
        {
            bool dbSerialization = DbSerialization;
            DbSerialization = true;
            try
            {
                return ToXmlString();
            }
            finally
            {
                DbSerialization = dbSerialization;
            }
        }
    }
}
