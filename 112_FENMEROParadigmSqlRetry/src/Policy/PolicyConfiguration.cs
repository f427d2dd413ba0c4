/*
 * Holds two read-only settings, whether all exceptions are retried and a retry count, which
 * default to true and 12.
 */
namespace FENMERO.ParadigmSqlRetry.Policy
{
    public class PolicyConfiguration
    {
        public PolicyConfiguration(bool retryAllExceptions = true, int retryCount = 12)
        {
            RetryAllExceptions = retryAllExceptions;
            RetryCount = retryCount;
        }
        public bool RetryAllExceptions { get; }
        public int RetryCount { get; }
    }
}
