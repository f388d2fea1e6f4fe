using System.Collections.Generic;
using System.Xml.Serialization;

namespace EvneNo.ClientSettings.Core
{
    /// <summary>
    /// A setting as the definitions file describes it to the policy editor.
    /// </summary>
    public class SettingDefinition : SettingBase, IPathable
    {
        private List<Option> options = new List<Option>();

        [XmlElement]
        public string Explanation { get; set; }

        [XmlElement]
        public string Description { get; set; }

        [XmlElement("Option")]
        public List<Option> Options
        {
            get { return options; }
            set { options = value ?? new List<Option>(); }
        }
    }
}
