using System;

namespace EvneNo.ClientSettings.Core
{
    /// <summary>
    /// Setting types map to registry setting types and generally for clients nothing more than an integration point. 
    /// The integration this refers to is the point at which someone's application or site consumes the these policy settings.
    /// ie.  EvneNo...
    /// </summary>
    public enum SettingType : int
    {
        Invalid = 0,
        Bit = 1,
        String = 2,
        Integer = 3,
        Binary = 4,
        StringList = 5,
        Path = 6,
    }
}
