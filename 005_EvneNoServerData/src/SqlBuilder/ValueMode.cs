using System;

namespace EvneNo.Server.Data.SqlBuilder
{
    public enum ValueMode
    {
        Raw,
        String,
        UnicodeString,
    }
}
