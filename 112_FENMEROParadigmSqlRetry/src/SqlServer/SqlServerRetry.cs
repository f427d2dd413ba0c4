using System;
using System.Data.SqlClient;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using Polly;
using FENMERO.ParadigmSqlRetry.Policy;
using static Polly.RetrySyntax;
using static Polly.AsyncRetrySyntax;
using FENMERO.ParadigmSqlRetry.Simmy;
using static Polly.Contrib.WaitAndRetry.Backoff;
using System.ComponentModel;

namespace FENMERO.ParadigmSqlRetry.SqlServer
{
    /// <summary>
    /// Runs caller work against SQL Server under a Polly retry policy. Every retried call opens its
    /// own connection per attempt, so work inside process must be safe to repeat from scratch.
    /// </summary>
    public class SqlServerRetry
    {
        private readonly Action<RetryError> _onRetryError;
        private readonly Polly.Policy _sqlRetryPolicy;
        private readonly AsyncPolicy _sqlRetryAsyncPolicy;
        private readonly String _sqlServerConnectionString;

        /// <summary>
        /// The safe sql connection string.
        /// </summary>
        public String ConnectionString { get { return _sqlServerConnectionString; } }

        /// <summary>
        /// Set once the connection string passes validation; it is not synchronised, so concurrent
        /// first calls may each validate, which is harmless.
        /// </summary>
        private bool _validSettings = false;

        /// <summary>
        /// Creates a class ready for sql execution with retry.
        /// </summary>
        /// <example>
        /// Check dataRow: 
        ///   String query = "SELECT LEFT(REPLACE(@@VERSION, 'Microsoft ', ''), 3) + ' ' + RIGHT(@@VERSION, LEN(@@VERSION) - CHARINDEX('_', @@VERSION) +1)";
        ///   String version = retry.ExecuteWithRetry(conn => conn.QueryFirstOrDefault&ltString&gt(query));
        /// Check success: retry.ExecuteWithRetry(conn => conn.Execute(@"IF (OBJECT_ID('dbo.dapperTest') is null) BEGIN RETURN END DROP TABLE dbo.dapperTest"));
        /// </example>
        
