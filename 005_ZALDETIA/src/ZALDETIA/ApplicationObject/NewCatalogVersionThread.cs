/*
 * Runs a background worker thread that repeatedly asks whether newer catalog versions or product
 * filtering rule versions exist for the current user, publishes what it finds, and raises
 * NewCatalogVersionFound. The constructor starts a timer whose only job is to set a
 * ManualResetEvent. Cycle runs one check per pass and then blocks on that event, so each pass
 * follows a timer tick or a Stop/Abort signal. Start must be called to create the thread; Stop or
 * Abort set the kill flag and signal the event so the loop can exit. Results are swapped into two
 * fields under a shared lock and read back through public properties.
 */
using System;
using System.Timers;
using System.Threading;
using System.Linq;
using ZALDETIA.RemoteDataAccess;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Brands;
using WeltaRia.WebCommon;
using WeltaRia.Log;
using System.Collections.Generic;

namespace ZALDETIA.ApplicationObject
{
    internal class NewCatalogVersionThread
    {
        private Thread m_oThread = null;
        private bool m_bKill = false;
        private System.Timers.Timer m_oTimer = null;
        private ManualResetEvent m_eMRE = null;
        private clsApplicationObject m_oAppObject = null;
        private LogUtility m_oLU = null;
        private string m_sAppPath = null;
        /// <summary>
        /// Lock object shared by every getter and setter of the two result fields, so the worker
        /// thread and outside readers never see a half-done reference swap.
        /// </summary>
        private string m_oLocker = "locker";
        /// <summary>
        /// Catalog versions found by the most recent pass. It is replaced, not appended to, at the
        /// start of each pass and again when results are ready.
        /// </summary>
        private List<CatalogVersion> m_lCatalogVersion;
        private CacheDataAccess m_oCacheDataAccess;
        /// <summary>
        /// Brand ID mapped to the new product filter version found for that brand. It stays null
        /// until a product filter check has run.
        /// </summary>
        private Dictionary<int, int> m_dProductFilteringVersion;

        /// <summary>
        /// Event signature. The list is null when only a product filter result is reported. In the
        /// filtering-rules path, the third flag is true when a changed brand version has no local
        /// brand name or folder to install from.
        /// </summary>
        public delegate void OnNewCatalogVersion(List<CatalogVersion> versionsm, bool newVersionReleased, bool canNotInstalled, bool newProductFilterVersionReleased);
        public event OnNewCatalogVersion NewCatalogVersionFound = null;

        /// <summary> Constructor
        /// </summary>
        public NewCatalogVersionThread(int checkInMilliSeconds, clsApplicationObject appObject)
        {
            // The list is created here so NewCatalogVersions returns an empty list, not null,
            // before the first pass finishes.
            m_oCacheDataAccess = new CacheDataAccess();
            NewCatalogVersionPrivate = new List<CatalogVersion>();
            m_oAppObject = appObject;
            m_sAppPath = appObject.AppPath;

            // set up our checking interval timer
            m_oTimer = new System.Timers.Timer();
            // Ticks begin as soon as the object is built, even before Start. A tick only sets the
            // event, so it does no work until a thread is waiting.
            m_oTimer.Elapsed += new ElapsedEventHandler(OnTimedEvent);
            m_oTimer.Interval = checkInMilliSeconds;
            m_oTimer.Enabled = true;

            // Created unsignalled. After each pass the worker waits here until a tick or
            // Stop/Abort sets it.
            m_eMRE = new ManualResetEvent(false);
        }

