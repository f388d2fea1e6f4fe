using System;
using System.ComponentModel;
using System.Xml.Serialization;

namespace EvneNo.ClientSettings.Core
{
    /// <summary>
    /// Container types provide hints into where 
    /// particular settings should be applied (HKLM, HKU, HKU with a Default Setting Location)
    /// </summary>
    [Flags]
    public enum ContainerType : int
    {
        /// <summary>
        /// No container.
        /// </summary>
        None        = 0x0000,
        /// <summary>
        /// Key already loaded with HKLM\Software.
        /// </summary>
        System      = 0x0001,
        /// <summary>
        /// Key already loaded with HKCU.
        /// </summary>
        User        = 0x0002,
        /// <summary>
        /// Key already loaded with HKU\DefaultUser.
        /// </summary>
        UserDefault = 0x0004,
        /// <summary>
        /// Task is special. Contains task information. Not really a container.
        /// </summary>
        Task        = 0x0008,
        /// <summary>
        /// LocalFile for local file management
        /// </summary>
        LocalFile   = 0x0010,
        /// <summary>
        /// Dummy Element to cover all settings.
        /// </summary>
        All         = System | User | UserDefault | Task | LocalFile,
        /// <summary>
        /// The local system (console name of System).
        /// </summary>
        [XmlIgnore]
        Local       = System,
        /// <summary>
        /// Default type of a new policy (System).
        /// </summary>
        [XmlIgnore]
        Subnet      = System,
        /// <summary>
        /// Scope of the whole organization (All).
        /// </summary>
        [XmlIgnore]
        Organizational = All,
    }
}