        public SqlServerRetry() : this(String.Empty, null)
        {
        }
        /// <summary>
        /// Creates a class ready for sql execution with retry, without a retry logger.
        /// </summary>
        /// <param name="sqlServerConnectionString">The destination sql connection string.</param>
        public SqlServerRetry(String sqlServerConnectionString) : this(sqlServerConnectionString, null)
        {
        }
        /// <summary>
        /// Creates a class ready for sql execution with retry.
        /// </summary>
        /// <param name="sqlServerConnectionString">The destination sql connection string.</param>
        /// <param name="onRetryError">Optional error retry logger.</param>
        public SqlServerRetry(String sqlServerConnectionString, Action<RetryError> onRetryError) : this(sqlServerConnectionString, onRetryError, true, 8, false, 0, false)
        {
        }
        /// <summary>
        /// Creates a class ready for sql execution with retry.
        /// </summary>
        /// <param name="sqlServerConnectionString">The destination sql connection string.</param>
        /// <param name="onRetryError">Optional error retry logger.</param>
        /// <param name="retryAllExceptions">Determines whether any exceptions thrown are retried or only a specific list that are known to be transient events.</param>
        /// <param name="retryCount">The number of times to retry the process.</param>
        public SqlServerRetry(String sqlServerConnectionString, Action<RetryError> onRetryError, bool retryAllExceptions = true, int retryCount = 8) : this(sqlServerConnectionString, onRetryError, retryAllExceptions, retryCount, false, 0, false)
        {
        }
        /// <summary>
        /// Creates a class ready for sql execution with retry.
        /// </summary>
        /// <param name="sqlServerConnectionString">The destination sql connection string.</param>
        /// <param name="onRetryError">Optional error retry logger.</param>
        /// <param name="retryAllExceptions">Determines whether any exceptions thrown are retried or only a specific list that are known to be transient events.</param>
        /// <param name="retryCount">The number of times to retry the process.</param>
        /// <param name="enableChaos">Whether to include errors in the policy execution.</param>
        /// <param name="chaosRate">The chaos injection rate.</param>
        public SqlServerRetry(String sqlServerConnectionString, Action<RetryError> onRetryError, bool retryAllExceptions = true, int retryCount = 8, bool enableChaos = false, double chaosRate = 0, bool chaosfailAtMostOnce = false)
        {
            // Not validated here; an empty or whitespace string is only rejected by CheckSettings
            // on the first execute call.
            _sqlServerConnectionString = sqlServerConnectionString;
            _onRetryError = onRetryError;

            // Chaos settings are passed to CreatePolicy, which wraps the retry policies below;
            // with chaos disabled the wrapping is expected to leave retry behaviour alone.
            var contextCreator = new CreatePolicy(new ChaosConfiguration(enableChaos, chaosRate, chaosfailAtMostOnce));

            //create some random jitter on retries and cap the max retry amount in seconds.
            var maxRetry = TimeSpan.FromSeconds(15);
            var retryDelay = TimeSpan.FromSeconds(1);
            var retryAttempts = retryCount;
            // Decorrelated jitter produces retryCount delays that grow from about 1 second; each
            // is clamped to 15 seconds, so eight retries wait at most 8 × 15 = 120 seconds in
            // total. fastFirst makes the first retry immediate when chaosfailAtMostOnce is set.
            var retryTimes = DecorrelatedJitterBackoffV2(retryDelay, retryAttempts, fastFirst: chaosfailAtMostOnce)
                .Select(s => TimeSpan.FromTicks(Math.Min(s.Ticks, maxRetry.Ticks)));

            // An exception is retried when the detector approves it, when it is any
            // TimeoutException, or when an inner Win32Exception passes the detector. OnRetry runs
            // before each wait.
            var retryPolicy = Polly.Policy.Handle<Exception>(exception => SqlServerTransientExceptionDetector.ShouldRetryOn(exception, retryAllExceptions)).Or<TimeoutException>().OrInner<Win32Exception>(exception => SqlServerTransientExceptionDetector.ShouldRetryOn(exception, retryAllExceptions)).WaitAndRetry(retryTimes, OnRetry);
            // Same rules as the sync policy; both are built from one retryTimes sequence, so each
            // gets the same jitter settings and cap.
            var asyncRetryPolicy = Polly.Policy.Handle<Exception>(exception => SqlServerTransientExceptionDetector.ShouldRetryOn(exception, retryAllExceptions)).Or<TimeoutException>().OrInner<Win32Exception>(exception => SqlServerTransientExceptionDetector.ShouldRetryOn(exception, retryAllExceptions)).WaitAndRetryAsync(retryTimes, OnRetry);

            // Sync and async policies are kept apart because Polly runs sync delegates only on a
            // sync policy and async delegates only on an async policy.
            _sqlRetryPolicy = contextCreator.Create(retryPolicy);
            _sqlRetryAsyncPolicy = contextCreator.CreateAsync(asyncRetryPolicy);
        }

        /// <summary>
        /// Executes a process with sql connection management and retry.
        /// </summary>
        /// <typeparam name="TResult">Your process return result.</typeparam>
        /// <param name="process">Your process to execute with retry.</param>
        public TResult ExecuteWithRetry<TResult>(Func<SqlConnection, TResult> process)
        {
            CheckSettings();

            // The connection is made and opened inside the retried delegate, so a dropped or
            // failed connection is replaced on the next attempt rather than reused.
            return _sqlRetryPolicy.Execute(() => {
                using (var conn = new SqlConnection(_sqlServerConnectionString))
                {
                    // A failure to open counts as a failed attempt and goes through the same retry
                    // rules as the process.
                    conn.Open();
                    var result = process(conn);
                    return result;
                }
            });
        }

