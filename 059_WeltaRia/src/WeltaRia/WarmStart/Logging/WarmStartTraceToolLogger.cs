using System.Diagnostics;

namespace WeltaRia.WarmStart.Logging
{
    /// <summary>
    /// Used for TraceTool logging
    /// </summary>
    internal class WarmStartTraceToolLogger : IWarmStartLogger
    {
        // 
        // Members
        //

        /// <summary>
        /// used for configuration
        /// </summary>
        private WarmStartConfiguration m_oConfiguration;   

        /// <summary>
        /// Initialize a new instance
        /// </summary>
        /// <param name="configuration">configuration to run with</param>
        public WarmStartTraceToolLogger(WarmStartConfiguration configuration)
        {
            m_oConfiguration = configuration;
        }

        /// <summary>
        /// Gets the trace level
        /// </summary>
        public TraceLevel Level
        {
            get
            {
                // The level is read live from the configuration, so changes to LogLevel take
                // effect on the next call.
                return m_oConfiguration.LogLevel;
            }
        }

        /// <summary>
        /// Logs
        /// </summary>
        public void Debug(string message, string category)
        {
            // Check
            if (this.m_oConfiguration.LogLevel >= TraceLevel.Verbose)
            {
                TraceTool.TTrace.Debug.Send(category, message);
            }
        }

        /// <summary>
        /// Nothing
        /// </summary>
        public void Dispose()
        {
        }

        /// <summary>
        /// Logs
        /// </summary>
        public void Error(string message, string category)
        {
            // Check
            if (this.m_oConfiguration.LogLevel >= TraceLevel.Error)
            {
                TraceTool.TTrace.Error.Send(category, message);
            }
        }

        /// <summary>
        /// Logs
        /// </summary>
        public void Information(string message, string category)
        {
            // Check
            if (this.m_oConfiguration.LogLevel >= TraceLevel.Info)
            {
                // Information goes to the Debug channel because only the level test tells it apart
                // from Debug.
                TraceTool.TTrace.Debug.Send(category, message);
            }
        }

        /// <summary>
        /// Logs
        /// </summary>
        public void Warning(string message, string category)
        {
            // Check
            if (this.m_oConfiguration.LogLevel >= TraceLevel.Warning)
            {
                TraceTool.TTrace.Warning.Send(category, message);
            }
        }
    }
}
