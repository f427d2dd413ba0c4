using ZALDETIA.CommonLibrary;
using WeltaRia.BusinessLogic;
using System;
using System.Collections.Generic;
using System.Text;
using System.Threading.Tasks;

namespace WeltaRia.WarmStart
{
    /// <summary>
    /// This is the warm start processing
    /// </summary>
    internal class WarmStartProcessing
    {
        // 
        // Members
        // 

        /// <summary>
        /// This is the configuration set to run with
        /// </summary>
        private WarmStartConfiguration m_oConfiguration;

        /// <summary>
        /// Will be the machine's ID that was found in the Machines table. May not be initialized
        /// </summary>
        private Guid? m_MachineID;

        /// <summary>
        /// Used for logging information
        /// </summary>
        private IWarmStartLogger m_oLogger;

        /// <summary>
        /// Holds all of the branded data access
        /// </summary>
        private MultiBrandDataAccess m_MultiBrandDA;

        /// <summary>
        /// Holds the version information
        /// </summary>
        private ConfiguratorVersionInfo m_ConfiguratorVersionInfo;

        /// <summary>
        /// Holds the application information
        /// </summary>
        private ZALDETIA.ApplicationConfiguration.clsApplicationConfiguration m_AppConfig;

        /// <summary>
        /// Will be interrogated to see if a cancel was requested
        /// </summary>
        private WarmStartCancelWrapper m_CancelRequested;

        /// <summary>
        /// The main category
        /// </summary>
        private const string m_cCategory = "Main";

        /// <summary>
        /// Initialize a new instance
        /// </summary>
        /// <param name="configuration">configuration to run with</param>
        /// <param name="machineID">Machiine ID found in database</param>
        /// <param name="logger">logger to use</param>
        /// <param name="brandedDA">branded data access to use</param>
        /// <param name="configuratorVersionInfo">version to use</param>
        /// <param name="appConfig">application configuration to use</param>
        /// <param name="cancelRequested">will be used to determine if a cancel is requested</param>
        public WarmStartProcessing(WarmStartConfiguration configuration, Guid? machineID, IWarmStartLogger logger, MultiBrandDataAccess brandedDA, ConfiguratorVersionInfo configuratorVersionInfo, ZALDETIA.ApplicationConfiguration.clsApplicationConfiguration appConfig, WarmStartCancelWrapper cancelRequested)
        {
            m_oConfiguration = configuration;
            m_MachineID = machineID;
            m_oLogger = logger;
            m_MultiBrandDA = brandedDA;
            m_ConfiguratorVersionInfo = configuratorVersionInfo;
            m_AppConfig = appConfig;
            m_CancelRequested = cancelRequested;
        }

        /// <summary>
        /// Will run warm start processing to the level specified
        /// </summary>
        /// <param name="configuratorPath">path where the configurator is</param>
        /// <param name="pkdllList">used in the finding of PK files</param>
        /// <returns>results of processing</returns>
        public WarmStartProcessingResult Run(string configuratorPath, PKDLLInfoByVersionList pkdllList)
        {
            // Cancellation is checked between each phase, so a cancelled run returns whatever
            // counts were gathered so far, which can be all zeros.
            WarmStartProcessingResult retVal = new WarmStartProcessingResult();

            // Exit early if requested
            if (m_CancelRequested.IsCancellationRequested)
            {
                return retVal;
            }

            // Figure out what groups to run. This handles MachineID and configured groups
            WarmStartGroupsConfiguration groups = GetGroupsToRun();
            // Groups is already filtered to this machine, its defaults and the non-machine groups,
            // and sorted by Priority.
            m_oLogger.Information(string.Format("Will run with {0} group(s)", groups.Count), m_cCategory);

            // Exit early if requested
            if (m_CancelRequested.IsCancellationRequested)
            {
                return retVal;
            }

            // Get the actions
            WarmStartPreloadersConfiguration preLoads = GetPreloadActions(groups, retVal);
            m_oLogger.Information(string.Format("Will run with {0} action(s)", preLoads.Count), m_cCategory);

            // Exit early if requested
            if (m_CancelRequested.IsCancellationRequested)
            {
                return retVal;
            }

            // Perform pre-load
            if (preLoads.Count > 0)
            {
                // Pre-pre processing
                PerformPreLoadPreProcessing(preLoads, configuratorPath, pkdllList);

                // Process the runners
                RunProcesses(preLoads, retVal);
            }

            return retVal;
        }

