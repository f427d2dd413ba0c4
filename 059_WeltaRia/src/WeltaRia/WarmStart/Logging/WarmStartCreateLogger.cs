using System;

namespace WeltaRia.WarmStart.Logging
{
    /// <summary>
    /// Used internally for creating logger
    /// </summary>
    internal static class WarmStartCreateLogger
    {
        /// <summary>
        /// Will create the correct logger
        /// </summary>
        /// <param name="configuration">configuration to run with</param>
        /// <returns>created logger</returns>
        public static IWarmStartLogger Create(WarmStartConfiguration configuration)
        {
            // Get the creator
            switch (configuration.LoggerType)
            {
                case WarmStartLoggerTypes.None:
                    {
                        return new WarmStartNoOpLogger();
                    }
                case WarmStartLoggerTypes.File:
                    {
                        // 14 is the pad width for the category column in each line.
                        return new WarmStartFileLogger(configuration, 14);
                    }
                case WarmStartLoggerTypes.TraceTool:
                    {
                        return new WarmStartTraceToolLogger(configuration);
                    }

                default:
                    // Any new logger type must be added here, or creating the logger throws.
                    throw new Exception(string.Format("Unhandled logging type {0}", configuration.LoggerType));
            }
        }
    }
}
