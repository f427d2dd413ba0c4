using System;
using System.Data.SqlClient;

namespace WeltaRiaEditor.PKScriptGenerator
{
    public static class DataAccess
    {
        /// <summary>
        /// The schema is cached for the whole process and keyed by one connection string; NotSet
        /// means nothing has been read yet.
        /// </summary>
        private static WeltaRia.DBSchemaVersions m_DBSchema = WeltaRia.DBSchemaVersions.NotSet;
        private static string m_sConnectionString = String.Empty;

        /// <summary>
        /// Gets the current DB version using this dataconnection object
        /// </summary>
        /// <param name="oConn">the handle to the DB</param>
        /// <returns>returns the DBVersion of hte associated DB or 1(DBSchemaVersions.Initial)</returns>
        public static WeltaRia.DBSchemaVersions DBSchema(String ConnectionString)
        {
            // This builds a new connection that nothing here disposes; if it is opened, it is left
            // open.
            return DBSchema(new SqlConnection(ConnectionString));
        }

        public static WeltaRia.DBSchemaVersions DBSchema(SqlConnection oConn)
        {
            // A new lookup happens only before the first read or when the connection string
            // differs from the cached one.
            if (m_DBSchema == WeltaRia.DBSchemaVersions.NotSet || !m_sConnectionString.Equals(oConn.ConnectionString))
            {
                SqlCommand oSchemaCommand = null;
                object oSchemaValue;

                // The fallback and the cache key are set before the query, so a missing or NULL
                // SchemaVersion leaves Initial cached.
                m_DBSchema = WeltaRia.DBSchemaVersions.Initial;
                m_sConnectionString = oConn.ConnectionString;

                try
                {
                    // A connection the caller already opened is reused and left open, because this
                    // method does not own it.
                    if (oConn.State == System.Data.ConnectionState.Closed)
                        oConn.Open();

                    oSchemaCommand = new SqlCommand("SELECT SchemaVersion FROM DBSchema WITH (NOLOCK)", oConn);

                    oSchemaValue = oSchemaCommand.ExecuteScalar();

                    // If the DBSchema value  exists
                    if (oSchemaValue != null && oSchemaValue != DBNull.Value)
                        // Set the versions of the DBSchema
                        m_DBSchema = (WeltaRia.DBSchemaVersions)(int)oSchemaValue;
                }
                catch
                {
                    m_DBSchema = WeltaRia.DBSchemaVersions.NotSet;
                    throw;
                }
                finally
                {
                    // make sure the command is disposed
                    //  Note: connection is not disposed as we have no representation of the connection that is passed to us.
                    //        we should not be creating connections for local connection objects.
                    DisposeCommand(oSchemaCommand);
                }
            }

            // returns current DBSchemaID
            return m_DBSchema;
        }

        /// <summary>
        /// Handles disposing of a command object
        /// </summary>
        /// <param name="oCommand">Command to dispose</param>
        public static void DisposeCommand(SqlCommand oCommand)
        {
            if (oCommand != null)
            {
                oCommand.Dispose();
                // This only clears the local parameter; the caller's variable still points to the
                // disposed command.
                oCommand = null;
            }
        }

        /// <summary>
        /// Handles disposing a connection object
        /// </summary>
        /// <param name="oConnection">Connection to dispose</param>
        public static void DisposeConnection(SqlConnection oConnection)
        {
            if (oConnection != null)
            {
                // Close comes before Dispose here, and a connection that is already closed is just
                // disposed.
                if (oConnection.State == System.Data.ConnectionState.Open)
                    oConnection.Close();

                oConnection.Dispose();
                oConnection = null;
            }
        }

        /// <summary>
        /// Handles disposing a reader object
        /// </summary>
        /// <param name="oReader">Reader to dispose</param>
        public static void DisposeReader(SqlDataReader oReader)
        {
            if (oReader != null)
            {
                oReader.Close();
                oReader.Dispose();
                oReader = null;
            }
        }
    }
}
