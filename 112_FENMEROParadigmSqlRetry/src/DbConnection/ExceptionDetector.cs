/*
 * Decides whether a failed database call may be retried, and is used as the exception filter by
 * the retry policies in DbConnectionRetry. Null exceptions are refused, as are exceptions already
 * tagged by the circuit breaker in CreatePolicy and InvalidOperationException; every other
 * exception is accepted.
 */
using FENMERO.ParadigmSqlRetry.Policy;
using System;

namespace FENMERO.ParadigmSqlRetry.DbConnection
{
    internal static class ExceptionDetector
    {
        public static bool ShouldRetryOn(Exception ex)
        {
            if (ex == null)
                return false;
            else if (CheckAlreadyHandled(ex))
                return false;

            return CheckAllowedExceptions(ex);
        }

        private static bool CheckAllowedExceptions(Exception ex)
        {
            // The is test also refuses every subclass of InvalidOperationException.
            if (ex is InvalidOperationException)
                return false;
            return true;
        }

        private static bool CheckAlreadyHandled(Exception error)
        {
            if (error.Data.Contains(CreatePolicy.CircuitBreakerName))
            {
                bool fallbackHandled = Convert.ToBoolean(error.Data[CreatePolicy.CircuitBreakerName]);
                if (fallbackHandled)
                    return true;
            }
            return false;
        }
    }

}
