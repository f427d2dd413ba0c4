using Polly;
using FENMERO.ParadigmSqlRetry.Policy;
using FENMERO.ParadigmSqlRetry.Simmy;
using System;
using System.Data.Common;
using System.Threading.Tasks;
using System.Linq;
using Polly.Contrib.WaitAndRetry;

namespace FENMERO.ParadigmSqlRetry.DbConnection
{
    /// <summary>
    /// Implementation to either retry only DB connections or retry DB connections and subsequent SQLCommand executions
    /// </summary>
    public class DbConnectionRetry : IDbConnectionRetry
    {
        private readonly Action<RetryError> _onRetryError;
        private readonly Polly.Policy _retryPolicy;
        private readonly Polly.AsyncPolicy _retryAsyncPolicy;
        private readonly string _connectionString;

        /// <summary>
        /// Initialize a retrying db connection provider
        /// </summary>
        /// <param name="connectionString">The db connection string</param>
        /// <param name="onRetryError">A function to allow passing in classes that can listen for retry event changes (i.e. DotNetAppender for logging)</param>
        public DbConnectionRetry(string connectionString, Action<RetryError> onRetryError) :
            this(connectionString, onRetryError, retryCount: 8, enableChaos: false, chaosRate:0, chaosfailAtMostOnce:false)
        {
        }

        /// <summary>
        /// Initialize a retrying db connection provider
        /// </summary>
        /// <param name="connectionString">The db connection string</param>
        /// <param name="onRetryError">A function to allow passing in classes that can listen for retry event changes (i.e. DotNetAppender for logging)</param>
        /// <param name="retryCount">The number of retries to attempt</param>
        public DbConnectionRetry(string connectionString, Action<RetryError> onRetryError, int retryCount = 8) :
            this(connectionString, onRetryError, retryCount: retryCount, enableChaos: false, chaosRate: 0, chaosfailAtMostOnce: false)
        {
        }


        /// <summary>
        /// Initialize a retrying db connection provider
        /// </summary>
        /// <param name="connectionString">The db connection string</param>
        /// <param name="onRetryError">A function to allow passing in classes that can listen for retry event changes (i.e. DotNetAppender for logging)</param>
        /// <param name="retryCount">The number of retries to attempt</param>
        ///<param name="enableChaos">Indicate whether to inject errors into sql queries </param>
        ///<param name="chaosRate">The rate at which errors are injected </param>
        ///<param name="chaosfailAtMostOnce">Indicate whether to generate error only once during the retries </param>
        public DbConnectionRetry(string connectionString, Action<RetryError> onRetryError, int retryCount = 8, bool enableChaos = false, double chaosRate = 0, bool chaosfailAtMostOnce = false)
        {
            // Fails at construction, not on first use; null, empty and whitespace are all
            // rejected.
            if (string.IsNullOrWhiteSpace(connectionString)) throw new ArgumentException("The connection string has not been set");

            _connectionString = connectionString;
            // Optional: null means retries happen without any notification.
            _onRetryError = onRetryError;

            var chaosConfiguration = new ChaosConfiguration(enableChaos, chaosRate, chaosfailAtMostOnce);

            var policyCreationDelegation = new CreatePolicy(chaosConfiguration);




            // Each wait is capped at 15 s; e.g. a jittered 22 s becomes 15 s, so the longest
            // possible total wait is retryCount × 15 s, which is 120 s with the default of 8.
            TimeSpan maxDelayForWaitAndRetry = TimeSpan.FromSeconds(15);
            TimeSpan delayForWaitAndRetry = TimeSpan.FromSeconds(1);
            int maxRetryAttempts = retryCount;



            // Decorrelated jitter around a 1 s median first delay. fastFirst is tied to
            // chaosfailAtMostOnce, making the first retry immediate in that mode.
            var delay = Backoff.DecorrelatedJitterBackoffV2(delayForWaitAndRetry, retryCount:maxRetryAttempts, fastFirst:chaosfailAtMostOnce)
                    .Select(s => TimeSpan.FromTicks(Math.Min(s.Ticks, maxDelayForWaitAndRetry.Ticks)));


            // Retries anything ShouldRetryOn allows, plus timeouts and inner Win32Exceptions, e.g.
            // network errors wrapped inside a SqlException.
            var retryPolicy =  Polly.Policy
                                    .Handle<Exception>(exception => ExceptionDetector.ShouldRetryOn(exception))
                                    .Or<TimeoutException>()
                                    .OrInner<System.ComponentModel.Win32Exception>(exception => ExceptionDetector.ShouldRetryOn(exception))
                                    .WaitAndRetry(delay, (error, currentSleepDuration, context) => OnRetry(error, currentSleepDuration, context));


            var retryPolicyAsync =  Polly.Policy
                                            .Handle<Exception>(exception => ExceptionDetector.ShouldRetryOn(exception))
                                            .Or<TimeoutException>()
                                            .OrInner<System.ComponentModel.Win32Exception>(exception => ExceptionDetector.ShouldRetryOn(exception))
                                            .WaitAndRetryAsync(delay, (error, currentSleepDuration, context) => OnRetry(error, currentSleepDuration, context));



            // The sync and async policies share the same delay sequence and chaos configuration
            // but are separate policy instances.
            _retryPolicy = policyCreationDelegation.Create(retryPolicy);
            _retryAsyncPolicy = policyCreationDelegation.CreateAsync(retryPolicyAsync);
        }

