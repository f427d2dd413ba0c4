/*
 * Wraps an optional cancellation token so warm-start code can poll for cancellation without
 * checking for a missing token, and logs a message whenever a cancel is seen.
 */
using System.Threading;

namespace WeltaRia.WarmStart
{
    internal class WarmStartCancelWrapper
    {
        private CancellationToken? m_CancelToken;
        private IWarmStartLogger m_Logger;

        public WarmStartCancelWrapper(CancellationToken? cancelToken, IWarmStartLogger logger)
        {
            m_CancelToken = cancelToken;
            m_Logger = logger;
        }

        public bool IsCancellationRequested
        {
            get
            {
                // Without a token, work can never be cancelled.
                if (!m_CancelToken.HasValue)
                {
                    return false;
                }

                // Every poll that sees cancellation logs the message again.
                if (m_CancelToken.Value.IsCancellationRequested)
                {
                    m_Logger.Information("Processing has been canceled", "Cancel");
                    return true;
                }

                return false;
            }
        }
    }
}