        /// <summary>
        /// Executes a process with sql connection management and retry.
        /// </summary>
        /// <typeparam name="TResult">Your process return result.</typeparam>
        /// <param name="process">Your process to execute with retry. This version uses Microsoft.Data.SqlClient.SqlConnection.</param>
        public TResult ExecuteWithRetryMS<TResult>(Func<Microsoft.Data.SqlClient.SqlConnection, TResult> process)
        {
            CheckSettings();

            return _sqlRetryPolicy.Execute(() => {
                using (var conn = new Microsoft.Data.SqlClient.SqlConnection(_sqlServerConnectionString))
                {
                    conn.Open();
                    var result = process(conn);
                    return result;
                }
            });
        }

        /// <summary>
        /// Executes an asynchronous process with sql connection management and retry.
        /// </summary>
        /// <param name="process">Your asynchronous process to execute with retry. No result return.</param>
        /// <param name="cancellationToken">The standard c# cancellation token used for async processes.</param>
        public async Task ExecuteWithRetryAsync(Func<SqlConnection, CancellationToken, Task> process, CancellationToken cancellationToken = default(CancellationToken))
        {
            CheckSettings();

            // The caller's token goes to Polly, which passes it on as ct; cancelling it stops the
            // waits between retries as well as the open and the process.
            await _sqlRetryAsyncPolicy.ExecuteAsync(async ct => {
                using (var conn = new SqlConnection(_sqlServerConnectionString))
                {
                    await conn.OpenAsync(ct);
                    await process(conn, ct);
                }
            }, cancellationToken);
        }

        /// <summary>
        /// Executes an asynchronous process with sql connection management and retry.
        /// </summary>
        /// <param name="process">Your asynchronous process to execute with retry. No result return. This version uses Microsoft.Data.SqlClient.SqlConnection.</param>
        /// <param name="cancellationToken">The standard c# cancellation token used for async processes.</param>
        public async Task ExecuteWithRetryMSAsync(Func<Microsoft.Data.SqlClient.SqlConnection, CancellationToken, Task> process, CancellationToken cancellationToken = default(CancellationToken))
        {
            CheckSettings();

            await _sqlRetryAsyncPolicy.ExecuteAsync(async ct => {
                using (var conn = new Microsoft.Data.SqlClient.SqlConnection(_sqlServerConnectionString))
                {
                    await conn.OpenAsync(ct);
                    await process(conn, ct);
                }
            }, cancellationToken);
        }

        /// <summary>
        /// Executes an asynchronous process with sql connection management and retry.
        /// </summary>
        /// <param name="process">Your asynchronous process to execute with retry. No result return.</param>
        public async Task ExecuteWithRetryAsync(Func<SqlConnection, Task> process)
        {
            CheckSettings();

            // This overload has no token, so neither the open, the process nor the retry waits can
            // be cancelled.
            await _sqlRetryAsyncPolicy.ExecuteAsync(async () => {
                using (var conn = new SqlConnection(_sqlServerConnectionString))
                {
                    await conn.OpenAsync();
                    await process(conn);
                }
            });
        }

        /// <summary>
        /// Executes an asynchronous process with sql connection management and retry.
        /// </summary>
        /// <param name="process">Your asynchronous process to execute with retry. No result return. This version uses Microsoft.Data.SqlClient.SqlConnection.</param>
        public async Task ExecuteWithRetryMSAsync(Func<Microsoft.Data.SqlClient.SqlConnection, Task> process)
        {
            CheckSettings();

            await _sqlRetryAsyncPolicy.ExecuteAsync(async () => {
                using (var conn = new Microsoft.Data.SqlClient.SqlConnection(_sqlServerConnectionString))
                {
                    await conn.OpenAsync();
                    await process(conn);
                }
            });
        }

        /// <summary>
        /// Executes an asynchronous process with sql connection management and retry.
        /// </summary>
        /// <typeparam name="TResult">Your process return result.</typeparam>
        /// <param name="process">Your asynchronous process to execute with retry. Give a result return.</param>
        /// <param name="cancellationToken">The standard c# cancellation token used for async processes.</param>
        public async Task<TResult> ExecuteWithRetryAsync<TResult>(Func<SqlConnection, CancellationToken, Task<TResult>> process, CancellationToken cancellationToken = default(CancellationToken))
        {
            CheckSettings();

            // Awaiting inside the using keeps the connection open until the process task finishes;
            // returning the task without awaiting would dispose the connection first.
            var task = await _sqlRetryAsyncPolicy.ExecuteAsync<TResult>(async ct => {
                using (var conn = new SqlConnection(_sqlServerConnectionString))
                {
                    await conn.OpenAsync(ct);
                    return await process(conn, ct);
                }
            }, cancellationToken);

            return task;
        }