        /// <summary> Starts the thread 
        /// </summary>
        public void Start()
        {
            WriteMessage("Re/Starting Thread");

            // Restarting stops and joins any earlier thread first, so only one Cycle loop ever
            // runs against the shared fields.
            if (m_oThread != null)
            {
                Stop();
            }

            // Stop leaves the flag set, so it has to be cleared again or the new Cycle would exit
            // at once.
            m_bKill = false;
            m_oThread = new Thread(new ThreadStart(Cycle));
            m_oThread.Name = "CatalogVersionThread";
            // Old results are dropped, so readers see an empty list until the new thread's first
            // pass publishes.
            NewCatalogVersionPrivate = new List<CatalogVersion>();

            // The worker inherits the caller's culture and UI culture, so anything it formats or
            // looks up matches the starting thread.
            if (m_oThread.CurrentCulture != Thread.CurrentThread.CurrentCulture)
            {
                m_oThread.CurrentCulture = Thread.CurrentThread.CurrentCulture;
            }

            if (m_oThread.CurrentUICulture != Thread.CurrentThread.CurrentUICulture)
            {
                m_oThread.CurrentUICulture = Thread.CurrentThread.CurrentUICulture;
            }

            m_oThread.Start();
        }

        /// <summary> Stops the thread 
        /// </summary>
        public void Stop()
        {
            // Before Cycle has created the log utility, this message and the others from
            // Start/Stop are silently dropped by WriteMessage.
            WriteMessage("Stopping Thread");

            // toggle the kill switch
            m_bKill = true;
            // "signal" the MRE so that it allows the thread 
            // to kill itself (if we joined it, the whole time
            // would be spent in the interval specification until
            // the thread died
            m_eMRE.Set();

            // Join blocks until Cycle returns. Cycle tests the kill flag only at the top of its
            // loop, so a pass already running is allowed to finish first.
            if (m_oThread != null)
            {
                WriteMessage("Performing join on thread");

                // rejoin the main thread
                m_oThread.Join();
                // Clearing the reference is how Start and a second Stop tell that no thread is
                // running.
                m_oThread = null;

                WriteMessage("Thread Stopped");
            }
        }

        /// <summary> Aborts the thread 
        /// </summary>
        public void Abort()
        {
            WriteMessage("Aborting Thread");

            // toggle the kill switch
            m_bKill = true;
            // "signal" the MRE so that it allows the thread 
            // to kill itself (if we joined it, the whole time
            // would be spent in the interval specification until
            // the thread died
            m_eMRE.Set();

            // Unlike Stop, this does not wait for the current pass to finish; it interrupts the
            // thread wherever it is.
            if (m_oThread != null)
            {
                WriteMessage("Performing abort on thread");

                try
                {
                    // Any exception raised by Abort is swallowed, so the reference is cleared
                    // either way.
                    m_oThread.Abort();
                }
                catch
                {
                }
                m_oThread = null;

                WriteMessage("Thread Aborted");
            }
        }
       
        /// <summary>Get NewCatalogVersions
        /// </summary>
        public List<CatalogVersion> NewCatalogVersions
        {
            // Returns the list reference itself. During a pass it may be the empty list set at the
            // top of Cycle.
            get
            {
                lock (m_oLocker)
                {
                    return m_lCatalogVersion;
                }
            }
        }

        /// <summary>Get NewProductFilteringVersions
        /// </summary>
        public Dictionary<int, int> NewProductFilteringVersions
        {
            // Returns null until one of the product filter checks has built a dictionary.
            get
            {
                lock (m_oLocker)
                {
                    return m_dProductFilteringVersion;
                }
            }
        }

        /// <summary>Get and set NewCatalogVersions after verification of updates complete
        /// </summary>
        private List<CatalogVersion> NewCatalogVersionPrivate
        {
            // Private accessor used by Cycle. The lock only covers the reference read or write,
            // not changes to the list's contents.
            get
            {
                lock (m_oLocker)
                {
                    return m_lCatalogVersion;
                }
            }
            set
            {
                lock (m_oLocker)
                {
                    m_lCatalogVersion = value;
                }
            }
        }

        /// <summary>Get and set NewProductFilteringVersions after verification of updates complete
        /// </summary>
        public Dictionary<int, int> NewProductFilteringVersionPrivate
        {
            // Both product filter checks replace this dictionary at their start and then add
            // entries to it.
            get
            {
                lock (m_oLocker)
                {
                    return m_dProductFilteringVersion;
                }
            }
            set
            {
                lock (m_oLocker)
                {
                    m_dProductFilteringVersion = value;
                }
            }
        }

