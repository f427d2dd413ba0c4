using System;
using System.Data.Common;
using System.Threading.Tasks;

namespace FENMERO.ParadigmSqlRetry.DbConnection
{
    /// <summary>
    /// Retrying DB Connection interface
    /// </summary>
    public interface IDbConnectionRetry
    {
        /// <summary>
        /// Get the set connection string
        /// </summary>
        string ConnectionString { get; }
        /// <summary>
        /// Gets a DB connection to the configured sql server and allows for the process passed in to retry a process on timeout / network errors etc
        /// </summary>
        /// <typeparam name="TResult">The output returned from the process function</typeparam>
        /// <typeparam name="TConn">The concreate IDbConnection provider</typeparam>
        /// <param name="process">The function to use the connection in</param>
        TResult ExecuteWithRetry<TResult, TConn>(Func<TConn, TResult> process) where TConn : System.Data.Common.DbConnection, new();
        /// <summary>
        /// Gets a DB connection to the configured sql server and allows for the process passed in to retry a process on timeout / network errors etc
        /// </summary>
        /// <typeparam name="TResult">The output returned from the process function</typeparam>
        /// <typeparam name="TConn">The concreate IDbConnection provider</typeparam>
        /// <param name="process">The function to use the connection in</param>
        Task<TResult> ExecuteWithRetryAsync<TResult, TConn>(Func<TConn, Task<TResult>> process) where TConn : System.Data.Common.DbConnection, new();
    }
}
