/*
 * Builds the Polly pipelines, one synchronous and one asynchronous, that DbConnectionRetry
 * executes through, each made from a retry policy it is handed. Each pipeline puts a
 * single-failure circuit breaker outermost and the retry policy inside it. When chaos testing
 * supplies an injection policy, that policy goes innermost, so injected faults are retried like
 * real ones. The breaker's break handler tags the escaping exception under CircuitBreakerName, and
 * ExceptionDetector reads that tag to stop any further retry of that exception object, for example
 * in an enclosing ExecuteWithRetry call.
 */
using FENMERO.ParadigmSqlRetry.Simmy;
using Polly;
using Polly.CircuitBreaker;
using Polly.Contrib.Simmy;
using Polly.Contrib.Simmy.Behavior;
using Polly.Retry;
using System;

namespace FENMERO.ParadigmSqlRetry.Policy
{
    internal class CreatePolicy
    {
        private readonly ChaosTesting _chaosTesting;

        public const string CircuitBreakerName = "FENMERO.ParadigmSqlRetry.Policy.CircuitBreaker";
        public CreatePolicy(ChaosConfiguration chaosConfiguration)
        {
            _chaosTesting = new ChaosTesting(chaosConfiguration);
        }

        public Polly.Policy Create(RetryPolicy retryPolicy)
        {
            Polly.Policy fallbackPolicy = CreateFallBackPolicy();

            InjectBehaviourPolicy chaosPolicy = _chaosTesting.CreateRetryChaos();
            if (chaosPolicy != null)
            {
                return  fallbackPolicy.Wrap(retryPolicy.Wrap(chaosPolicy));
            }
            else
                return  fallbackPolicy.Wrap(retryPolicy);
        }

        public AsyncPolicy CreateAsync(AsyncRetryPolicy retryPolicy)
        {
            AsyncInjectBehaviourPolicy chaosPolicy = _chaosTesting.CreateRetryChaosAsync();
            AsyncPolicy fallbackPolicy = CreateFallBackPolicyAsync();
            if (chaosPolicy != null)
            {
                return fallbackPolicy.WrapAsync(retryPolicy.WrapAsync(chaosPolicy));
            }
            else
                return fallbackPolicy.WrapAsync(retryPolicy);
        }
        /// <summary>
        /// Opens on the first exception that gets past the retry policy, meaning once retries are
        /// exhausted or refused. With a zero break duration, the next call is let through again
        /// instead of being rejected.
        /// </summary>
        private Polly.Policy CreateFallBackPolicy()
        {
            return Polly.Policy
                            .Handle<Exception>()

                            .CircuitBreaker(1,
                                            TimeSpan.Zero,
                                            ModifyException,
                                            OnReset);
        }

        private AsyncPolicy CreateFallBackPolicyAsync()
        {
            return Polly.Policy
                            .Handle<Exception>()
                            .CircuitBreakerAsync(1,
                                            TimeSpan.Zero,
                                            ModifyException,
                                            OnReset);
        }

        private void OnReset()
        {

        }

        /// <summary>
        /// The tag is added only when it is absent, because Data.Add throws on a duplicate key.
        /// That case arises when one exception escapes more than one breaker.
        /// </summary>
        private void ModifyException(Exception error, TimeSpan breaker)
        {
            if (error != null && !error.Data.Contains(CircuitBreakerName))
            {
                error.Data.Add(CircuitBreakerName, true);
            }
        }
    }
}
