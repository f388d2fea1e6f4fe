/*
 * An exception type for SQL parser errors. Its protected constructor restores it from
 * SerializationInfo when it is deserialized.
 */
using System;
using System.Runtime.Serialization;

namespace EvneNo.Server.Data.SqlBuilder
{
    [Serializable]
    public class SqlParserException : MelvizaException
    {
        public SqlParserException(string message)
            : base(message)
        {
        }

        protected SqlParserException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }
    }
}