        /// <summary> This method is the main cycle that work with master data access layer for new catalog versions.
        /// </summary>
        private void Cycle()
        {
            // Output from GetConfiguratorPKVersion; its value is not examined.
            int dbError = 0;
            int newPKVersion = 0;

            // The log is created on the worker thread, so messages are written only after the
            // thread has started.
            this.m_oLU = new LogUtility(m_sAppPath, "CatalogVersion.log", false);
            WriteMessage("Catalog Version Monitor Object started");

            // Each pass runs fully before the flag is checked again. A pass that ends through the
            // catch below still waits and loops.
            while (m_bKill == false)
            {
                try
                {
                    // With no network the whole pass is skipped, but the thread still waits for
                    // the next tick.
                    if (m_oAppObject.NetworkIsAvailable)
                    {                        
                        bool newCatalogVersionFound = false;
                        // Results are cleared so readers never get the previous pass's list while
                        // this one runs.
                        NewCatalogVersionPrivate = new List<CatalogVersion>();

                        // Once caching is off or no cache options exist, the thread ends for good.
                        // Break also skips the wait, and only a new Start brings it back.
                        if (!ValidateCacheSettings())
                        {
                            WriteMessage("Exiting thread.");
                            m_bKill = true;
                            break;
                        }

                        bool hasFullAccess = false;
                        // The user's clients and brand list are fetched once per pass.
                        // userBrandIDs is reused by the unfiltered path and the product filter
                        // checks.
                        List<Guid> oUserClients = m_oAppObject.LocalDataAccess.GetUserClients(m_oAppObject.User.UserID);
                        List<int> userBrandIDs = null;
                        m_oAppObject.LocalDataAccess.GetUserBrandAccess(m_oAppObject.User.UserID, out hasFullAccess, out userBrandIDs);

                        // Short-circuit order: an already initialized cache is used as is;
                        // otherwise the local cache directory is tried, then the UNC path. If none
                        // succeeds, catalog checks are skipped, but product filter checks below
                        // still run.
                        if (m_oCacheDataAccess.AutoloaderCacheInitialized || m_oCacheDataAccess.InitializeAutoloaderCache(m_oAppObject.User.CacheOptions.CacheDirectory)
                                || m_oCacheDataAccess.InitializeAutoloaderCache(m_oAppObject.User.CacheOptions.CacheDirectoryUNC))
                        {
                            //check version filtering rules
                            if (m_oAppObject.DataAccess.CatalogVersionFilteringRulesEnabled)
                            {
                                // Non-manufacturer users are always checked. Manufacturer users
                                // are checked only when a customer integration store number is
                                // set.
                                if (!m_oAppObject.User.Manufacturer || !string.IsNullOrEmpty(m_oAppObject.CustomerIntegrationStoreNumber))
                                {
                                    List<CatalogVersion> newCatalogVersionsFromCache = new List<CatalogVersion>();
                                    // Once set to true it stays true for the rest of the pass,
                                    // across all clients and brands.
                                    bool foundNewPKVersion = false;
                                    Dictionary<Guid, List<VersionFilterRule>> oInactiveProductVersion = new Dictionary<Guid, List<VersionFilterRule>>();
                                    // Manufacturers take their client list from the keys of the
                                    // current brand filter rules, and fetch server rules in one
                                    // call by store number instead of per client.
                                    if (m_oAppObject.User.Manufacturer)
                                    {
                                        oUserClients = m_oAppObject.CurrentBrandVersionFilterRules.Keys.ToList<Guid>();
                                        oInactiveProductVersion = m_oAppObject.RemoteDataAccessSQL.GetBrandVersionFilteringRulesByClientIntegrationID(m_oAppObject.CustomerIntegrationStoreNumber, VersionType.Catalog);
                                    }

                                    // Configurator ID of the cloth configurator, used for the
                                    // installed-version fallback and the PK folder check.
                                    Guid id = m_oAppObject.LocalDataAccess.GetConfiguratorID(ConfiguratorTypes.ClothConfigurator);

                                    foreach (Guid clientID in oUserClients)
                                    {
                                        List<VersionFilterRule> rules = new List<VersionFilterRule>();
                                        BrandVersionFilteringRuleList oInactiveBrandVersion = new BrandVersionFilteringRuleList();
                                        List<VersionFilterRule> brdVerRule = new List<VersionFilterRule>();
                                        Guid[] newRegionID = new Guid[] { clientID };

                                        if (m_oAppObject.User.Manufacturer)
                                        {
                                            rules = m_oAppObject.CurrentBrandVersionFilterRules[clientID];
                                            brdVerRule = oInactiveProductVersion[clientID];                                            
                                        }
                                        else
                                        {
                                            // Non-manufacturers compare rules stored locally for
                                            // this client against rules filled from the remote
                                            // source for the same client.
                                            rules = m_oAppObject.LocalDataAccess.GetBrandVersionFilteringRules(clientID, VersionType.Catalog);
                                            m_oAppObject.RemoteDataAccess.FillBrandVersionFilteringRules(newRegionID, ref oInactiveBrandVersion, VersionType.Catalog);
                                        }


                                        List<int> BrandIDs = m_oAppObject.DataAccess.GetBrandsAllowed(m_oAppObject.AppConfig.BrandFilter,
                                                m_oAppObject.User.UserID, clientID, true);

                                        // With no allowed-brand list, the brands checked are the
                                        // union of brand IDs from the local rules and both server
                                        // rule sources, de-duplicated with Contains.
                                        if (BrandIDs == null)
                                        {
                                            BrandIDs = new List<int>();
                                            foreach (VersionFilterRule rule in rules)
                                            {
                                                if (!BrandIDs.Contains(rule.BrandID))
                                                {
                                                    BrandIDs.Add(rule.BrandID);
                                                }
                                            }
                                            foreach (VersionFilterRule rule in brdVerRule)
                                            {
                                                if (!BrandIDs.Contains(rule.BrandID))
                                                {
                                                    BrandIDs.Add(rule.BrandID);
                                                }
                                            }
                                            foreach (BrandVersionFilteringRule brand in oInactiveBrandVersion)
                                            {
                                                if (!BrandIDs.Contains(brand.BrandID))
                                                {
                                                    BrandIDs.Add(brand.BrandID);
                                                }
                                            }
                                        }

                                        // For each brand, the local rule version (0 if none) is
                                        // compared with the highest server rule version (0 if
                                        // none).
                                        for (int j = 0; j < BrandIDs.Count; j++)
                                        {
                                            int oldBrandVersion = 0;
                                            int actualBrandVersion = 0;
                                            VersionFilterRule filteringRule = rules.Find(match => match.BrandID == BrandIDs[j]);
                                            if (m_oAppObject.User.Manufacturer)
                                            {
                                                // The manufacturer path takes the maximum over all
                                                // server rules for the brand, without an IsActive
                                                // filter.
                                                List<VersionFilterRule> inactiveRule = brdVerRule.FindAll(match => match.BrandID == BrandIDs[j]);
                                                if (inactiveRule != null && inactiveRule.Count > 0)
                                                {
                                                    actualBrandVersion = inactiveRule.Max(r => r.BrandVersion);
                                                }
                                            }
                                            else
                                            {
                                                // Only active server rules count here. For example,
                                                // active rules at versions 5 and 7 give
                                                // actualBrandVersion 7, which differs from a local
                                                // 5.
                                                List<BrandVersionFilteringRule> inactiveRule = oInactiveBrandVersion.FindAll(match => match.BrandID == BrandIDs[j] && match.IsActive());
                                                if (inactiveRule != null && inactiveRule.Count > 0)
                                                {
                                                    actualBrandVersion = inactiveRule.Max(r => r.BrandVersion);
                                                }
                                            }
                                            if (filteringRule != null) { oldBrandVersion = filteringRule.BrandVersion; }

                                            // A brand with a local rule but no server rule gives
                                            // actual 0, so it is still reported, with PKVersion 0.
                                            if (oldBrandVersion != actualBrandVersion)
                                            {
                                                newCatalogVersionFound = true;

                                                // get BrandName
                                                string brandName = m_oAppObject.LocalDataAccess.GetBrandName(0, actualBrandVersion, BrandIDs[j]);
                                                bool hasFolder = (BrandIDs[j] == 0 || !string.IsNullOrEmpty(brandName));

                                                // If the new version has no name for the brand, the
                                                // currently installed PK version of the cloth
                                                // configurator is tried instead.
                                                if (!hasFolder)
                                                {
                                                    Guid currentVersion = m_oAppObject.LocalDataAccess.GetCurrentVersionID(id);
                                                    int currentPKVersion = m_oAppObject.LocalDataAccess.GetConfiguratorPKVersion(currentVersion, out dbError);
                                                    brandName = m_oAppObject.LocalDataAccess.GetBrandName(0,
                                                        currentPKVersion, BrandIDs[j]);
                                                    hasFolder = (BrandIDs[j] == 0 || !string.IsNullOrEmpty(brandName));
                                                }
                                                

                                                CatalogVersion oCatalogVersion = new CatalogVersion();
                                                oCatalogVersion.BrandID = BrandIDs[j];
                                                oCatalogVersion.BrandName = brandName;

                                                List<int> brands = new List<int>();
                                                brands.Add(BrandIDs[j]);
                                                // Filled only as an output of PKFolderExists below.
                                                CPBrandList brandNames = new CPBrandList();

                                                oCatalogVersion.PKVersion = actualBrandVersion;
                                                newCatalogVersionsFromCache.Add(oCatalogVersion);

                                                // Decides whether the change cannot be installed
                                                // from local data. Version 0 never counts. A missing
                                                // brand name counts. Otherwise it counts only when
                                                // neither the cache brand folder nor the local PK
                                                // folder exists.
                                                if (!foundNewPKVersion)
                                                {
                                                    if (actualBrandVersion == 0)
                                                    {
                                                        foundNewPKVersion = false;
                                                    }
                                                    else if (!hasFolder)
                                                    {
                                                        foundNewPKVersion = true;
                                                    }
                                                    else if (!m_oCacheDataAccess.PKBrandFolderExists(oCatalogVersion) &&
                                                        !m_oAppObject.LocalDataAccess.PKFolderExists(id, oCatalogVersion.PKVersion,
                                                        brands, false, out brandNames, false))
                                                    {
                                                        foundNewPKVersion = true;
                                                    }
                                                    else
                                                    {
                                                        foundNewPKVersion = false;
                                                    }
                                                }
                                            }
                                        }                                    
                                    }
                                    // In this path the event is raised every pass, even when
                                    // nothing changed; then the list and both flags are empty or
                                    // false.
                                    NewCatalogVersionFound(newCatalogVersionsFromCache, newCatalogVersionFound, foundNewPKVersion, false);
                                    NewCatalogVersionPrivate = newCatalogVersionsFromCache;
                                }
                            }
                            else if (!m_oAppObject.DataAccess.CatalogVersionFilteringRulesEnabled)
                            {
                                // Path without filtering rules: every brand the user can access is
                                // treated as a candidate at the latest valid PK version of the
                                // cloth configurator.
                                List<CatalogVersion> tempCatalogVersions = new List<CatalogVersion>();
                                List<CatalogVersion> newCatalogVersionsFromCache = new List<CatalogVersion>();

                                newPKVersion = m_oAppObject.LocalDataAccess.GetLatestValidPKVersion(
                                    m_oAppObject.LocalDataAccess.GetConfiguratorID(ConfiguratorTypes.ClothConfigurator), false, true);
                                // If no brands were returned, the user's brand access is queried
                                // once more before building candidates.
                                if (userBrandIDs == null || userBrandIDs.Count == 0)
                                {
                                    bool fullAccess = false;
                                    m_oAppObject.LocalDataAccess.GetUserBrandAccess(m_oAppObject.User.UserID,
                                        out fullAccess, out userBrandIDs);
                                }

                                for (int i = 0; i < userBrandIDs.Count; i++)
                                {
                                    string brandName = m_oAppObject.LocalDataAccess.GetBrandName(0, newPKVersion, userBrandIDs[i]);

                                    CatalogVersion oCatalogVersion = new CatalogVersion();
                                    oCatalogVersion.BrandID = userBrandIDs[i];
                                    oCatalogVersion.PKVersion = newPKVersion;
                                    oCatalogVersion.BrandName = brandName;
                                    tempCatalogVersions.Add(oCatalogVersion);
                                }
                                    // Call the function which use the master data access layer to check for new catalog version.
                                newCatalogVersionsFromCache = m_oCacheDataAccess.GetCatalogVersions(newPKVersion, tempCatalogVersions);
                                // Readers are updated and the event is raised only when the cache
                                // layer returns at least one version. All flags are then false.
                                if (newCatalogVersionsFromCache.Count > 0)
                                {
                                    newCatalogVersionFound = true;
                                    NewCatalogVersionPrivate = newCatalogVersionsFromCache;
                                    
                                    if (NewCatalogVersionFound != null)
                                    {
                                        NewCatalogVersionFound(newCatalogVersionsFromCache, false, false, false);
                                    }                                    
                                }
                            }
                        }

                        // Check for product filtering rule updates
                        if (!newCatalogVersionFound)
                        {
                            // Product filter checks run only when this pass found no new catalog
                            // version, and for the same users the filtering-rules path covers.
                            if (!m_oAppObject.User.Manufacturer || !string.IsNullOrEmpty(m_oAppObject.CustomerIntegrationStoreNumber))
                            {
                                // When userBrandIDs is empty but not null, this call fills it in
                                // place, so the check below sees those brand IDs.
                                bool productRuleVerChanged = CheckProductFilteringRuleUpdates(userBrandIDs);
                                // The active-version check runs only when enabled and when the
                                // centralized check found no change, because it replaces the
                                // dictionary the first check built.
                                if (m_oAppObject.AppConfig.EnableProductFilterVersionFilteringRules && !productRuleVerChanged)
                                {
                                    productRuleVerChanged = CheckProductFilterRuleActiveVersionUpdates(oUserClients, userBrandIDs);
                                }

                               // Raised on every eligible pass with a null list, carrying only the
                               // product filter result.
                               NewCatalogVersionFound(null, false, false, productRuleVerChanged);
                            }
                        }
                    }
                }
                catch ( System.Exception )
                {
                }

                // wait until the internal timer opens the MRE, or until
                // an outside influence toggles the MRE open/closed
                m_eMRE.WaitOne();
                // Resetting makes the next WaitOne block until the next tick or a Stop/Abort
                // signal.
                m_eMRE.Reset();
            }

        }