        /// <summary>
        /// Will run a list of pre-loaders
        /// </summary>
        /// <param name="preLoads">loaders to run</param>
        /// <param name="returnData">will be incremented with each result</param>
        private void RunProcesses(List<AWarmStartPreloadConfiguration> preLoads, WarmStartProcessingResult returnData)
        {
            // Multi-thread configuration
            ParallelOptions multiThreadOptions = null;
            // This starts as the configured flag and is only cleared when the computed limit is
            // exactly 1.
            bool useMultiThread = m_oConfiguration.MultiThread;

            // Was multi-thread specified
            if (m_oConfiguration.MultiThread)
            {
                // Get a multi-thread options to use
                multiThreadOptions = GetMultiThreadOptions();
                // The default ParallelOptions value is -1 (no limit), which also counts as
                // multi-threaded here.
                useMultiThread = (multiThreadOptions.MaxDegreeOfParallelism != 1);

                // Log thread specified is 1 and performing a single-thread instead
                if (!useMultiThread)
                {
                    m_oLogger.Information(string.Format("Multi-threading is enabled; however, the maximum number of threads is 1, so single threaded mode will be used instead."), m_cCategory);
                }
            }

            // Should we use multi-thread
            if (useMultiThread)
            {
                // Log
                m_oLogger.Information(string.Format("Using multiple threads"), m_cCategory);

                try
                {
                    // Run each one - using lamda to catch break
                    Parallel.ForEach(preLoads, multiThreadOptions, (load, loopState) =>
                    {
                        if (m_CancelRequested.IsCancellationRequested)
                        {
                            loopState.Stop();
                            return;
                        }

                        // Run the pre-load and increment result
                        returnData.Increment(ProcessLoader(load));
                    });

                }
                catch (AggregateException exs)
                {
                    // Handle locally
                    StringBuilder sb = new StringBuilder();

                    // Header
                    sb.AppendLine("The following errors have occurred:");
                    int i = 1;

                    // Write detail
                    foreach (Exception ex in exs.InnerExceptions)
                    {
                        // Describle
                        sb.AppendLine("-=ERROR : " + i + " =-");
                        sb.AppendLine(ex.ToString());
                        sb.AppendLine(string.Empty);

                        // Increment
                        returnData.Increment(WarmStartResults.Error);
                        i++;
                    }

                    // Write
                    m_oLogger.Error(string.Format("Errors have occurred while processing the preload {0} {1}", Environment.NewLine, sb.ToString()), m_cCategory);
                }
            }
            else
            {
                // Log
                m_oLogger.Information(string.Format("Using single thread"), m_cCategory);

                // Process each one - don't use lamda here because can't break
                try
                {
                    // Unlike the parallel path, the first exception ends the whole loop, so the
                    // remaining preloads are neither run nor counted.
                    foreach (AWarmStartPreloadConfiguration load in preLoads)
                    {
                        if (m_CancelRequested.IsCancellationRequested)
                        {
                            break;
                        }

                        // Run the pre-load and increment result
                        returnData.Increment(ProcessLoader(load));
                    }
                }
                catch (System.Threading.ThreadAbortException)
                {
                    // Do not handle - this was used to abort
                    throw;
                }
                catch (Exception ex)
                {
                    m_oLogger.Error(string.Format("Errors have occurred while processing the preload {0} {1}", Environment.NewLine, ex.ToString()), m_cCategory);
                    returnData.Increment(WarmStartResults.Error);
                }
            }
        }

        /// <summary>
        /// Will build the multi-thread options
        /// </summary>
        /// <returns>used for running</returns>
        private ParallelOptions GetMultiThreadOptions()
        {
            // Create, load log
            ParallelOptions retVal = new ParallelOptions();

            // Get based upon type
            switch (m_oConfiguration.MultiThreadType)
            {
                // Windows defined
                case MaxDegreeOfParallelismTypes.WindowsDefault:
                    // Nothing to do
                    break;

                // Minus 1 from CPUs
                case MaxDegreeOfParallelismTypes.CoreCountMinus1:
                    // For example, 8 cores gives 7, and a single core is clamped to 1 (see
                    // CalculateParallelCoresBasedOnEnviroment).
                    retVal.MaxDegreeOfParallelism = CalculateParallelCoresBasedOnEnviroment(1);
                    break;

                // Minus 2 from CPUs
                case MaxDegreeOfParallelismTypes.CoreCountMinus2:
                    retVal.MaxDegreeOfParallelism = CalculateParallelCoresBasedOnEnviroment(2);
                    break;

                // Minus X where x is specific
                case MaxDegreeOfParallelismTypes.CoreCountMinusSpecific:
                    {
                        // Ensure exists
                        if (m_oConfiguration.MultiThreadTypeAttributes.ContainsKey("Limit"))
                        {
                            // int.Parse throws on a non-numeric Limit, so a bad value fails the
                            // whole run before any preload starts.
                            retVal.MaxDegreeOfParallelism = CalculateParallelCoresBasedOnEnviroment(int.Parse(m_oConfiguration.MultiThreadTypeAttributes["Limit"]));
                        }
                        else
                        {
                            throw new Exception("MaxDegreeOfParallelismTypes is set to a specific amount of cores to remove, but the 'Limit' attribute was not found");
                        }
                    }
                    break;

                // Specific
                case MaxDegreeOfParallelismTypes.Specific:
                    {
                        // Ensure exists
                        if (m_oConfiguration.MultiThreadTypeAttributes.ContainsKey("Limit"))
                        {
                            // The value is used as is, and ParallelOptions rejects 0 or anything
                            // below -1.
                            retVal.MaxDegreeOfParallelism = int.Parse(m_oConfiguration.MultiThreadTypeAttributes["Limit"]);
                        }
                        else
                        {
                            throw new Exception("MaxDegreeOfParallelismTypes is set to specific amount, but the 'Limit' attribute was not found");
                        }
                    }
                    break;

                // Should not be here
                default:
                    break;
            }

            // Log
            m_oLogger.Information(string.Format("MaxDegreeOfParallelism is {0}", retVal.MaxDegreeOfParallelism), m_cCategory);

            // Return
            return retVal;
        }


