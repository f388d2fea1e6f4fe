using System;

namespace EvneNo.Server.Data.SqlBuilder
{
    public enum ValueMode
    {
        Raw,
        String,
        UnicodeString,
        BestType,   // binary data as 0x.., anything else as it is
        Default,    // text quoted, other values by their type
        // the same modes under the names their callers use
        Value = UnicodeString,
        TextField = UnicodeString,
        StringForcedQuotas = String,
        Parameter = String,
        Constant = Raw,
        NonParametric = Raw,
        None = Raw,
        ParameterValue = Raw,
    }
}
