using System.Reflection;

namespace WeltaRia.WarmStart
{
    /// <summary>
    /// Run the prejit script for a given assembly
    /// </summary>
    class WarmStartPreJIT
    {
        #region Data

        /// <summary>
        /// Store the handle to the given configuration
        /// </summary>
        private WarmStartPreJITConfiguration m_oConfiguration;

        /// <summary>
        /// Store the handle to the logger
        /// </summary>
        private IWarmStartLogger m_oLogger;

        /// <summary>
        /// Store the cancel handle
        /// </summary>
        private WarmStartCancelWrapper m_oCancelToken;

        #endregion

        #region Constants

        /// <summary>
        /// The category to log under
        /// </summary>
        private const string m_cCategory = "PreJIT";

        #endregion

        #region Constructors

        /// <summary>
        /// Construct a new instance
        /// </summary>
        /// <param name="configuration">The configuration to use</param>
        /// <param name="logger">The logger to log all messages to</param>
        /// <param name="cancelToken">Handle to indicate if we where cancelled or not</param>
        public WarmStartPreJIT(WarmStartPreJITConfiguration configuration, IWarmStartLogger logger, WarmStartCancelWrapper cancelToken)
        {
            m_oConfiguration = configuration;
            m_oLogger = logger;
            m_oCancelToken = cancelToken;
        }

        #endregion

        /// <summary>
        /// Prepare the assembly for JIT
        /// </summary>
        /// <returns>Indication of how our run went</returns>
        public WarmStartResults Run()
        {
            // The configured Assembly value is used as a display name, not a file path.
            m_oLogger.Debug($"Processing Assembly {m_oConfiguration.Assembly}", m_cCategory);
            using (var pTimer = new WarmStartTimer(m_oLogger, System.Diagnostics.TraceLevel.Verbose, (time) => { m_oLogger.Debug($"Took {time} MS to process {m_oConfiguration.HumanInformation}", m_cCategory); }))
            {
                // Assembly.Load resolves the name through normal probing, unlike LoadFrom in the
                // file-based runner. A load failure throws out of Run instead of giving an Error
                // result, though the timer still logs through the using block.
                return WarmStartHelpers.PreJitMethods(Assembly.Load(m_oConfiguration.Assembly), m_oCancelToken, m_oLogger, m_cCategory);
            }
        }
    }
}
