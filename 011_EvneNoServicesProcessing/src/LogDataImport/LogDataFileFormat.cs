/*
 * Enumerates the log data formats, a database source or comma, tab, fixed and multi-tab text
 * layouts, with each member exposed to data contract serialization.
 */
using System.Runtime.Serialization;
using EvneNo.Server.Data;
using EvneNo.Server.Data.SqlBuilder;

namespace EvneNo.Services.Processing.LogDataImport
{
    #region LogDataFileFormat

    [DataContract(Namespace = "http://www.evneno.com/Services/Import")]
    public enum LogDataFileFormat
    {
        [EnumMember]
        Database,

        [EnumMember]
        Comma,

        [EnumMember]
        Tab,

        [EnumMember]
        Fixed,

        [EnumMember]
        MultiTab
    }
    #endregion
}
