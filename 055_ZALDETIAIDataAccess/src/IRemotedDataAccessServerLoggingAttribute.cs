using System;

namespace ZALDETIA.IDataAccess
{
    /// <summary>
    /// Attribute applied to methods of the WELLERIADataAccessServer that determines whether
    /// or not logging should occur and the level of that logging.
    /// </summary>
    [AttributeUsage(AttributeTargets.Method)]
    public class IRemotedDataAccessServerLoggingAttribute : Attribute
    {
        /// <summary>
        /// Constructor for IRemoteDataAccessServerLoggingAttribute.
        /// </summary>
        /// <param name="type">Type of logging to occur.</param>
        public IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes type)
        {
            // The log type is fixed at construction and exposed read-only through LogType.
            m_eRemotedDataAccessServerLogType = type;
        }

        /// <summary>
        /// Returns the type of logging to occur.
        /// </summary>
        public RemotedDataAccessServerLogTypes LogType
        {
            get
            {
                return m_eRemotedDataAccessServerLogType;
            }
        }

        private RemotedDataAccessServerLogTypes m_eRemotedDataAccessServerLogType;
    }
}
