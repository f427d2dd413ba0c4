using System.Diagnostics;

namespace WeltaRia.WarmStart.Logging
{
    /// <summary>
    /// Used for NOOP logging
    /// </summary>
    internal class WarmStartNoOpLogger : IWarmStartLogger
    {
        /// <summary>
        /// Gets the logging level, always off
        /// </summary>
        public TraceLevel Level
        {
            get
            {
                // With Off as the level, WarmStartTimer never starts timing when this logger is
                // used.
                return TraceLevel.Off;
            }
        }

        /// <summary>
        /// Nothing
        /// </summary>
        public void Debug(string message, string category)
        {
        }

        /// <summary>
        /// Nothing
        /// </summary>
        public void Dispose()
        {
        }

        /// <summary>
        /// Nothing
        /// </summary>
        public void Error(string message, string category)
        {
        }

        /// <summary>
        /// Nothing
        /// </summary>
        public void Information(string message, string category)
        {
        }

        /// <summary>
        /// Nothing
        /// </summary>
        public void Warning(string message, string category)
        {
        }
    }
}
