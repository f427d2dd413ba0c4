using System;
using System.Linq;

namespace WeltaRia.WarmStart
{
    /// <summary>
    /// Performs the standby cache loading from a file
    /// </summary>
    internal class WarmStartStandbyCacheFile
    {
        // 
        // Members
        // 

        /// <summary>
        /// Will hold the configuration
        /// </summary>
        private WarmStartPreloadFileStandbyCacheConfiguration m_oConfiguration;

        /// <summary>
        /// Will hold the logger that was stored
        /// </summary>
        private IWarmStartLogger m_ologger;

        /// <summary>
        /// category for logging
        /// </summary>
        private const string m_cCategory = "StandbyCache";

        /// <summary>
        /// Initialize a new instance
        /// </summary>
        public WarmStartStandbyCacheFile(WarmStartPreloadFileStandbyCacheConfiguration configuration, IWarmStartLogger logger)
        {
            // Put away
            m_oConfiguration = configuration;
            m_ologger = logger;
        }

        /// <summary>
        /// Will cause a standby cache to be built
        /// </summary>
        /// <returns>results of run</returns>
        public WarmStartResults Run()
        {
            // It's either full or partial file
            string fileToLookFor;
            // A relative path resolves against the application base directory, not the current
            // working directory.
            if (System.IO.Path.IsPathRooted(m_oConfiguration.File))
            {
                fileToLookFor = m_oConfiguration.File;
            }
            else
            {
                fileToLookFor = System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, m_oConfiguration.File);
            }

            // Log
            m_ologger.Debug(string.Format("Processing {0}", fileToLookFor), m_cCategory);

            // Check to see if it's there
            if (System.IO.File.Exists(fileToLookFor))
            {
                // Start the load that will perform the cache
                WarmStartHelpers.ReadFileWithOutLocking(fileToLookFor);

                // That's it
                return WarmStartResults.Success;
            }
            else
            {
                // Log
                m_ologger.Warning(string.Format("File {0} does not exist", fileToLookFor), m_cCategory);

                // Nothing to set
                return WarmStartResults.Warning;
            }
        }
    }
}
