using System.Collections.Generic;
using System.Xml.Serialization;

namespace EvneNo.ClientSettings.Core
{
    /// <summary>
    /// A setting of a policy and its values.
    /// </summary>
    public class PolicySetting : SettingBase, IPathable
    {
        private List<string> values = new List<string>();

        [XmlElement("Value")]
        public List<string> Values
        {
            get { return values; }
            set { values = value ?? new List<string>(); }
        }

        /// <summary>
        /// Whether the setting holds values (and writes them).
        /// </summary>
        [XmlIgnore]
        public bool ValuesSpecified
        {
            get { return values.Count > 0; }
        }

        [XmlAttribute]
        public Platform Platform { get; set; }

        [XmlAttribute]
        public bool RequiresRestart { get; set; }
    }
}