        /// <summary>
        /// Compares local product filter rule versions with the highest server rule version per
        /// brand, recording each changed brand's new version, and returns whether any brand
        /// changed.
        /// </summary>
        private bool CheckProductFilterRuleActiveVersionUpdates(List<Guid> oUserClients, List<int> BrandIDs)
        {
            bool versionChanged = false;

            NewProductFilteringVersionPrivate = new Dictionary<int, int>();
            Dictionary<Guid, List<VersionFilterRule>> oInactiveProductVersion = new Dictionary<Guid, List<VersionFilterRule>>();
            if (m_oAppObject.User.Manufacturer)
            {
                // Manufacturers take their client list from the centralized product filter rule
                // keys, and fetch server rules by store number.
                oUserClients = m_oAppObject.CurrentCentralizedProductFilterVersionRules.Keys.ToList<Guid>();
                oInactiveProductVersion = m_oAppObject.RemoteDataAccessSQL.GetBrandVersionFilteringRulesByClientIntegrationID(m_oAppObject.CustomerIntegrationStoreNumber, VersionType.Product);
            }

            foreach (Guid clientID in oUserClients)
            {
                List<VersionFilterRule> rules = new List<VersionFilterRule>();
                List<VersionFilterRule> brdVerRule = new List<VersionFilterRule>();
                BrandVersionFilteringRuleList oInactiveBrandVersion = new BrandVersionFilteringRuleList();
                Guid[] newRegionID = new Guid[] { clientID };

                if (m_oAppObject.User.Manufacturer)
                {
                    rules = m_oAppObject.CurrentCentralizedProductFilterVersionRules[clientID];
                    // Direct indexer lookup: every manufacturer client key is expected in the
                    // fetched dictionary.
                    brdVerRule = oInactiveProductVersion[clientID];
                }
                else
                {
                    rules = m_oAppObject.LocalDataAccess.GetBrandVersionFilteringRules(clientID, VersionType.Product);
                    m_oAppObject.RemoteDataAccess.FillBrandVersionFilteringRules(newRegionID, ref oInactiveBrandVersion, VersionType.Product);
                }

                // The union is built only while BrandIDs is null or empty. After the first client
                // fills it, later clients reuse that same list.
                if (BrandIDs == null || BrandIDs.Count == 0)
                {
                    BrandIDs = new List<int>();
                    foreach (VersionFilterRule rule in rules)
                    {
                        if (!BrandIDs.Contains(rule.BrandID))
                        {
                            BrandIDs.Add(rule.BrandID);
                        }
                    }
                    foreach (VersionFilterRule rule in brdVerRule)
                    {
                        if (!BrandIDs.Contains(rule.BrandID))
                        {
                            BrandIDs.Add(rule.BrandID);
                        }
                    }
                    foreach (BrandVersionFilteringRule brand in oInactiveBrandVersion)
                    {
                        if (!BrandIDs.Contains(brand.BrandID))
                        {
                            BrandIDs.Add(brand.BrandID);
                        }
                    }
                }

                int j = 0;
                while(j < BrandIDs.Count)
                {
                    int oldVersion = 0;
                    int newVersion = 0;

                    VersionFilterRule filteringRule = rules.Find(x => x.BrandID == BrandIDs[j]);
                    if (filteringRule != null) { oldVersion = filteringRule.BrandVersion; }

                    if (m_oAppObject.User.Manufacturer)
                    {
                        List<VersionFilterRule> inactiveRule = brdVerRule.FindAll(x => x.BrandID == BrandIDs[j]);
                        if (inactiveRule != null && inactiveRule.Count > 0)
                        {
                            newVersion = inactiveRule.Max(x => x.BrandVersion);
                        }
                    }
                    else
                    {
                        // Unlike the catalog check, this non-manufacturer path counts inactive
                        // server rules too.
                        List<BrandVersionFilteringRule> inactiveRule = oInactiveBrandVersion.FindAll(x => x.BrandID == BrandIDs[j]);
                        if (inactiveRule != null && inactiveRule.Count > 0)
                        {
                            newVersion = inactiveRule.Max(x => x.BrandVersion);
                        }
                    }

                    // The loop does not stop at the first change. Every changed brand is recorded
                    // once with its server maximum.
                    if (oldVersion != newVersion)
                    {
                        versionChanged = true;                        

                        if (!NewProductFilteringVersionPrivate.ContainsKey(BrandIDs[j]))
                        {
                            NewProductFilteringVersionPrivate.Add(BrandIDs[j], newVersion);
                        }
                    }
                    j++;
                }
            }

            return versionChanged;
        }

