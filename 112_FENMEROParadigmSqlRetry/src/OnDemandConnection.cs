using System;
using System.Data;
using System.Data.SqlClient;

namespace FENMERO.ParadigmSqlRetry
{
    /// <summary>
    /// A lazy disposable connection. Use this in conjunction with SqlServerRetry.ExecuteWithRetry to avoid failing on a dropped connection and get you out of a using block.
    /// </summary>
    public class OnDemandConnection : IDisposable
    {
        /// <summary>
        /// Null until the Connection getter first runs when built from a connection string; when a
        /// connection is passed in, it is used as is and never opened here.
        /// </summary>
        private IDbConnection m_oConnection;
        private Boolean m_bDisposeConnection;
        private String m_sConnectionString;

        /// <summary>
        /// The SQL connection. This is lazily evaluated and will be open for queries.
        /// </summary>
        public IDbConnection Connection
        {
            get
            {
                // The connection is created and opened on first access only, so a process that
                // never touches Connection never opens one.
                if (m_oConnection == null)
                {
                    SqlConnection oConnection = new SqlConnection(m_sConnectionString);
                    oConnection.Open();
                    m_oConnection = oConnection;
                }
                return m_oConnection;
            }
        }

        /// <summary>
        /// Basic constructor.
        /// </summary>
        /// <param name="Connection">The connection to wrap.</param>
        /// <param name="disposeConnection">Whether to dispose of the connection when it is disposed.</param>
        public OnDemandConnection(IDbConnection Connection, bool disposeConnection = false)
        {
            m_oConnection = Connection;
            m_bDisposeConnection = disposeConnection;
        }
        
        /// <summary>
        /// Basic constructor.
        /// </summary>
        /// <param name="ConnectionString">The sql connection string.</param>
        public OnDemandConnection(string ConnectionString)
        {
            m_sConnectionString = ConnectionString;
            m_bDisposeConnection = true;
        }

        /// <summary>
        /// Disposes of the connection.
        /// </summary>
        public void Dispose()
        {
            // A wrapped connection is disposed only when disposeConnection was true; the string
            // constructor always sets this, so connections it created are always released.
            if (m_bDisposeConnection && m_oConnection != null)
            {
                m_oConnection.Dispose();
                // Clearing the field makes a second Dispose a no-op, and a later Connection access
                // opens a fresh connection from the stored string.
                m_oConnection = null;
            }
        }
    }
}