        /// <summary>
        /// Executes an asynchronous process with sql connection management and retry.
        /// </summary>
        /// <typeparam name="TResult">Your process return result.</typeparam>
        /// <param name="process">Your asynchronous process to execute with retry. Give a result return. This version uses Microsoft.Data.SqlClient.SqlConnection.</param>
        /// <param name="cancellationToken">The standard c# cancellation token used for async processes.</param>
        public async Task<TResult> ExecuteWithRetryMSAsync<TResult>(Func<Microsoft.Data.SqlClient.SqlConnection, CancellationToken, Task<TResult>> process, CancellationToken cancellationToken = default(CancellationToken))
        {
            CheckSettings();

            var task = await _sqlRetryAsyncPolicy.ExecuteAsync<TResult>(async ct => {
                using (var conn = new Microsoft.Data.SqlClient.SqlConnection(_sqlServerConnectionString))
                {
                    await conn.OpenAsync(ct);
                    return await process(conn, ct);
                }
            }, cancellationToken);

            return task;
        }

        /// <summary>
        /// Executes an asynchronous process with sql connection management and retry.
        /// </summary>
        /// <typeparam name="TResult">Your process return result.</typeparam>
        /// <param name="process">Your asynchronous process to execute with retry. Give a result return.</param>
        public async Task<TResult> ExecuteWithRetryAsync<TResult>(Func<SqlConnection, Task<TResult>> process)
        {
            CheckSettings();

            var task = await _sqlRetryAsyncPolicy.ExecuteAsync<TResult>(async () => {
                using (var conn = new SqlConnection(_sqlServerConnectionString))
                {
                    await conn.OpenAsync();
                    return await process(conn);
                }
            });

            return task;
        }

        /// <summary>
        /// Executes an asynchronous process with sql connection management and retry.
        /// </summary>
        /// <typeparam name="TResult">Your process return result.</typeparam>
        /// <param name="process">Your asynchronous process to execute with retry. Give a result return. This version uses Microsoft.Data.SqlClient.SqlConnection.</param>
        public async Task<TResult> ExecuteWithRetryMSAsync<TResult>(Func<Microsoft.Data.SqlClient.SqlConnection, Task<TResult>> process)
        {
            CheckSettings();

            var task = await _sqlRetryAsyncPolicy.ExecuteAsync<TResult>(async () => {
                using (var conn = new Microsoft.Data.SqlClient.SqlConnection(_sqlServerConnectionString))
                {
                    await conn.OpenAsync();
                    return await process(conn);
                }
            });

            return task;
        }

        /// <summary>
        /// Executes a process with sql connection management and retry.
        /// </summary>
        /// <param name="process">Your process execute with retry. No result return.</param>
        public void ExecuteWithRetry(Action<SqlConnection> process)
        {
            CheckSettings();

            _sqlRetryPolicy.Execute(() =>
            {
                using (var conn = new SqlConnection(_sqlServerConnectionString))
                {
                    conn.Open();
                    process(conn);
                }
            });
        }

        /// <summary>
        /// Executes a process with sql connection management and retry.
        /// </summary>
        /// <param name="process">Your process execute with retry. No result return. This version uses Microsoft.Data.SqlClient.SqlConnection.</param>
        public void ExecuteWithRetryMS(Action<Microsoft.Data.SqlClient.SqlConnection> process)
        {
            CheckSettings();

            _sqlRetryPolicy.Execute(() =>
            {
                using (var conn = new Microsoft.Data.SqlClient.SqlConnection(_sqlServerConnectionString))
                {
                    conn.Open();
                    process(conn);
                }
            });
        }