        /// <summary>
        /// Compares per-brand centralized product filter rule versions reported by the remote
        /// source with those stored locally, and records the first brand whose versions differ.
        /// </summary>
        private bool CheckProductFilteringRuleUpdates(List<int> BrandIDs)
        {
            bool productRuleVerChanged = false;

            Dictionary<int, int> oBrandProductVersionFilteringList = new Dictionary<int, int>();
            ReturnCodes status;
            status = m_oAppObject.RemoteDataAccess.GetCentralizedProductFilterRuleVersions(m_oAppObject.User.UserID, out oBrandProductVersionFilteringList);
            Dictionary<int, int> oBrandProductVersionFiltering = m_oAppObject.LocalDataAccess.GetCentralizedProductFilterRuleVersions(m_oAppObject.User.UserID);
            // The dictionary is reset before the status check, so an incompatible-version failure
            // still leaves an empty result.
            NewProductFilteringVersionPrivate = new Dictionary<int, int>();

            if (status == ReturnCodes.IncompatibleVersion)
            {
                WriteMessage("The GetCentralizedProductFilterRuleVersions web service call failed while checking " +
                    "for product filtering rule updates. It failed with ErrorCode: IncompatibleVersion");
                return false;
            }
            else if (status != ReturnCodes.Success)
            {
                WriteMessage(string.Format("The GetCentralizedProductFilterRuleVersions web service call failed while checking " +
                    "for product filtering rule updates. It failed with ErrorCode: {0}", status));
            }

            // With no brands given, the union of brand IDs from the server and local dictionaries
            // is used. An empty caller list is filled in place; a null one is replaced by a local
            // list.
            if (BrandIDs == null || BrandIDs.Count == 0)
            {
                if (BrandIDs == null)
                {
                    BrandIDs = new List<int>();
                }
                foreach (KeyValuePair<int, int> kvp in oBrandProductVersionFilteringList)
                {
                    if (!BrandIDs.Contains(kvp.Key))
                    {
                        BrandIDs.Add(kvp.Key);
                    }
                }
                foreach (KeyValuePair<int, int> kvp in oBrandProductVersionFiltering)
                {
                    if (!BrandIDs.Contains(kvp.Key))
                    {
                        BrandIDs.Add(kvp.Key);
                    }
                }
            }

            foreach (int brandID in BrandIDs)
            {
                // A brand missing from either side counts as version 0. For example, local {3: 2}
                // and server {3: 4} record brand 3 with version 4.
                int serverVersion = 0;
                int localVersion = 0;

                if (oBrandProductVersionFiltering.ContainsKey(brandID))
                {
                    localVersion = oBrandProductVersionFiltering[brandID];
                }

                if (oBrandProductVersionFilteringList.ContainsKey(brandID))
                {
                    serverVersion = oBrandProductVersionFilteringList[brandID];
                }

                if (serverVersion != localVersion)
                {
                    productRuleVerChanged = true;                   

                    if (!NewProductFilteringVersionPrivate.ContainsKey(brandID))
                    {
                        NewProductFilteringVersionPrivate.Add(brandID, serverVersion);
                    }

                    // Only the first differing brand is recorded, because any single difference is
                    // enough to report a change.
                    break;
                }
            }

            return productRuleVerChanged;
        }