        /// <summary>
        /// Will take the amount and subtract it from our cores
        /// </summary>
        /// <param name="subtract">amount to remove. Will never go below 1</param>
        private int CalculateParallelCoresBasedOnEnviroment(int subtract)
        {
            // Calculate
            int retVal = Environment.ProcessorCount - subtract;
            
            // Ensure at least 1
            if (retVal <= 0) 
            {
                retVal = 1;
            }
            return retVal;
        }


        /// <summary>
        /// Will process an individual loader
        /// </summary>
        /// <param name="preLoad">load to process</param>
        /// <returns>result</returns>
        private WarmStartResults ProcessLoader(AWarmStartPreloadConfiguration preLoad)
        {
            WarmStartPreloadTypes preLoadType = preLoad.Type;

            switch (preLoadType)
            {
                // PK Windowset
                case WarmStartPreloadTypes.PKWindowset:
                    {
                        WeltaRia.Data.IAppDataAccess brandedDA;
                        // The shared data access is cloned under a lock so that parallel windowset
                        // loads never clone it at the same time; each clone belongs to this call
                        // only.
                        lock (m_MultiBrandDA)
                        {
                            brandedDA = (WeltaRia.Data.IAppDataAccess) m_MultiBrandDA.All[((WarmStartPreloadPKWindowsetConfiguration)preLoad).BrandID].Clone();
                        }
                        try
                        {
                            WarmStartPKWindowset wsPKWindowset = new WarmStartPKWindowset((WarmStartPreloadPKWindowsetConfiguration)preLoad, m_oLogger, brandedDA, m_ConfiguratorVersionInfo, m_AppConfig);
                            return wsPKWindowset.Run();
                        }
                        finally
                        {
                            // The clone is disposed even when Run throws, so it does not outlive
                            // the preload.
                            brandedDA.Dispose();
                        }
                    }

                // PK Standby Cache
                case WarmStartPreloadTypes.PKStandbyCache:
                    {
                        WarmStartPKStandbyCache wsPKStandbyCache = new WarmStartPKStandbyCache((WarmStartPreloadPKStandbyCacheConfiguration)preLoad, m_oLogger);
                        return wsPKStandbyCache.Run();
                    }

                // File
                case WarmStartPreloadTypes.StandbyCacheFile:
                    {
                        WarmStartStandbyCacheFile wsFile = new WarmStartStandbyCacheFile((WarmStartPreloadFileStandbyCacheConfiguration)preLoad, m_oLogger);
                        return wsFile.Run();
                    }

                // PreJIT
                case WarmStartPreloadTypes.PreJIT:
                    {
                        WarmStartPreJIT wsPreJIT = new WarmStartPreJIT((WarmStartPreJITConfiguration)preLoad, m_oLogger, m_CancelRequested);
                        return wsPreJIT.Run();
                    }

                // PreJIT PK
                case WarmStartPreloadTypes.PreJITPK:
                    {
                        WarmStartPreJITPK wsPreJIT = new WarmStartPreJITPK((WarmStartPreJITPKConfiguration)preLoad, m_oLogger, m_CancelRequested);
                        return wsPreJIT.Run();
                    }

                // Unknown
                default:
                    // Unknown increments Processed only, not any of the result counters.
                    return WarmStartResults.Unknown;
            }
        }

