/*
 * Declares the library's exception types: missing window set, filtered window set, missing series,
 * missing test-harness local database and missing PK. None of them adds state or behaviour. Each
 * constructor only forwards its message and, where offered, its inner exception to Exception. Only
 * the last two types are marked Serializable and carry the (SerializationInfo, StreamingContext)
 * constructor that runtime serialization calls when it rebuilds the exception.
 */
using System;
using System.Runtime.Serialization;
using CommonLibraryResources;

namespace ZALDETIA.CommonLibrary
{
    #region MissingWindowsetException

    public class MissingWindowsetException : Exception
    {
        public MissingWindowsetException()
        {
            return;
        }
        public MissingWindowsetException(string message)
            : base(message)
        {
            return;
        }
        public MissingWindowsetException(string message, Exception innerException)
            : base(message, innerException)
        {
            return;
        }
    }

    #endregion

    #region FilteredWindowsetException

    /// <summary>
    /// Unlike the other types here, this one has no constructor taking an inner exception, so a
    /// wrapped cause cannot be attached when it is thrown.
    /// </summary>
    public class FilteredWindowsetException : Exception
    {
        public FilteredWindowsetException()
            : base()
        {
            return;
        }
        public FilteredWindowsetException(string Message)
            : base(Message)
        {
            return;
        }
    }

    #endregion

    #region MissingSeriesException

    public class MissingSeriesException : Exception
    {
        public MissingSeriesException()
        {
            return;
        }
        public MissingSeriesException(string message)
            : base(message)
        {
            return;
        }
        public MissingSeriesException(string message, Exception innerException)
            : base(message, innerException)
        {
            return;
        }
    }

    #endregion

    [Serializable()]
    public class MissingTestHarnessLocalDBException : Exception
    {
        public MissingTestHarnessLocalDBException()
        {
            return;
        }
        public MissingTestHarnessLocalDBException(string message)
            : base(message)
        {
            return;
        }
        public MissingTestHarnessLocalDBException(string message, Exception innerException)
            : base(message, innerException)
        {
            return;
        }

        /// <summary>
        /// This is the deserialization constructor the runtime formatter calls to rebuild the
        /// exception from stored data. It pairs with the Serializable attribute above.
        /// </summary>
        public MissingTestHarnessLocalDBException(
                   SerializationInfo info,
                   StreamingContext context)
            : base(info, context)
        {
        }

    }

    [Serializable()]
    public class MissingPKException : Exception
    {
        public MissingPKException()
        {
            return;
        }
        public MissingPKException(string message)
            : base(message)
        {
            return;
        }
        public MissingPKException(string message, Exception innerException)
            : base(message, innerException)
        {
            return;
        }

        /// <summary>
        /// This deserialization constructor mirrors the one on MissingTestHarnessLocalDBException
        /// and is needed for the Serializable attribute to round-trip.
        /// </summary>
        public MissingPKException(
                   SerializationInfo info,
                   StreamingContext context)
            : base(info, context)
        {
        }

    }
}
