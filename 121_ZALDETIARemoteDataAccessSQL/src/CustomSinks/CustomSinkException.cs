/*
 * Remoting exception type for the custom sinks, with the usual exception constructors, each
 * passing straight to RemotingException.
 */
using System;
using System.Runtime.Remoting;
using System.Runtime.Serialization;

namespace ZALDETIA.RemoteDataAccessSQL.CustomSinks
{
    [Serializable()]
    public class CustomSinkException : RemotingException
    {
        public CustomSinkException()
            : base()
        {

        }

        public CustomSinkException(string message)
            : base(message)
        {

        }

        /// <summary>
        /// Serialization constructor, which the Serializable attribute needs so the exception can
        /// be rebuilt after crossing a remoting boundary.
        /// </summary>
        protected CustomSinkException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {

        }

        public CustomSinkException(string message, Exception innerException)
            : base(message, innerException)
        {
        }
    }
}