        /// <summary>
        /// Executes a process with sql connection and transaction management and retry.
        /// </summary>
        /// <typeparam name="TResult">Your process return result.</typeparam>
        /// <param name="process">Your process to execute with retry.</param>
        public TResult ExecuteWithRetry<TResult>(Func<SqlConnection, SqlTransaction, TResult> process)
        {
            CheckSettings();

            return _sqlRetryPolicy.Execute(() => {
                using (var conn = new SqlConnection(_sqlServerConnectionString))
                {
                    conn.Open();
                    // Commit runs only when process returns normally; if it throws, disposing the
                    // transaction rolls it back before the next attempt, so a retry never sees
                    // half-applied work.
                    using (var trans = conn.BeginTransaction())
                    {
                        var result = process(conn, trans);
                        // A failure during Commit is also retried, so the process may run again
                        // even when the server applied the first commit.
                        trans.Commit();
                        return result;
                    }
                }
            });
        }

        /// <summary>
        /// Executes a process with sql connection and transaction management and retry.
        /// </summary>
        /// <typeparam name="TResult">Your process return result.</typeparam>
        /// <param name="process">Your process to execute with retry. This version uses Microsoft.Data.SqlClient.SqlConnection.</param>
        public TResult ExecuteWithRetryMS<TResult>(Func<Microsoft.Data.SqlClient.SqlConnection, Microsoft.Data.SqlClient.SqlTransaction, TResult> process)
        {
            CheckSettings();

            return _sqlRetryPolicy.Execute(() => {
                using (var conn = new Microsoft.Data.SqlClient.SqlConnection(_sqlServerConnectionString))
                {
                    conn.Open();
                    using (var trans = conn.BeginTransaction())
                    {
                        var result = process(conn, trans);
                        trans.Commit();
                        return result;
                    }
                }
            });
        }

        /// <summary>
        /// Executes a process with sql connection and transaction management and retry.
        /// </summary>
        /// <param name="process">Your process to execute with retry.</param>
        public void ExecuteWithRetry(Action<SqlConnection, SqlTransaction> process)
        {
            CheckSettings();

            _sqlRetryPolicy.Execute(() => {
                using (var conn = new SqlConnection(_sqlServerConnectionString))
                {
                    conn.Open();
                    using (var trans = conn.BeginTransaction())
                    {
                        process(conn, trans);
                        trans.Commit();
                    }
                }
            });
        }

        /// <summary>
        /// Executes a process with sql connection and transaction management and retry.
        /// </summary>
        /// <param name="process">Your process to execute with retry. This version uses Microsoft.Data.SqlClient.SqlConnection.</param>
        public void ExecuteWithRetryMS(Action<Microsoft.Data.SqlClient.SqlConnection, Microsoft.Data.SqlClient.SqlTransaction> process)
        {
            CheckSettings();

            _sqlRetryPolicy.Execute(() => {
                using (var conn = new Microsoft.Data.SqlClient.SqlConnection(_sqlServerConnectionString))
                {
                    conn.Open();
                    using (var trans = conn.BeginTransaction())
                    {
                        process(conn, trans);
                        trans.Commit();
                    }
                }
            });
        }

        /// <summary>
        /// Executes an asynchronous process with sql connection and transaction management and retry.
        /// </summary>
        /// <typeparam name="TResult">Your process return result.</typeparam>
        /// <param name="process">Your asynchronous process to execute with retry.</param>
        /// <param name="cancellationToken">The standard c# cancellation token used for async processes.</param>
        public async Task<TResult> ExecuteWithRetryAsync<TResult>(Func<SqlConnection, SqlTransaction, CancellationToken, Task<TResult>> process, CancellationToken cancellationToken = default(CancellationToken))
        {
            CheckSettings();

            var task = await _sqlRetryAsyncPolicy.ExecuteAsync<TResult>(async ct => {
                using (var conn = new SqlConnection(_sqlServerConnectionString))
                {
                    await conn.OpenAsync(ct);
                    // BeginTransaction is synchronous here even in the async path; the process
                    // gets the same transaction it must attach to each command.
                    using (var trans = conn.BeginTransaction())
                    {
                        var result = await process(conn, trans, ct);
                        trans.Commit();
                        return result;
                    }
                }
            }, cancellationToken);

            return task;
        }

