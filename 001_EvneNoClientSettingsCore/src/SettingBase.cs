using System.Xml.Serialization;

namespace EvneNo.ClientSettings.Core
{
    /// <summary>
    /// Base of the settings held in categories: the settings of a policy and those of the definitions.
    /// </summary>
    public abstract class SettingBase : IPathable
    {
        [XmlAttribute]
        public string Name { get; set; }

        [XmlIgnore]
        public string PathIndex { get; set; }

        [XmlIgnore]
        public IPathable Parent { get; set; }

        [XmlAttribute]
        public SettingType SettingType { get; set; }

        [XmlAttribute]
        public bool AllowMultipleValues { get; set; }

        public void SetPathIndex()
        {
            PathIndex = PathHelper.Combine(Parent, Name);
        }
    }
}