        /// <summary>
        /// Performs pre-processing for pre-loads, such as finding locations of the PK
        /// </summary>
        /// <param name="preLoads">pre-loads found</param>
        /// <param name="configuratorPath">path where configuartor is</param>
        /// <param name="pkdllList">used in locating PK dlls</param>
        private void PerformPreLoadPreProcessing(List<AWarmStartPreloadConfiguration> preLoads, string configuratorPath, PKDLLInfoByVersionList pkdllList)
        {
            // Create a file finder. This will reduce instances of File.Exists performed
            WarmStartFindPKFile wsFindPKFile = new WarmStartFindPKFile(configuratorPath, pkdllList);

            // Check every one
            foreach (AWarmStartPreloadConfiguration preLoad in preLoads)
            {
                // Check if requested
                if (m_CancelRequested.IsCancellationRequested)
                {
                    return;
                }

                // Get based upon type
                switch (preLoad.Type)
                {
                    // PK Standby Cache
                    case WarmStartPreloadTypes.PKStandbyCache:
                        {
                            // Get
                            WarmStartPreloadPKStandbyCacheConfiguration specifc = (WarmStartPreloadPKStandbyCacheConfiguration)preLoad;
                            // PKDLLType.Value throws if it is null, so PK entries are expected to
                            // have a type once ValidConfiguration has passed.
                            specifc.Files = wsFindPKFile.GetLocation(specifc.PKDLLType.Value, specifc.RecordID, specifc.Brand);
                            break;
                        }

                    // PreJIT PK
                    case WarmStartPreloadTypes.PreJITPK:
                        {
                            // Get
                            WarmStartPreJITPKConfiguration specifc = (WarmStartPreJITPKConfiguration)preLoad;
                            specifc.Files = wsFindPKFile.GetLocation(specifc.PKDLLType.Value, specifc.RecordID, specifc.Brand);
                            break;
                        }
                }
            }
        }

        /// <summary>
        /// This will take the stored configuration and return a new groups configuration that has been filtered down to exactly what needs ot be run
        /// </summary>
        /// <returns>filtered configuration</returns>
        private WarmStartGroupsConfiguration GetGroupsToRun()
        {
            // Create return - will be filtered unique list of what needs to be run
            WarmStartGroupsConfiguration retVal = new WarmStartGroupsConfiguration();

            // Have an ML ID
            if (m_MachineID.HasValue)
            {
                // Machine first
                foreach (WarmStartGroupConfiguration group in m_oConfiguration.Groups)
                {
                    // Must be machine specific and listed in configuration list
                    if (group.MachineSpecific && group.Machines.ContainsMachine(m_MachineID.Value))
                    {
                        // Add
                        retVal.Add(group);
                    }
                }
            }

            // If no results, then find default
            if (retVal.Count == 0)
            {
                // Log
                m_oLogger.Information("Found no matches on machineID - will add default machine groups instead", m_cCategory);

                // Adding default
                foreach (WarmStartGroupConfiguration group in m_oConfiguration.Groups)
                {
                    // Must be default and machine specific
                    if (group.Default && group.MachineSpecific)
                    {
                        // Add list
                        retVal.Add(group);
                    }
                }
            }

            // Now find the normals
            foreach (WarmStartGroupConfiguration group in m_oConfiguration.Groups)
            {
                // Is not machine specific
                if (!group.MachineSpecific)
                {
                    // Add list
                    retVal.Add(group);
                }
            }

            // Sort by order
            retVal.Sort((x, y) => x.Priority.CompareTo(y.Priority));

            // Return
            return retVal;
        }

        /// <summary>
        /// This will take the stored configuration and return a new pre-load configuration that has been filtered down to exactly what needs ot be run
        /// </summary>
        /// <param name="groups">groups to look at</param>
        /// <param name="results">will have it's warnings incremented with the invalid configurations that do not have the required pass configurations</param>
        /// <returns>configuration distinct preloads</returns>
        private WarmStartPreloadersConfiguration GetPreloadActions(WarmStartGroupsConfiguration groups, WarmStartProcessingResult results)
        {
            // To return
            WarmStartPreloadersConfiguration retVal = new WarmStartPreloadersConfiguration();

            // Cycle each and combine preloads
            foreach (WarmStartGroupConfiguration group in groups)
            {
                // Check each
                foreach (AWarmStartPreloadConfiguration preLoad in group.PreLoad)
                {
                    // Ensure has all keys
                    if (preLoad.ValidConfiguration())
                    {
                        // Duplicates
                        if (m_oConfiguration.AllowDuplicatePreLoadEntries || !retVal.Contains(preLoad))
                        {
                            // Add
                            retVal.Add(preLoad);
                        }
                        else
                        {
                            // Log
                            m_oLogger.Debug(string.Format("Skipping duplicate entry {0}", preLoad.HumanInformation), m_cCategory);
                        }
                    }
                    else
                    {
                        // Log
                        m_oLogger.Warning(string.Format("Found invalid configuration for preload item. {0}", preLoad.HumanInformation), m_cCategory);
                        // A warning here counts toward Processed as well, even though the entry
                        // never runs.
                        results.Increment(WarmStartResults.Warning);
                    }
                }
            }

            // Return
            return retVal;
        }
    }
}
