using System;
using System.Data.Common;
using System.Threading.Tasks;

namespace FENMERO.ParadigmSqlRetry.DbConnection
{
    /// <summary>
    /// Provide an implementation that will not retry connections at all
    /// </summary>
    public class DbConnectionRetryDisabled : IDbConnectionRetry
    {
        /// <summary>
        /// Same contract as DbConnectionRetry, so either can stand behind IDbConnectionRetry.
        /// </summary>
        readonly string _connectionString;

        /// <summary>
        /// Initialize a non retrying db connection provider
        /// </summary>
        /// <param name="connectionString">The db connection string</param>
        public DbConnectionRetryDisabled(string connectionString)
        {
            // Validation matches DbConnectionRetry, so swapping the two implementations does not
            // change construction failures.
            if (string.IsNullOrWhiteSpace(connectionString)) throw new ArgumentException("The connection string has not been set");

            _connectionString = connectionString;
        }

        /// <summary>
        /// Get the connection string set
        /// </summary>
        public string ConnectionString => _connectionString;
        /// <summary>
        /// Gets a DB connection to the configured sql server and allows for the process passed in to execute the process without retrying
        /// </summary>
        /// <typeparam name="TResult">The output returned from the process function</typeparam>
        /// <typeparam name="TConn">The concreate IDbConnection provider</typeparam>
        /// <param name="process">The function to use the connection in</param>
        public TResult ExecuteWithRetry<TResult, TConn>(Func<TConn, TResult> process) where TConn : System.Data.Common.DbConnection, new()
        {
            // A single attempt: any exception from Open or process reaches the caller, and the
            // connection is still disposed.
            using (var conn = new TConn())
            {
                conn.ConnectionString = _connectionString;
                conn.Open();
                return process.Invoke(conn);
            }
        }

        /// <summary>
        ///  Gets a DB connection to the configured sql server and allows for the process passed in to execute the process without retrying
        /// </summary>
        /// <typeparam name="TResult">The output returned from the process function</typeparam>
        /// <typeparam name="TConn">The concreate IDbConnection provider</typeparam>
        /// <param name="process">The function to use the connection in</param>
        public async Task<TResult> ExecuteWithRetryAsync<TResult, TConn>(Func<TConn, Task<TResult>> process) where TConn : System.Data.Common.DbConnection, new()
        {
            // No ConfigureAwait is used here, so continuations resume on the caller's
            // synchronization context.
            using (var conn = new TConn() )
            {
                conn.ConnectionString = _connectionString;
                await conn.OpenAsync();
                return await process.Invoke(conn);
            }
        }
    }
}
