using System;
using System.Linq;
using System.IO;

namespace WeltaRia.WarmStart
{
	///<summary>
	/// Run to force the OS to cache our PKStandby file
	/// This is needed since some users will use a networked DB which does not down.
	/// So, the OS and other applications may decide to remove the cached file.
    /// This is only done currently on Configurator since it does not use an AppServer yet
	///</summary>
	internal class WarmStartPKStandbyCache
	{
		#region Data

        ///<summary>
        /// Store a handle to the configuration details
        ///</summary>
		private WarmStartPreloadPKStandbyCacheConfiguration m_oConfiguration;

        ///<summary>
        /// Store a handle to the logger
        ///</summary>
		private IWarmStartLogger m_oLogger;

        #endregion

		#region Constants

        ///<summary>
        /// The log category the class uses
        ///</summary>
		private const string m_cCategory = "PKStandbyCache";

		#endregion

		#region Constructor

        ///<summary>
        /// Construct a new instance
        ///</summary>
        /// <param name="configuration">The configuration for this instance</param>
        /// <param name="logger">The logger the class will use</param>
		public WarmStartPKStandbyCache(WarmStartPreloadPKStandbyCacheConfiguration configuration, IWarmStartLogger logger)
		{
			m_oConfiguration = configuration;
			m_oLogger = logger;
		}

		#endregion

		///<summary>
		/// Perform the work for this class
		///</summary>
        /// <returns>If all went well or not</returns>
		public WarmStartResults Run()
		{
			m_oLogger.Debug($"Processing {m_oConfiguration.HumanInformation}", m_cCategory);
			// An empty file list gives Warning, not Success, so an empty configuration shows up in
			// the results.
			if (m_oConfiguration.Files.Count() > 0)
			{
				// The result starts at Success and can only drop to Warning in this method.
				var bRet = WarmStartResults.Success;
				foreach (var sFile in m_oConfiguration.Files)
				{
					// A missing file lowers the result to Warning, but the loop goes on with the
					// remaining files.
					if (File.Exists(sFile))
					{
						m_oLogger.Debug($"Loading File {sFile}", m_cCategory);
                        // Read errors such as access denied are not caught here and leave Run as
                        // an exception.
                        WarmStartHelpers.ReadFileWithOutLocking(sFile);
                    }
					else
					{
						m_oLogger.Warning($"File {sFile} does not exist", m_cCategory);
						bRet = WarmStartResults.Warning;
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