        /// <summary>
        /// Executes an asynchronous process with sql connection and transaction management and retry.
        /// </summary>
        /// <typeparam name="TResult">Your process return result.</typeparam>
        /// <param name="process">Your asynchronous process to execute with retry. This version uses Microsoft.Data.SqlClient.SqlConnection.</param>
        /// <param name="cancellationToken">The standard c# cancellation token used for async processes.</param>
        public async Task<TResult> ExecuteWithRetryMSAsync<TResult>(Func<Microsoft.Data.SqlClient.SqlConnection, Microsoft.Data.SqlClient.SqlTransaction, CancellationToken, Task<TResult>> process, CancellationToken cancellationToken = default(CancellationToken))
        {
            CheckSettings();

            var task = await _sqlRetryAsyncPolicy.ExecuteAsync<TResult>(async ct => {
                using (var conn = new Microsoft.Data.SqlClient.SqlConnection(_sqlServerConnectionString))
                {
                    await conn.OpenAsync(ct);
                    using (var trans = conn.BeginTransaction())
                    {
                        var result = await process(conn, trans, ct);
                        trans.Commit();
                        return result;
                    }
                }
            }, cancellationToken);

            return task;
        }

        /// <summary>
        /// Executes an asynchronous process with sql connection and transaction management and retry.
        /// </summary>
        /// <typeparam name="TResult">Your process return result.</typeparam>
        /// <param name="process">Your asynchronous process to execute with retry.</param>
        public async Task<TResult> ExecuteWithRetryAsync<TResult>(Func<SqlConnection, SqlTransaction, Task<TResult>> process)
        {
            CheckSettings();

            var task = await _sqlRetryAsyncPolicy.ExecuteAsync<TResult>(async () => {
                using (var conn = new SqlConnection(_sqlServerConnectionString))
                {
                    await conn.OpenAsync();
                    using (var trans = conn.BeginTransaction())
                    {
                        var result = await process(conn, trans);
                        trans.Commit();
                        return result;
                    }
                }
            });

            return task;
        }

        /// <summary>
        /// Executes an asynchronous process that returns nothing, with sql connection and transaction management and retry.
        /// </summary>
        /// <param name="process">Your asynchronous process to execute with retry.</param>
        public async Task ExecuteWithRetryAsync(Func<SqlConnection, SqlTransaction, Task> process)
        {
            await ExecuteWithRetryAsync<bool>(async (conn, trans) => { await process(conn, trans); return true; });
        }

        /// <summary>
        /// Executes an asynchronous process with sql connection and transaction management and retry.
        /// </summary>
        /// <typeparam name="TResult">Your process return result.</typeparam>
        /// <param name="process">Your asynchronous process to execute with retry. This version uses Microsoft.Data.SqlClient.SqlConnection.</param>
        public async Task<TResult> ExecuteWithRetryMSAsync<TResult>(Func<Microsoft.Data.SqlClient.SqlConnection, Microsoft.Data.SqlClient.SqlTransaction, Task<TResult>> process)
        {
            CheckSettings();

            var task = await _sqlRetryAsyncPolicy.ExecuteAsync<TResult>(async () => {
                using (var conn = new Microsoft.Data.SqlClient.SqlConnection(_sqlServerConnectionString))
                {
                    await conn.OpenAsync();
                    using (var trans = conn.BeginTransaction())
                    {
                        var result = await process(conn, trans);
                        trans.Commit();
                        return result;
                    }
                }
            });

            return task;
        }

        /// <summary>
        /// Executes a process with on demand sql connection management and retry.
        /// </summary>
        /// <param name="process">Your process to execute with retry.</param>
        public TResult ExecuteWithRetry<TResult>(Func<OnDemandConnection, TResult> process)
        {
            CheckSettings();

            return _sqlRetryPolicy.Execute(() => {
                // The connection opens only if process reads Connection; each attempt gets a new
                // wrapper, and disposing it closes any connection opened during that attempt.
                using (var conn = new OnDemandConnection(_sqlServerConnectionString))
                {
                    var result = process(conn);
                    return result;
                }
            });
        }

