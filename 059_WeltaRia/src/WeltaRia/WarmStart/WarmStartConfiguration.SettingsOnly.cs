using System;
using System.Collections.Generic;
using System.Diagnostics;

namespace WeltaRia.WarmStart
{
    /// <summary>
    /// Holds global information
    /// </summary>
    internal class WarmStartConfiguration
    {

        /// <summary>
        /// Initialize a new instance
        /// </summary>
        public WarmStartConfiguration()
        {
        }

        /// <summary>
        /// Gets/sets should we run multi-threaded
        /// </summary>
        public bool MultiThread { get; set; }

        /// <summary>
        /// Gets/sets what type we should use
        /// </summary>
        public MaxDegreeOfParallelismTypes MultiThreadType { get; set; }

        /// <summary>
        /// extra attributes that might be needed based upon the type. Can NOT be null
        /// </summary>
        public Dictionary<string, string> MultiThreadTypeAttributes { get; set; }
        
        /// <summary>
        /// Gets/sets the duplicate preload entries - default is false
        /// </summary>
        public bool AllowDuplicatePreLoadEntries { get; set; }

        /// <summary>
        /// Type of logger to use
        /// </summary>
        public WarmStartLoggerTypes LoggerType { get; set; }

        /// <summary>
        /// Extra information to used based upon the logger type
        /// </summary>
        public Dictionary<string, string> LoggerAttributes { get; set; }

        /// <summary>
        /// Gets/sets the log level
        /// </summary>
        public TraceLevel LogLevel { get; set; }

        /// <summary>
        /// Holds the groups
        /// </summary>
        public WarmStartGroupsConfiguration Groups { get; set; }
    }
}
