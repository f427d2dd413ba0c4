using System;
using System.Linq;
using System.Reflection;

namespace WeltaRia.WarmStart
{
	///<summary>
	/// Run the PreJITPK script to JIT down assemblies
    /// In this way when we need some ngens they are cached not just for future launches, but 
    /// for launches in this process
	///</summary>
    class WarmStartPreJITPK
    {
        #region Data

		///<summary>
		/// Handle on the configuration details
		///</summary>
        private WarmStartPreJITPKConfiguration m_oConfiguration;

		///<summary>
		/// Handle on the logger
		///</summary>
        private IWarmStartLogger m_oLogger;

		///<summary>
		/// Handle on the canceler
		///</summary>
        private WarmStartCancelWrapper m_oCancelToken;

        #endregion

        #region Constants

		///<summary>
		/// Define the log category we will log under
		///</summary>
        private const string m_cCategory = "PreJITPK";

        #endregion

        #region Constructors

		///<summary>
		/// Construct a new class
		///</summary>
        /// <param name="configuration">Our configuration details</param>
        /// <param name="logger">Our logger</param>
        /// <param name="cancelToken">The cancellation hander</param>
        public WarmStartPreJITPK(WarmStartPreJITPKConfiguration configuration, IWarmStartLogger logger, WarmStartCancelWrapper cancelToken)
        {
            m_oConfiguration = configuration;
            m_oLogger = logger;
            m_oCancelToken = cancelToken;
        }

        #endregion

		///<summary>
		/// Run
		///</summary>
        /// <returns>How we faired, success, warning or error</returns>
        public WarmStartResults Run()
        {
            // An empty file list gives Warning so an empty configuration is visible.
            if (m_oConfiguration.Files.Count() > 0)
            {
                var bRet = WarmStartResults.Success;
                // Cancellation is not checked between files. PreJitMethods returns Unknown at the
                // first type of each later file instead.
                foreach (var pFile in m_oConfiguration.Files)
                {
                    m_oLogger.Debug($"Processing Assembly {pFile}", m_cCategory);
                    using (var pTimer = new WarmStartTimer(m_oLogger, System.Diagnostics.TraceLevel.Verbose, (time) => { m_oLogger.Debug($"Took {time} MS to process {pFile}", m_cCategory); }))
                    {
                        try
                        {
                            // LoadFrom takes a file path, so each entry must point at an assembly
                            // on disk.
                            var bRetTemp = WarmStartHelpers.PreJitMethods(Assembly.LoadFrom(pFile), m_oCancelToken, m_oLogger, m_cCategory);
                            // Error outranks Warning, and Warning outranks Success. Unknown from a
                            // cancelled file leaves the result as it was, so a cancelled run can
                            // still report Success.
                            if (bRetTemp == WarmStartResults.Error)
                            {
                                bRet = WarmStartResults.Error;     //set bad
                            }
                            else if ((bRetTemp == WarmStartResults.Warning) && (bRet != WarmStartResults.Error))
                            {
                                bRet = WarmStartResults.Warning;   //set bad only if we are not bad alreay
                            }
                        }
                        catch (System.Threading.ThreadAbortException)
                        {
                            throw;
                        }
                        catch (Exception ex)
                        {
                            // A file that fails to load or prepare marks the run Error, but the
                            // remaining files are still processed.
                            m_oLogger.Error(ex.ToString(), m_cCategory);
                            bRet = WarmStartResults.Error;
                        }
                    }
                }
                return bRet;
            }
            else
            {
                m_oLogger.Warning($"No data returned for {m_oConfiguration.HumanInformation}", m_cCategory);
                return WarmStartResults.Warning;
            }
        }
    }
}