        /// <summary>
        /// Executes a process with on demand sql connection management and retry.
        /// </summary>
        /// <param name="process">Your process to execute with retry.</param>
        public void ExecuteWithRetry(Action<OnDemandConnection> process)
        {
            CheckSettings();

            _sqlRetryPolicy.Execute(() => {
                using (var conn = new OnDemandConnection(_sqlServerConnectionString))
                {
                    process(conn);
                }
            });
        }

        /// <summary>
        /// Executes a process with retry on a supplied on demand connection.
        /// </summary>
        /// <param name="conn">A reusable on demand connection object.</param>
        /// <param name="process">Your process to execute with retry.</param>
        public void ExecuteWithRetry(OnDemandConnection conn, Action<OnDemandConnection> process)
        {
            // CheckSettings is skipped because the caller supplies the connection. The same conn
            // is reused on every attempt, so a broken wrapped connection stays broken unless the
            // caller resets it.
            _sqlRetryPolicy.Execute(() => {
                process(conn);
            });
        }

        /// <summary>
        /// Executes a process without any retry logic. The process uses sql connection management and does not have a result.
        /// </summary>
        /// <param name="process">Your process to execute.</param>
        public void Execute(Action<SqlConnection> process)
        {
            CheckSettings();

            // No retry policy here: any failure to open or run goes straight to the caller.
            using (var conn = new SqlConnection(_sqlServerConnectionString))
            {
                conn.Open();
                process(conn);
            }
        }

        /// <summary>
        /// Executes a process without any retry logic. The process uses sql connection management and does not have a result.
        /// </summary>
        /// <param name="process">Your process to execute. This version uses Microsoft.Data.SqlClient.SqlConnection.</param>
        public void ExecuteMS(Action<Microsoft.Data.SqlClient.SqlConnection> process)
        {
            CheckSettings();

            using (var conn = new Microsoft.Data.SqlClient.SqlConnection(_sqlServerConnectionString))
            {
                conn.Open();
                process(conn);
            }
        }

        /// <summary>
        /// Executes a process without any retry logic. The process uses sql connection management and has a result.
        /// </summary>
        /// <typeparam name="TResult">Your process return result.</typeparam>
        /// <param name="process">Your process to execute.</param>
        public TResult Execute<TResult>(Func<SqlConnection, TResult> process)
        {
            CheckSettings();

            using (var conn = new SqlConnection(_sqlServerConnectionString))
            {
                conn.Open();
                var result = process(conn);
                return result;
            }
        }

        /// <summary>
        /// Executes a process without any retry logic. The process uses sql connection management and has a result.
        /// </summary>
        /// <typeparam name="TResult">Your process return result.</typeparam>
        /// <param name="process">Your process to execute. This version uses Microsoft.Data.SqlClient.SqlConnection.</param>
        public TResult ExecuteMS<TResult>(Func<Microsoft.Data.SqlClient.SqlConnection, TResult> process)
        {
            CheckSettings();

            using (var conn = new Microsoft.Data.SqlClient.SqlConnection(_sqlServerConnectionString))
            {
                conn.Open();
                var result = process(conn);
                return result;
            }
        }

        private void OnRetry(Exception error, TimeSpan currentSleepDuration, Context context)
        {
            // The callback is optional; when it is null, retries still happen but are not
            // reported.
            _onRetryError?.Invoke(new RetryError(error, currentSleepDuration));
        }

        /// <summary>
        /// Throws ArgumentException on a null, empty or whitespace connection string. Only a
        /// passing check is cached, so a failing one throws on every call.
        /// </summary>
        private void CheckSettings()
        {
            if (_validSettings)
            {
                return;
            }
            if (string.IsNullOrWhiteSpace(_sqlServerConnectionString))
            {
                throw new ArgumentException("The sql connection string has not been set");
            }
            _validSettings = true;
        }
    }
}