        /// <summary>
        /// Get the set connection string
        /// </summary>
        public string ConnectionString => _connectionString;
        /// <summary>
        /// Gets a DB connection to the configured sql server and allows for the process passed in to retry a process on timeout / network errors etc
        /// </summary>
        /// <typeparam name="TResult">The output returned from the process function</typeparam>
        /// <typeparam name="TConn">The concreate IDbConnection provider</typeparam>
        /// <param name="process">The function to use the connection in</param>
        public TResult ExecuteWithRetry<TResult, TConn>(Func<TConn, TResult> process) where TConn : System.Data.Common.DbConnection, new()
        {
            return _retryPolicy.Execute(() =>
            {
                // A new connection is created and opened on every attempt, so a failed or broken
                // connection is never reused; process must not keep conn after returning.
                using (var conn = new TConn())
                {
                    conn.ConnectionString = _connectionString;
                    conn.Open();
                    // Both opening and process run inside the policy, so failures from either are
                    // retried and process must be safe to repeat.
                    return process.Invoke(conn);
                }
            });
        }

        /// <summary>
        /// Gets a DB connection to the configured sql server and allows for the process passed in to retry a process asynchronously on timeout / network errors etc
        /// </summary>
        /// <typeparam name="TResult">The output returned from the process function</typeparam>
        /// <typeparam name="TConn">The concreate IDbConnection provider</typeparam>
        /// <param name="process">The function to use the connection in</param>
        public async Task<TResult> ExecuteWithRetryAsync<TResult, TConn>(Func<TConn, Task<TResult>> process) where TConn : System.Data.Common.DbConnection, new()
        {
            // The whole lambda is retried, so the connection is disposed and reopened on every
            // attempt.
            return await _retryAsyncPolicy.ExecuteAsync<TResult>(async () =>
            {
                using (var conn = new TConn())
                {
                    conn.ConnectionString = _connectionString;
                    await conn.OpenAsync();
                    return await process.Invoke(conn);
                }
            });
        }

        private void OnRetry(Exception error, TimeSpan currentSleepDuration, Context context)
        {
            // Runs before Polly sleeps for currentSleepDuration; an exception thrown by the
            // listener escapes the retry loop.
            _onRetryError?.Invoke(new RetryError(error, currentSleepDuration));
        }
    }
}
