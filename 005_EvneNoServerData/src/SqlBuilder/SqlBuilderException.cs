/*
 * The exception the SQL builder raises for clauses it cannot render; the protected constructor
 * lets serialization rebuild it.
 */
using System;
using System.Runtime.Serialization;

namespace EvneNo.Server.Data.SqlBuilder
{
    [Serializable]
    public class SqlBuilderException : MelvizaException
    {
        public SqlBuilderException(string message)
            : base(message)
        {
        }

        protected SqlBuilderException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }
    }
}
