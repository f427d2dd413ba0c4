/*
 * Answers two questions about a database reached through a connection or a connection string:
 * which schema version it records, and whether it counts as a Calnovio environment. The string
 * overloads open their own connection, catch any exception and report a fallback instead (-1 for
 * the version, false for the environment). The overloads taking an open connection let exceptions
 * propagate. The ref bool? overloads act as a cache held by the caller: once the nullable has a
 * value, no query runs again.
 */
using System;
using System.Data.SqlClient;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// This static class includes any database specific information including schema versions etc.
    /// </summary>
    public static class ApplicationDatabaseSchema
    {

        /// <summary>
        /// Returns true only when the schema table holds version 3 and the Calnovio.exe
        /// application row exists and is enabled for all users, any group or any user. Any other
        /// case, including a missing or NULL version, yields false.
        /// </summary>
        public static bool IsCalnovioEnvironment(SqlConnection CenterpointConnection, SqlTransaction trans)
        {
            // The batch takes one branch, and every branch selects a single 0 or 1, so
            // ExecuteScalar always gets one value. If FENMEROSchema or the matching Applications
            // rows number more than one, each variable keeps the value from the last row
            // processed.
            const string isCalnovioEnvironmentSql
                = "DECLARE @FENMEROSchema INT;"
                + "DECLARE @CalnovioApplicationID UNIQUEIDENTIFIER;"
                + "DECLARE @AllUsers INT;"
                + "SELECT @FENMEROSchema = [Version] FROM FENMEROSchema;"
                + "IF (@FENMEROSchema IS NULL OR @FENMEROSchema <> 3) SELECT 0;"
                + "ELSE BEGIN "
                    + "SELECT @CalnovioApplicationID = ApplicationID, @AllUsers = AllUsers FROM Applications WHERE InstallName = 'Calnovio.exe';"
                    + "IF (@CalnovioApplicationID IS NULL) SELECT 0;"
                    + "ELSE IF (@AllUsers IS NOT NULL AND @AllUsers = 1) SELECT 1;"
                    + "ELSE IF EXISTS (SELECT 1 FROM GroupsToApplications WHERE ApplicationID = @CalnovioApplicationID) SELECT 1;"
                    + "ELSE IF EXISTS (SELECT 1 FROM UsersToApplications WHERE ApplicationID = @CalnovioApplicationID) SELECT 1;"
                    + "ELSE SELECT 0;"
                + "END";

            using (SqlCommand command = CenterpointConnection.CreateCommand())
            {
                // Attaching the transaction lets the query run on a connection that already has a
                // pending transaction; trans may be null.
                command.Transaction = trans;
                command.CommandText = isCalnovioEnvironmentSql;

                return Convert.ToInt32(command.ExecuteScalar()) == 1;
            }
        }

        private static int GetSchemaVersion(SqlConnection CenterpointConnection)
        {
            // Stays -1 when the table has no row; if a row exists but its Version is NULL or not
            // numeric, the failed TryParse sets it to 0 instead.
            int schemaVersion = -1;

            using (var command = CenterpointConnection.CreateCommand())
            {
                command.CommandText = "SELECT Version FROM FENMEROSchema;";

                SqlDataReader reader = command.ExecuteReader();

                if (reader.Read())
                {
                    Int32.TryParse(Convert.ToString(reader["Version"]), out schemaVersion);
                }

                reader.Close();
            }

            return schemaVersion;
        }

        /// <summary>
        /// Opens a short-lived connection; any failure, whether connecting or querying, is reported
        /// as -1 rather than thrown.
        /// </summary>
        public static int GetSchemaVersion(string CenterpointConnectionString)
        {
            int schemaVersion = -1;

            try
            {
                using (var connection = new SqlConnection(CenterpointConnectionString))
                {
                    connection.Open();
                    schemaVersion = GetSchemaVersion(connection);
                }
            }
            catch
            {
                schemaVersion = -1;
            }

            return schemaVersion;
        }

        /// <summary>
        /// Queries only while the caller's cached value is null, and stores the result in it; an
        /// exception from the query propagates and leaves the cache null.
        /// </summary>
        public static bool IsCalnovioEnvironment(SqlConnection CenterpointConnection, ref bool? IsCalnovioEnvironmentValue, SqlTransaction trans = null)
        {
            if (!IsCalnovioEnvironmentValue.HasValue)
            {
                bool newValue = IsCalnovioEnvironment(CenterpointConnection, trans);
                IsCalnovioEnvironmentValue = newValue;
                return newValue;
            }
            else
            {
                return IsCalnovioEnvironmentValue.Value;
            }
        }

        public static bool IsCalnovioEnvironment(string CenterpointConnectionString)
        {
            bool errorOccurred;
            return IsCalnovioEnvironmentP(CenterpointConnectionString, out errorOccurred);
        }

        public static bool IsCalnovioEnvironment(string CenterpointConnectionString, ref bool? IsCalnovioEnvironmentValue)
        {
            if (!IsCalnovioEnvironmentValue.HasValue)
            {
                bool errorOccurred;
                bool newValue = IsCalnovioEnvironmentP(CenterpointConnectionString, out errorOccurred);

                // The cache is filled only on success, so a false produced by a connection or
                // query failure is returned this time but retried on the next call.
                if (!errorOccurred)
                    IsCalnovioEnvironmentValue = newValue;

                return newValue;
            }
            else
            {
                return IsCalnovioEnvironmentValue.Value;
            }
        }

        /// <summary>
        /// Shared by both string overloads: ErrorOccurred tells a real false apart from the false
        /// substituted when opening or querying throws.
        /// </summary>
        private static bool IsCalnovioEnvironmentP(string CenterpointConnectionString, out bool ErrorOccurred)
        {
            bool isCalnovioEnvironment;

            try
            {
                using (var connection = new SqlConnection(CenterpointConnectionString))
                {
                    connection.Open();
                    isCalnovioEnvironment = IsCalnovioEnvironment(connection, (SqlTransaction)null);
                    ErrorOccurred = false;
                }
            }
            catch
            {
                isCalnovioEnvironment = false;
                ErrorOccurred = true;
            }

            return isCalnovioEnvironment;
        }

    }
}
