using System;
using System.Linq;
using System.Xml.Serialization;

namespace EvneNo.ClientSettings.Core
{
    /// <summary>
    /// Options are the associated text that goes with an enum or radio control for a setting
    /// Options can be labeled to display the set value, or the value can be set from the UI
    /// </summary>
    public class Option : ICloneable
    {
        /// <summary>
        /// Value is a display value associated with the control, but could be the actual setting 
        /// when option is configured to be set without a labelmapping.
        /// 
        /// This let's us be backwards and forwards compatible, hopefully 
        /// 
        /// </summary>
        [XmlAttribute]
        public string Value { get; set; }
        /// <summary>
        /// Name is the string to be displayed in the control for the associated value, or the value in config if no display text is known.
        /// </summary>
        [XmlAttribute]
        public string Name { get; set; }
        /// <summary>
        /// Default specifies the default value for a given OS.  This default value is from a technical perspective.
        /// Setting Values through the EvneNo UI will raise the perception that we can configure default behaviors.
        /// It's more accurate to state that we can configure policy for a given OS.
        /// </summary>
        [XmlAttribute]
        public string Default { get; set; }
        /// <summary>
        /// The operating system the option should be displayed on
        /// </summary>
        [XmlAttribute]
        public Platform Platform { get; set; }
        /// <summary>
        /// Explanation for this Option
        /// </summary>
        [XmlElement]
        public string Explanation { get; set; }

        /// <summary>
        /// Clone an Option
        /// </summary>
        public Option Clone()
        {
            Option opt = new Option
            {
                Default = this.Default,
                Explanation = this.Explanation,
                Name = this.Name,
                Platform = this.Platform,
                Value = this.Value,
            };
            return opt;
        }

        #region ICloneable Members

        object ICloneable.Clone()
        {
            return Clone();
        }

        #endregion
    }




}