        /// <summary>
        /// Returns false, which ends the worker thread, when caching is off in the app config or
        /// when the user has no cache options or the autoloader cache is disabled.
        /// </summary>
        private bool ValidateCacheSettings()
        {
            // verify that the caching options are still set correctly
            if (!m_oAppObject.AppConfig.AllowDataCaching)
            {
                WriteMessage("Data caching is not enabled.");
                return false;
            }

            // verify that the caching options are still set correctly
            if (m_oAppObject.User.CacheOptions == null || !m_oAppObject.User.CacheOptions.AutoloaderCacheEnabled)
            {
                WriteMessage("No data cache options have been set.");
                return false;
            }

            return true;
        }

        /// <summary>
        /// Runs on a timer thread and only releases the worker. Checks are therefore never run on
        /// the timer thread, and two passes never overlap.
        /// </summary>
        private void OnTimedEvent(object source, ElapsedEventArgs e)
        {
            m_eMRE.Set();
        }

        /// <summary>
        /// Does nothing until Cycle creates the log. Logging failures are swallowed so they cannot
        /// end a pass.
        /// </summary>
        private void WriteMessage(string Message)
        {
            if (m_oLU != null)
            {
                try
                {
                    m_oLU.PostMessage(Message);
                }
                catch ( System.Exception )
                {
                }
            }
        }

        /// <summary> This method post message to logger
        /// </summary>
        /// <param name="Message">The message need to log.</param>
        /// <param name="ErrorSource">Used to contain the error information.</param>
        /// <param name="StackTrace">Used to contain the stack trace of the application.</param>
        private void WriteMessage(string Message, string ErrorSource, string StackTrace)
        {
            if (m_oLU != null)
            {
                try
                {
                    // Like the single-argument overload, this is skipped before the log exists,
                    // and its exceptions are ignored.
                    m_oLU.PostMessage(Message, ErrorSource, StackTrace);
                }
                catch( System.Exception )
                {
                }
            }
        }
    }
}
