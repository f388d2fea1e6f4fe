/*
 * Defines a family of serializable exceptions rooted in MelvizaException, which derives from
 * ApplicationException, so callers can catch the product's errors as one group or by kind.
 * InformationException carries text meant for the user, DataProcessingException and its
 * DataImportException subclass stand for data failures, and SecurityException is a separate
 * branch. Each constructor passes its message, inner exception or serialization data straight to
 * its base. The protected constructors taking SerializationInfo and StreamingContext let runtime
 * serialization rebuild an instance, together with the [Serializable] attribute.
 */
using System;
using System.Runtime.Serialization;

namespace EvneNo
{
    /// <summary>
    /// Base of the product's own exceptions.
    /// </summary>
    [Serializable]
    public class MelvizaException : ApplicationException
    {
        public MelvizaException()
        {
        }

        public MelvizaException(string message)
            : base(message)
        {
        }

        public MelvizaException(string message, Exception inner)
            : base(message, inner)
        {
        }

        /// <summary>
        /// Derived classes chain to this constructor so that their own deserialization reaches
        /// ApplicationException.
        /// </summary>
        protected MelvizaException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }
    }

    /// <summary>
    /// An exception whose message is meant for the user.
    /// </summary>
    [Serializable]
    public class InformationException : MelvizaException
    {
        public InformationException(string message)
            : base(message)
        {
        }

        /// <summary>
        /// The message is built with string.Format, e.g. ("Row {0} of {1}", 3, 10) gives "Row 3 of
        /// 10". A call with only a string binds to the single-string constructor instead, so braces
        /// in a plain message are left alone.
        /// </summary>
        public InformationException(string format, params object[] args)
            : base(string.Format(format, args))
        {
        }

        protected InformationException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }
    }

    [Serializable]
    public class DataProcessingException : MelvizaException
    {
        public DataProcessingException(string message)
            : base(message)
        {
        }

        public DataProcessingException(string message, Exception inner)
            : base(message, inner)
        {
        }

        protected DataProcessingException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }
    }

    [Serializable]
    public class DataImportException : DataProcessingException
    {
        public DataImportException(string message)
            : base(message)
        {
        }

        protected DataImportException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }
    }

    [Serializable]
    public class SecurityException : MelvizaException
    {
        public SecurityException(string message)
            : base(message)
        {
        }

        protected SecurityException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }
    }
}
