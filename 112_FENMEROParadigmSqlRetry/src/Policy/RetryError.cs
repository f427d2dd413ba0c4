/*
 * Carries one retry event to a listener: the exception that caused it and the wait before the next
 * attempt.
 */
using System;

namespace FENMERO.ParadigmSqlRetry.Policy
{
    public class RetryError
    {
        public RetryError(Exception error, TimeSpan currentSleepDuration)
        {
            Error = error;
            CurrentSleepDuration = currentSleepDuration;
        }
        public Exception Error { get; }
        public TimeSpan CurrentSleepDuration { get; }
    }
}
