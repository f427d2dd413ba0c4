/*
 * Creates instances of loaded classes (windows, window sets, parametrics, grille patterns and
 * apps, wrappings, workstation classes, libraries and others) from a type name, an ID or moniker,
 * and a brand ID, in one of two modes fixed by Initialize. In VSA mode each request builds a
 * CodeProvider, runs a Vsa hosting Runtime under a root namespace and instantiates a type found by
 * name, with bNewName inserting the company namespace into both. In VBNET mode the assembly comes
 * from the caller's per-brand PKDataCache or is loaded from a versioned path by LoadVBNETAssembly,
 * and the class is made with CreateInstance. Initialize must run before anything else, and every
 * GetObject call first sets the shared brand fields (ID, DLL prefix, folder) that the loaders and
 * cache lookups read. GeneratePKCache fills a new PKDataCache in two passes over the brands and
 * restores those brand fields when it is done.
 */
using System;
using System.Diagnostics;
using System.Collections.Generic;
using System.IO;
using System.Reflection;
using System.Runtime.Remoting;

using Microsoft;
using Microsoft.Vsa;

using Microsoft.Vsa.Hosting;

using System.CodeDom.Compiler;
using Microsoft.CSharp;

using ZALDETIA.CommonLibrary;
using PKCommonLibrary = ZALDETIA.CommonLibrary;
using TraceTool;
using ApplicationConfiguration = ZALDETIA.ApplicationConfiguration;

namespace WeltaRia
{
    public class TelvoTia : IASIClassFactory, System.ICloneable
    {
        /// <summary>
        /// Subfolder names placed between the brand folder and the DLL name, for example sBasePath
        /// + "\North" + "\w\" + "W12.dll". Each one has a backslash at both ends, so the names on
        /// either side can be joined to it directly; the NGEN branch of LoadVBNETAssembly trims the
        /// trailing one.
        /// </summary>
        const string m_sWrappingDirectory = @"\wrap\";
        const string m_sWindowDirectory = @"\w\";
        const string m_sWindowsetDirectory = @"\ws\";
        const string m_sGrillePatternDirectory = @"\gp\";
        const string m_sGrilleAppDirectory = @"\ga\";
        const string m_sCommonDirectory = @"\common\";
        const string m_sParametricDirectory = @"\p\";
        const string m_GrilleEngineDirectory = @"\ge\";
        const string m_sLibraryDirectory = @"\library\";
        const string m_WindowgroupDirectory = @"\windowgroup\";

        /// <summary>
        /// Passed to every engine's ClientDebug, and when true Initialize turns off NGEN-compliant
        /// loading.
        /// </summary>
        private bool mbDebug;
        /// <summary>
        /// Read only by Initialize, where true turns off NGEN-compliant loading, and by Clone.
        /// </summary>
        private bool Remote
        {
            get { return m_bRemote; }
            set { m_bRemote = value; }
        }
        private bool UseCTest
        {
            get { return m_bUseCTest; }
            set { m_bUseCTest = value; }
        }
        /// <summary>
        /// Holds the value worked out in Initialize, not the raw argument; when true,
        /// LoadVBNETAssembly adds a private bin path and loads by assembly name instead of by file
        /// path.
        /// </summary>
        private bool NGENCompliantPKLoading { get; set; }
        /// <summary>
        /// Inserted after the root namespace prefix in the namespace and type names whenever
        /// bNewName is true.
        /// </summary>
        string msCompanyNameSpace;
        /// <summary>
        /// In non-NGEN VBNET loading this is the root of every versioned DLL path: this value +
        /// "\PK" + version + brand folder + subfolder + versioned DLL name.
        /// </summary>
        string m_sConfiguratorPath; //configurator.config.enc file path\Configurators\PP\PP1\
        /// <summary>
        /// The working path given to Initialize. It is searched for NewName.dat, passed to every
        /// CodeProvider, and used as the root for DLL paths when no version list is in use.
        /// </summary>
        string sBasePath;
        /// <summary>
        /// Chooses between the plain and the company-namespaced names in the VSA loaders.
        /// Initialize sets it only in VSA mode, so it is false in VBNET mode unless a retry flips
        /// it for a moment.
        /// </summary>
        bool bNewName;
        /// <summary>
        /// When this list is non-null and non-empty and m_iPKVersion is not negative,
        /// LoadVBNETAssembly requires an entry for each DLL it loads and throws when none is found.
        /// </summary>
        PKDLLInfoByVersionList m_alPKInfo = null;
        CompiledPKDLLTypes m_eCompiledPKDLLTypes;
        /// <summary>
        /// A negative value means the test directory layout, where a missing DLL is searched for by
        /// pattern instead of being looked up in the version list.
        /// </summary>
        int m_iPKVersion;
        /// <summary>
        /// The cache object passed to Initialize; GetPKDataCache reads the entry for
        /// m_iCurrentBrandID from it. It is null in clones.
        /// </summary>
        PKDataCache m_oPKDataCache = null;
        string PrivatePath { get; set; }
        bool RemoveConfiguratorDirectoryFromPrivateBinPaths { get; set; }

        ZALDETIA.CommonLibrary.Brands.BrandList m_lBrands = null;
        /// <summary>
        /// Either empty or the brand's BackendName followed by a dot, placed before DLL names in
        /// version-list keys and test-directory paths.
        /// </summary>
        string m_sBrandDllPrefix;
        /// <summary>
        /// Either empty or a backslash followed by the brand's BackendName, inserted after the base
        /// or versioned PK folder in DLL paths.
        /// </summary>
        string m_sBrandFolder;
        /// <summary>
        /// In backup mode Initialize rewrites the configurator path, and NGEN-compliant loading is
        /// turned off.
        /// </summary>
        bool m_bIsBackupMode;
        /// <summary>
        /// Key into m_oPKDataCache.BrandCache, set by SetBrandInformation on every GetObject call.
        /// </summary>
        int m_iCurrentBrandID;
        /// <summary>
        /// Bit flags; each Log method sends a trace message only when its own flag is set.
        /// </summary>
        private PKCommonLibrary.PKCacheLogLevels m_eTraceLog;

        // set up caches for vbnet
        private ZALDETIACache oCache = null;
        /// <summary>
        /// Holds Types resolved by GetParametricClass, keyed by the hash code of the class name, so
        /// later requests for the same class skip the engine run; oCache does the same for
        /// GetWindowClass, keyed by window ID. Both are used only in VSA mode.
        /// </summary>
        private ZALDETIACache oParametricCache = null;

        /// <summary>
        /// Backing fields for the Remote and UseCTest properties.
        /// </summary>
        private bool m_bRemote;
        private bool m_bUseCTest;

        /// <summary>
        /// Sets only the brand fields. The caches, paths and mode are set by Initialize, so
        /// Initialize must be called before GetObject or GeneratePKCache; in VSA mode a window or
        /// parametric request would otherwise read a null cache.
        /// </summary>
        public TelvoTia()
        {                       
            m_sBrandDllPrefix = string.Empty;
            m_sBrandFolder = string.Empty;
            m_iCurrentBrandID = 0;
        }
        
        /// <summary>
        /// Copies the host's settings into fields, casting the untyped arguments to their real
        /// types. A non-null ExtraInformation, CacheObject or AvailableBrands of another type
        /// causes an InvalidCastException. Every call creates new type caches and works out
        /// bNewName and NGENCompliantPKLoading again, so calling it again resets the factory.
        /// </summary>
        public void Initialize(bool Debug
                                , string sDataBaseLocation // This value is no longer used
                                , string sWorkingPath
                                , string CompanyNameSpace
                                , string ConfiguratorPath
                                , object ExtraInformation
                                , int CompiledDLLType
                                , object CacheObject
                                , object AvailableBrands
                                , int PKVersion
                                , bool Remote
                                , bool UseCTest
                                , string PrivatePath
                                , bool NGENCompliantPKLoading
                                , bool RemoveConfiguratorDirectoryFromPrivateBinPaths
                                , ZALDETIA.CommonLibrary.PKCacheLogLevels traceLevels
                                , bool IsBackupMode
            )
        {
            this.Remote = Remote;
            this.UseCTest = UseCTest;

            mbDebug = Debug;

            m_iPKVersion = PKVersion;

            msCompanyNameSpace = CompanyNameSpace;

            m_bIsBackupMode = IsBackupMode;
            // Worked example: "C:\Data\Backup\Configurators\PP\PP1" is lowercased to
            // "c:\data\backup\configurators\pp\pp1", and the replacement then gives
            // "c:\data\Configurators\PP\PP1". A path that lacks the backup segment is still
            // lowercased.
            if (m_bIsBackupMode)
            {
                m_sConfiguratorPath = ConfiguratorPath.ToLower().Replace(@"\backup\configurators\pp\pp1", @"\Configurators\PP\PP1");
            }
            else
            {
                m_sConfiguratorPath = ConfiguratorPath;
            }

            // A null argument stays null, which sends LoadVBNETAssembly down the test-directory
            // branch.
            m_alPKInfo = (PKDLLInfoByVersionList)ExtraInformation;
            // Any integer is accepted by the enum cast; a value that matches neither VSA nor VBNET
            // still gets the VSA code path in the loaders, because they only check for VBNET.
            m_eCompiledPKDLLTypes = (CompiledPKDLLTypes)CompiledDLLType;

            m_oPKDataCache = (PKDataCache)CacheObject;

            // NGEN-compliant loading needs every one of these conditions. For example, Debug =
            // true, a negative PKVersion or an empty version list each force it off, whatever the
            // caller asked for.
            this.NGENCompliantPKLoading = NGENCompliantPKLoading && !Debug && !Remote && !UseCTest && PKVersion >= 0 && m_alPKInfo != null && m_alPKInfo.Count > 0 && !m_bIsBackupMode;

            this.PrivatePath = PrivatePath;
            this.RemoveConfiguratorDirectoryFromPrivateBinPaths = RemoveConfiguratorDirectoryFromPrivateBinPaths;

            m_eTraceLog = traceLevels;

            // Without a brand list, SetBrandInformation leaves the DLL prefix and brand folder
            // empty for every brand ID.
            if (AvailableBrands != null)
            {
                m_lBrands = (ZALDETIA.CommonLibrary.Brands.BrandList)AvailableBrands;
            }
            
            sBasePath = sWorkingPath;                       
            
            // create caches if necessary for vb.net
            oCache = new ZALDETIACache();
            // New caches on every Initialize, so Types resolved before a second Initialize are
            // dropped.
            oParametricCache = new ZALDETIACache();

            //see if this is a new name vsa config
            if ( m_eCompiledPKDLLTypes == CompiledPKDLLTypes.VSA && File.Exists(sBasePath + "\\NewName.dat") )
            {
                // The namespaced layout is used only in VSA mode and only when NewName.dat exists
                // directly in the working path.
                bNewName = true;
                // A namespace made only of whitespace counts as missing, so Initialize throws
                // instead of building names like "WeltaRia.LoadedWindows. .WID5".
                if( msCompanyNameSpace == null || msCompanyNameSpace.Trim().Length == 0 )
                    throw new Exception("ERROR - company namespace was not found, but new pk was - add the company name space to the configurator.config.enc file");
            }
            else
            {
                // Always the result in VBNET mode, which is why the VBNET loaders can use fixed
                // namespaces.
                bNewName = false;
            }
        }

        /// <summary>
        /// Both caches are disposed and set to null, so a second call does nothing. After this, VSA
        /// window and parametric requests would read a null cache, so the factory should not be
        /// used again.
        /// </summary>
        public void Dispose()
        {
            if (oCache != null)
            {
                oCache.Dispose();
                oCache = null;
            }
            if (oParametricCache != null)
            {
                oParametricCache.Dispose();
                oParametricCache = null;
            }
        }

        /// <summary>
        /// Every VSA request gets its own provider, built from the working path, the version list
        /// and the configurator path.
        /// </summary>
        private CodeProvider GetCodeProvider()
        {
            return new CodeProvider(sBasePath, m_alPKInfo, m_sConfiguratorPath);
        }

        /// <summary>
        /// The brand folder, DLL prefix and brand ID are saved here and restored at the end,
        /// because GeneratePKCacheForBrand overwrites them for each brand. Object requests made
        /// later must see the factory's own brand again.
        /// </summary>
        public object GeneratePKCache(List<PKCommonLibrary.PKDLLTypes> lstPKCacheExclusion, ZALDETIA.CommonLibrary.Brands.BrandList brandsToCache, ApplicationConfiguration.clsApplicationConfiguration appConfig, object MRUInformation, bool allowLimitedCache)
        {
            // Limits are applied only when both allowLimitedCache is true and appConfig is
            // present. For example, allowLimitedCache = true with appConfig = null passes four
            // zero limits and false, which gives an unlimited cache in which every listed DLL of
            // each type is loaded.
            bool limited = allowLimitedCache && appConfig != null;
            return GeneratePKCache(lstPKCacheExclusion, brandsToCache, limited ? appConfig.PKCacheWindowLimit : 0, limited ? appConfig.PKCacheGrilleAppLimit : 0,
                limited ? appConfig.PKCacheGrillePatternLimit : 0, limited ? appConfig.PKCachePKLibraryLimit : 0, MRUInformation, limited);
        }

        /// <summary>The same cache with the limits given (the class factory's form).</summary>
        public PKDataCache GeneratePKCache(List<PKCommonLibrary.PKDLLTypes> lstPKCacheExclusion, ZALDETIA.CommonLibrary.Brands.BrandList brandsToCache, int windowLimit, int grilleAppLimit, int grillePatternLimit, int pkLibraryLimit, object MRUInformation, bool allowLimitedCache)
        {
            string origBrandFolder = m_sBrandFolder;
            string origBrandDllPrefix = m_sBrandDllPrefix;
            int origBrandID = m_iCurrentBrandID;
            
            // Every call creates a new cache; m_oPKDataCache is not changed, so the result must be
            // handed to a factory's Initialize before GetObject can use it.
            PKDataCache pkdataCache = new PKDataCache(m_eTraceLog);

            // When this is false the four limits keep whatever values the PKDataCache constructor
            // gives them.
            if (allowLimitedCache)
            {
                pkdataCache.WindowLimit = windowLimit;
                pkdataCache.GrilleAppLimit = grilleAppLimit;
                pkdataCache.GrillePatternLimit = grillePatternLimit;
                pkdataCache.PKLibraryLimit = pkLibraryLimit;
            }

            // First pass: every brand gets its PKCachedData and registers its MRU entries in the
            // shared lists of pkdataCache. This must finish for all brands before
            // SetupMRUInformation, and that in turn must run before any assemblies are loaded.
            if (brandsToCache != null && brandsToCache.Count > 0)
            {
                foreach (ZALDETIA.CommonLibrary.Brands.Brand brand in brandsToCache)
                {
                    // The two calls differ only in passing null, which makes
                    // PreGeneratePKCacheForBrand register nothing for this brand.
                    if (MRUInformation == null)
                    {
                        pkdataCache.BrandCache.Add(brand.BrandID, PreGeneratePKCacheForBrand(lstPKCacheExclusion, brand, null, pkdataCache));
                    }
                    else
                    {
                        pkdataCache.BrandCache.Add(brand.BrandID, PreGeneratePKCacheForBrand(lstPKCacheExclusion, brand, (PKCacheMRUInformation)MRUInformation, pkdataCache));
                    }
                }
            }
            else
            {
                // With no brands, everything is cached under key 0. This matches GetPKDataCache
                // for BrandID 0 and the BrandID == 0 filter in GeneratePKCacheForBrand.
                if (MRUInformation == null)
                {
                    pkdataCache.BrandCache.Add(0, PreGeneratePKCacheForBrand(lstPKCacheExclusion, null, null, pkdataCache));
                }
                else
                {
                    pkdataCache.BrandCache.Add(0, PreGeneratePKCacheForBrand(lstPKCacheExclusion, null, (PKCacheMRUInformation)MRUInformation, pkdataCache));
                }
            }

            // Runs between the two passes, so the loading pass sees the preload entries this
            // creates.
            SetupMRUInformation(pkdataCache);

            if (brandsToCache != null && brandsToCache.Count > 0)
            {
                foreach (ZALDETIA.CommonLibrary.Brands.Brand brand in brandsToCache)
                {
                    // Second pass: loads assemblies into the PKCachedData made in the first pass.
                    // Each call overwrites m_sBrandFolder and m_sBrandDllPrefix for its own brand.
                    GeneratePKCacheForBrand(lstPKCacheExclusion, brand, pkdataCache.BrandCache[brand.BrandID], pkdataCache);
                }
            }
            else
            {
                GeneratePKCacheForBrand(lstPKCacheExclusion, null, pkdataCache.BrandCache[0], pkdataCache);
            }

            // Puts back the brand state that GetObject requests expect. If an exception leaves the
            // loading pass early, these lines do not run.
            m_sBrandFolder = origBrandFolder;
            m_sBrandDllPrefix = origBrandDllPrefix;
            m_iCurrentBrandID = origBrandID;
            
            return pkdataCache;
        }

        /// <summary>
        /// All four evictions run before any preload list is created, each over the whole data
        /// cache, so the preload lists are built from the entries left after eviction.
        /// </summary>
        private void SetupMRUInformation(PKDataCache pkCache)
        {
            pkCache.EvictLeastRecentlyUsedWindows();
            pkCache.EvictLeastRecentlyUsedGrilleApps();
            pkCache.EvictLeastRecentlyUsedGrillePatterns();
            pkCache.EvictLeastRecentlyUsedPKLibraries();

            pkCache.CreateWindowsForPreLoad();
            pkCache.CreateGrilleAppsForPreLoad();
            pkCache.CreateGrillePatternsForPreLoad();
            pkCache.CreatePKLibrariesForPreLoad();
        }
        
        /// <summary>
        /// Returns a new, empty PKCachedData in every case. Its only other effect is to add
        /// cache-info entries to the shared All* lists of pkdataCache for MRU items that still
        /// exist in this brand's version information.
        /// </summary>
        private PKCachedData PreGeneratePKCacheForBrand(List<PKCommonLibrary.PKDLLTypes> lstPKCacheExclusion, ZALDETIA.CommonLibrary.Brands.Brand oCurrentBrand, PKCacheMRUInformation MRUInformation, PKDataCache pkdataCache)
        {
            PKCachedData pkCache = new PKCachedData();

            // Without a version list or MRU information, nothing is registered and the brand
            // starts with an empty cache.
            if (m_alPKInfo != null && m_alPKInfo.Count > 0 && MRUInformation != null)
            {
                int iBrandID = 0;

                if (oCurrentBrand != null)
                {
                    iBrandID = oCurrentBrand.BrandID;
                }

                // Narrows the version list to this brand, so each MRU ID is checked only against
                // the brand's own DLLs.
                PKDLLInfoByVersionList brandPKInfo = m_alPKInfo.GetBrandSpecificPKDLLInfo(iBrandID);

                foreach (CachedObjectMRU wMRUInfo in MRUInformation.WindowMRUInfo.GetListByBrand(iBrandID))
                {
                    // MRU IDs with no matching Window entry for this brand are dropped without a
                    // log line. For example, if the MRU data lists window 17 but the brand's
                    // versions have no Window 17, nothing is added for it.
                    PKDLLInfoByVersion pkInfo = brandPKInfo.GetPKInfoByTypeAndID(PKCommonLibrary.PKDLLTypes.Window, wMRUInfo.ID, iBrandID);
                    
                    if (pkInfo != null)
                    {
                        pkdataCache.AllCachedWindows.Add(new WindowCacheInfo(wMRUInfo));
                        LogPKCacheMRULoading(pkInfo.PKDLLType, pkInfo.ID, pkInfo.BrandID);
                    }
                }

                // Same check as for windows, against GrilleApp entries.
                foreach (CachedObjectMRU gaMRUInfo in MRUInformation.GrilleAppMRUInfo.GetListByBrand(iBrandID))
                {
                    PKDLLInfoByVersion pkInfo = brandPKInfo.GetPKInfoByTypeAndID(PKCommonLibrary.PKDLLTypes.GrilleApp, gaMRUInfo.ID, iBrandID);
                    
                    if (pkInfo != null)
                    {
                        pkdataCache.AllCachedGrilleApps.Add(new GrilleAppCacheInfo(gaMRUInfo));
                        LogPKCacheMRULoading(pkInfo.PKDLLType, pkInfo.ID, pkInfo.BrandID);
                    }
                }
                                
                // Same check, against GrillePattern entries.
                foreach (CachedObjectMRU gpMRUInfo in MRUInformation.GrillePatternMRUInfo.GetListByBrand(iBrandID))
                {
                    PKDLLInfoByVersion pkInfo = brandPKInfo.GetPKInfoByTypeAndID(PKCommonLibrary.PKDLLTypes.GrillePattern, gpMRUInfo.ID, iBrandID);
                    
                    if (pkInfo != null)
                    {
                        pkdataCache.AllCachedGrillePatterns.Add(new GrillePatternCacheInfo(gpMRUInfo));
                        LogPKCacheMRULoading(pkInfo.PKDLLType, pkInfo.ID, pkInfo.BrandID);
                    }
                }

                // Same check, against PKLibrary entries; here MRU entries are per ID, while the
                // loading pass later stores libraries per class name.
                foreach (CachedObjectMRU pkMRUInfo in MRUInformation.PKLibraryMRUInfo.GetListByBrand(iBrandID))
                {
                    PKDLLInfoByVersion pkInfo = brandPKInfo.GetPKInfoByTypeAndID(PKCommonLibrary.PKDLLTypes.PKLibrary, pkMRUInfo.ID, iBrandID);
                    
                    if (pkInfo != null)
                    {
                        pkdataCache.AllCachedPKLibraries.Add(new PKLibraryCacheInfo(pkMRUInfo));
                        LogPKCacheMRULoading(pkInfo.PKDLLType, pkInfo.ID, pkInfo.BrandID);
                    }
                }
            }

            return pkCache;
        }

        /// <summary>
        /// Loads every DLL listed for exactly this brand whose type is not in lstPKCacheExclusion,
        /// and stores each assembly in pkCache by type. lstPKCacheExclusion must not be null. Types
        /// with no case below are skipped.
        /// </summary>
        private void GeneratePKCacheForBrand(List<PKCommonLibrary.PKDLLTypes> lstPKCacheExclusion, ZALDETIA.CommonLibrary.Brands.Brand oCurrentBrand, PKCachedData pkCache, PKDataCache dataCache)
        {
            // The base DLL names in the version list already carry the brand prefix, so the
            // prefix is cleared here and the versioned-path lookup key is the base name alone.
            m_sBrandFolder = string.Empty;           
            m_sBrandDllPrefix = string.Empty;
            // Brand 0 stands for "no brand". Only entries whose BrandID equals this value are
            // loaded, so brand 0 DLLs are not shared with other brands.
            int currentBrandID = 0;

            if (oCurrentBrand != null)
            {
                m_sBrandFolder = string.IsNullOrEmpty(oCurrentBrand.BackendName) ? string.Empty : @"\" + oCurrentBrand.BackendName;
                currentBrandID = oCurrentBrand.BrandID;
            }

            if (m_alPKInfo != null && m_alPKInfo.Count > 0)
            {
                foreach (PKDLLInfoByVersion PKInfo in m_alPKInfo)
                {
                    if (!lstPKCacheExclusion.Contains(PKInfo.PKDLLType) && currentBrandID == PKInfo.BrandID)
                    {
                        // A null subfolder after the switch means "skip this DLL"; a non-null
                        // pDictonary means the assembly is stored by DLL name instead of by ID.
                        string psWithinPKDirectory = null;
                        Dictionary<string, Assembly> pDictonary = null;
                        string psDllName = PKInfo.BaseDLLName;
                        bool pbReturnNullOnError = false;
                        PKCommonLibrary.PKDLLTypes enType = PKInfo.PKDLLType;
                        CachedObjectMRUAssembly pMRUCache = null;

                        switch (enType)
                        {
                            case PKCommonLibrary.PKDLLTypes.GrilleApp:
                                // Limited types load only when their limit is 0 (no limit) or when
                                // the preload step has already made an entry for this ID. For
                                // example, with GrilleAppLimit 20 and no entry for ID 8, GA 8 is
                                // skipped here and loaded from disk later by
                                // GetGrilleAppClassVBNET.
                                if (dataCache.GrilleAppLimit == 0 || pkCache.GrilleAppCacheClass.ContainsKey(PKInfo.ID))
                                {
                                    psWithinPKDirectory = m_sGrilleAppDirectory;
                                    if (pkCache.GrilleAppCacheClass.ContainsKey(PKInfo.ID))
                                    {
                                        // The existing preload entry is kept, so the assembly is
                                        // attached to it instead of a second entry being added for
                                        // the same ID.
                                        pMRUCache = pkCache.GrilleAppCacheClass[PKInfo.ID];
                                    }
                                }
                                break;

                            case PKCommonLibrary.PKDLLTypes.GrillePattern:
                                if (dataCache.GrillePatternLimit == 0 || pkCache.GrillePatternCacheClass.ContainsKey(PKInfo.ID))
                                {
                                    psWithinPKDirectory = m_sGrillePatternDirectory;
                                    if (pkCache.GrillePatternCacheClass.ContainsKey(PKInfo.ID))
                                    {
                                        pMRUCache = pkCache.GrillePatternCacheClass[PKInfo.ID];
                                    }
                                }
                                break;

                            // Parametrics, window sets and wrappings are always loaded, whatever
                            // the limits, and are stored by DLL name.
                            case PKCommonLibrary.PKDLLTypes.Parametric:
                                {
                                    pDictonary = pkCache.ParametricCacheAssembly;
                                    psWithinPKDirectory = m_sParametricDirectory;
                                }
                                break;

                            // Same rule as grille apps, using the window limit and the window
                            // class map.
                            case PKCommonLibrary.PKDLLTypes.Window:
                                if (dataCache.WindowLimit == 0 || pkCache.WindowCacheClass.ContainsKey(PKInfo.ID))
                                {
                                    psWithinPKDirectory = m_sWindowDirectory;
                                    if (pkCache.WindowCacheClass.ContainsKey(PKInfo.ID))
                                    {
                                        pMRUCache = pkCache.WindowCacheClass[PKInfo.ID];
                                    }
                                }
                                break;

                            case PKCommonLibrary.PKDLLTypes.Windowset:
                                {
                                    pDictonary = pkCache.WindowsetCacheAssembly;
                                    psWithinPKDirectory = m_sWindowsetDirectory;
                                }
                                break;

                            case PKCommonLibrary.PKDLLTypes.Wrap:
                                {
                                    pDictonary = pkCache.WrappingCacheAssembly;
                                    psWithinPKDirectory = m_sWrappingDirectory;
                                }
                                break;

                            // Libraries need no pMRUCache, because the second switch finds or adds
                            // entries by class name.
                            case PKCommonLibrary.PKDLLTypes.PKLibrary:
                                if (dataCache.PKLibraryLimit == 0 || pkCache.PKLibraryCacheClass.ContainsKey(PKInfo.ID))
                                {
                                    psWithinPKDirectory = m_sLibraryDirectory;
                                }
                                break;

                            case PKCommonLibrary.PKDLLTypes.Common:
                                psWithinPKDirectory = m_sCommonDirectory;
                                break;

                            case PKCommonLibrary.PKDLLTypes.GrilleEngine:
                              psWithinPKDirectory = m_GrilleEngineDirectory;
                              break;
                            
                            case PKCommonLibrary.PKDLLTypes.Library:
                                psWithinPKDirectory = m_sLibraryDirectory;
                                break;

                            // The only type loaded with errors suppressed. A missing WindowGroup
                            // DLL stores a null assembly, so GetWindowGroupClassVBNET later tries
                            // to load it from disk.
                            case PKCommonLibrary.PKDLLTypes.WindowGroup:
                                psWithinPKDirectory = m_WindowgroupDirectory;
                                pbReturnNullOnError = true;
                                break;

                        }

                        if (psWithinPKDirectory != null)
                        {
                            // Uses the brand folder set above and the empty prefix, so the
                            // version-list key is the base name alone.
                            Assembly CachedAssembly = LoadVBNETAssembly(psDllName, enType, psWithinPKDirectory, pbReturnNullOnError);

                            LogPKCacheAssemblyLoading(PKInfo.PKDLLType, PKInfo.ID, CachedAssembly);

                            if (pDictonary != null)
                            {
                                // Keyed by the DLL's base name. Because this is a Dictionary, a
                                // second entry with the same base name for this brand throws an
                                // ArgumentException and stops the whole cache build.
                                pDictonary.Add(psDllName, CachedAssembly);
                            }
                            else
                            {
                                switch (enType)
                                {
                                    case PKCommonLibrary.PKDLLTypes.GrilleApp:
                                        // Without a preload entry, a new one is added, stamped
                                        // with the data cache's current MRU number for this type.
                                        if (pMRUCache != null)
                                        {
                                            pMRUCache.Assembly = CachedAssembly;
                                        }
                                        else
                                        {
                                            pkCache.GrilleAppCacheClass.Add(PKInfo.ID, new GrilleAppCacheInfo(null, CachedAssembly, dataCache.CurrentGrilleAppMRUNumber, PKInfo.ID, PKInfo.BrandID));
                                        }
                                        break;

                                    case PKCommonLibrary.PKDLLTypes.GrillePattern:
                                        if (pMRUCache != null)
                                        {
                                            pMRUCache.Assembly = CachedAssembly;
                                        }
                                        else
                                        {
                                            pkCache.GrillePatternCacheClass.Add(PKInfo.ID, new GrillePatternCacheInfo(null, CachedAssembly, dataCache.CurrentGrillePatternMRUNumber, PKInfo.ID, PKInfo.BrandID));
                                        }
                                        break;

                                    case PKCommonLibrary.PKDLLTypes.Window:
                                        if (pMRUCache != null)
                                        {
                                            pMRUCache.Assembly = CachedAssembly;
                                        }
                                        else
                                        {
                                            pkCache.WindowCacheClass.Add(PKInfo.ID, new WindowCacheInfo(null, CachedAssembly, dataCache.CurrentWindowMRUNumber, PKInfo.ID, PKInfo.BrandID));
                                        }
                                        break;

                                    case PKCommonLibrary.PKDLLTypes.PKLibrary:
                                        // One list per library ID, holding an entry for each class
                                        // whose direct base type is AVSAPKLibrary. Classes that
                                        // derive from it only indirectly are not added. A preload
                                        // entry with the same class name gets the assembly
                                        // attached instead.
                                        if(!pkCache.PKLibraryCacheClass.ContainsKey(PKInfo.ID))
                                        {
                                            pkCache.PKLibraryCacheClass.Add(PKInfo.ID, new PKLibraryCacheInfoList(CachedAssembly));
                                        }

                                        foreach (Type libraryType in CachedAssembly.GetTypes())
                                        {
                                            if (libraryType.IsClass && libraryType.BaseType == typeof(AVSAPKLibrary))
                                            {
                                                if (pkCache.PKLibraryCacheClass[PKInfo.ID].ContainsKey(libraryType.Name))
                                                {
                                                    pkCache.PKLibraryCacheClass[PKInfo.ID][libraryType.Name].Assembly = CachedAssembly;
}
                                                else
                                                {
                                                    pkCache.PKLibraryCacheClass[PKInfo.ID].Add(libraryType.Name, new PKLibraryCacheInfo(null, CachedAssembly, dataCache.CurrentPKLibraryMRUNumber, PKInfo.ID, libraryType.Name, PKInfo.BrandID));
                                                }
                                            }
                                        }
                                        break;

                                    case PKCommonLibrary.PKDLLTypes.Common:
                                        // Single-assembly types: if a brand lists more than one
                                        // DLL of the type, the last one loaded is kept.
                                        pkCache.CommonAssembly = CachedAssembly;
                                        break;

                                    case PKCommonLibrary.PKDLLTypes.GrilleEngine:
                                      pkCache.GrilleEngineAssembly = CachedAssembly;
                                      break;

                                  case PKCommonLibrary.PKDLLTypes.Library:
                                        pkCache.LibraryAssembly = CachedAssembly;
                                        break;

                                    case PKCommonLibrary.PKDLLTypes.WindowGroup:
                                        pkCache.WindowGroupAssembly = CachedAssembly;
                                        break;
                                }
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Always clears the prefix and folder first, so a brand ID not in the list, or a brand
        /// with no BackendName, leaves both empty while m_iCurrentBrandID still takes the new ID.
        /// For example, BackendName "North" gives prefix "North." and folder "\North".
        /// </summary>
        private void SetBrandInformation(int BrandID)
        {
            m_sBrandDllPrefix = string.Empty;           
            m_sBrandFolder = string.Empty;            

            m_iCurrentBrandID = BrandID;

            if (m_lBrands != null)
            {
                ZALDETIA.CommonLibrary.Brands.Brand brand = m_lBrands.Find(m_iCurrentBrandID);

                if (brand != null)
                {
                    m_sBrandDllPrefix = string.IsNullOrEmpty(brand.BackendName) ? string.Empty : brand.BackendName + ".";
                    m_sBrandFolder = string.IsNullOrEmpty(brand.BackendName) ? string.Empty : @"\" + brand.BackendName;
                }
            }
        }

        /// <summary>
        /// The type name is matched without regard to case. ID goes through Int32.Parse, so a
        /// non-numeric ID throws FormatException, except for "parametric", where ID is the class
        /// name. An unknown type returns null. The workstation types have no VBNET branch and
        /// always use the engine.
        /// </summary>
        public object GetObject(string Type, string ID, string Moniker, int BrandID)
        {
            SetBrandInformation(BrandID);

            switch (Type.ToLower())
            {
                case "window":                    
                    return GetWindowClass(Int32.Parse(ID), Moniker, false);

                case "windowset":                    
                    return GetWindowSetClass(Int32.Parse(ID), Moniker, false);

                case "parametric":                    
                    return GetParametricClass(ID, Moniker, false);

                case "grillepattern":                    
                   return GetGrillePatternClass(Int32.Parse(ID), Moniker, false);

                case "grilleapp":                    
                    return GetGrilleAppClass(Int32.Parse(ID), Moniker, false);

                case "workstationclassmull":                    
                    return GetWorkStationClassMull(Int32.Parse(ID), Moniker, false);

                case "workstationclasswindow":                    
                     return GetWorkStationClassWindow(Int32.Parse(ID), Moniker, false);

                case "pklibrary":                    
                     // Here the Moniker argument is passed on as the library class name, not as a
                     // moniker.
                     return GetPKLibraryClass(Int32.Parse(ID), Moniker);
            }

            return null;
        }
                
        /// <summary>
        /// The grille engine receives ID as its moniker; the mull window group parses ID as a
        /// wrapping ID.
        /// </summary>
        public object GetObject(string Type, string ID, int BrandID)
        {
            SetBrandInformation(BrandID);

            switch (Type.ToLower())
            {
                case "grilleengine":                    
                    return GetGrilleEngineClass(ID, false);
                    
                case "mullwindowgroup":                    
                    return GetMullWindowGroupClass(Int32.Parse(ID), false);
            }

            return null;
        }

        /// <summary>
        /// Only the window group path reports errors through FailedException; the library and
        /// common paths throw instead and leave it null.
        /// </summary>
        public object GetObject(string Type, int BrandID, out Exception FailedException)
        {
            FailedException = null;
            SetBrandInformation(BrandID);

            switch (Type.ToLower())
            {
                case "library":
                    return GetLibraryClass(false);

                case "common":                    
                    return GetCommonClass(false);

                case "windowgroup":
                    return GetWindowGroupClass(false, out FailedException);
            }

            return null;
        }

        /// <summary>
        /// For callers that do not need the window group error; a failed window group load then
        /// simply returns null.
        /// </summary>
        public object GetObject(string Type, int BrandID)
        {
            Exception FailedException;
            return GetObject(Type, BrandID, out FailedException);
        }
        
        /// <summary>
        /// The engine moniker is built from the ID alone and the class name is used only to find
        /// the type, so different classes of one library each run the engine again. There is no
        /// retry here. A class name that is not found leaves oLibraryType null, which makes
        /// CreateInstance throw.
        /// </summary>
        private object GetPKLibraryClass(int ID, string Class)
        {
            if (m_eCompiledPKDLLTypes == CompiledPKDLLTypes.VBNET)
            {
                return GetPKLibraryClassVBNET(ID, Class);
            }

            AVSAPKLibrary oLibrary = null;
            Type oLibraryType = null;

            string file_moniker2 = "com.asicode://paradigmplus//PKLibrary//" + ID.ToString();
            CodeProvider codeProvider = GetCodeProvider();
            // Every VSA loader uses the same sequence: create the Runtime from the provider's
            // version and moniker, attach the provider, Load, set ClientDebug and RootNamespace,
            // then Run and read EngineAssembly.
            Microsoft.Vsa.Hosting.Runtime engine = new Microsoft.Vsa.Hosting.Runtime(codeProvider.GetPKVersion(file_moniker2), codeProvider.GetMoniker(file_moniker2));
            engine.SetCodeProviderLocal(codeProvider);
            engine.Load(null);
            engine.ClientDebug = mbDebug;
            if (bNewName)
            {
                engine.RootNamespace = "WeltaRia.PKLibrary." + msCompanyNameSpace;
            }
            else
            {
                engine.RootNamespace = "WeltaRia.PKLibrary";
            }

            engine.Run();

            Assembly engineAssembly = engine.EngineAssembly;

            if (bNewName)
            {
                oLibraryType = engineAssembly.GetType("WeltaRia.PKLibrary." + msCompanyNameSpace + "." + Class);
            }
            else
            {
                oLibraryType = engineAssembly.GetType("WeltaRia.PKLibrary." + Class);
            }

            oLibrary = (AVSAPKLibrary)Activator.CreateInstance(oLibraryType);
            
            // clean up code provider
            codeProvider.Dispose();
            codeProvider = null;
            
            return oLibrary;
        }

        /// <summary>
        /// On a cache hit by window ID only the instance is created; on a miss the engine runs
        /// once, and the resolved Type is stored under WID before it is instantiated. For example,
        /// WID 42 resolves "WeltaRia.LoadedWindows.WID42", or "WeltaRia.LoadedWindows.Co.WID42"
        /// when the company namespace is "Co" and bNewName is true.
        /// </summary>
        private object GetWindowClass(int WID, string Moniker, bool runAgain)
        {
            if (m_eCompiledPKDLLTypes == CompiledPKDLLTypes.VBNET)
            {
                return GetWindowClassVBNET(WID);
            }

            AWindow theWindow = null;
            Type windowType = null;

            windowType = (Type)oCache.GetData(WID);
            if (windowType == null)
            {
                CodeProvider codeProvider = GetCodeProvider();
                Microsoft.Vsa.Hosting.Runtime engine = new Microsoft.Vsa.Hosting.Runtime(codeProvider.GetPKVersion(Moniker), codeProvider.GetMoniker(Moniker));
                engine.SetCodeProviderLocal(codeProvider);
                engine.Load(null);
                engine.ClientDebug = mbDebug;
                if (bNewName)
                {
                    engine.RootNamespace = "WeltaRia.LoadedWindows." + msCompanyNameSpace;
                }
                else
                {
                    engine.RootNamespace = "WeltaRia.LoadedWindows";
                }

                try
                {
                    engine.Run();

                    Assembly engineAssembly = engine.EngineAssembly;

                    if (bNewName)
                    {
                        windowType = engineAssembly.GetType("WeltaRia.LoadedWindows." + msCompanyNameSpace + ".WID" + WID.ToString());
                    }
                    else
                    {
                        windowType = engineAssembly.GetType("WeltaRia.LoadedWindows.WID" + WID.ToString());
                    }
                    oCache.AddData(windowType, WID);

                    theWindow = (AWindow)Activator.CreateInstance(windowType);
                }
                catch
                {
                    // When runAgain is true, any failure is retried once with the other naming
                    // layout: bNewName is flipped, the method is called again with runAgain false
                    // so it cannot loop, and the flag is flipped back to its setting. Otherwise
                    // the exception is rethrown.
                    if (runAgain)
                    {
                        bNewName = !bNewName;
                        theWindow = (AWindow)GetWindowClass(WID, Moniker, false); //try again
                        bNewName = !bNewName;
                    }
                    else
                    {
                        throw;
                    }
                }

                // clean up code provider
                codeProvider.Dispose();
                codeProvider = null;
            }
            else
            {
                theWindow = (AWindow)Activator.CreateInstance(windowType);
            }

            return theWindow;
        }

        /// <summary>
        /// Resolves the fixed type VSAGrilleEngine under the chosen namespace. GetType is called
        /// with throwOnError and ignoreCase set, so a missing type is raised here and goes to the
        /// retry logic.
        /// </summary>
        private object GetGrilleEngineClass(string Moniker, bool runAgain)
        {
            if (m_eCompiledPKDLLTypes == CompiledPKDLLTypes.VBNET)
            {
                return GetGrilleEngineClassVBNET();
            }

            AGrilleEngine ge = null;
      
            CodeProvider codeProvider = GetCodeProvider();
            Microsoft.Vsa.Hosting.Runtime engine = new Microsoft.Vsa.Hosting.Runtime(codeProvider.GetPKVersion(Moniker), codeProvider.GetMoniker(Moniker));
            engine.SetCodeProviderLocal(codeProvider);
            engine.Load(null);
            if (bNewName)
            {
                engine.RootNamespace = "WeltaRia.GrilleEngine." + msCompanyNameSpace;
            }
            else
            {
                engine.RootNamespace = "WeltaRia.GrilleEngine";
            }
            engine.ClientDebug = mbDebug;
            try
            {
                engine.Run();
                Assembly engineAssembly = engine.EngineAssembly;

                Type t = null;
                if (bNewName)
                {
                    t = engineAssembly.GetType("WeltaRia.GrilleEngine." + msCompanyNameSpace + ".VSAGrilleEngine", true, true);
                }
                else
                {
                    t = engineAssembly.GetType("WeltaRia.GrilleEngine.VSAGrilleEngine", true, true);
                }

                ge = (AGrilleEngine)Activator.CreateInstance(t);
            }
            catch
            {
                if (runAgain)
                {
                    bNewName = !bNewName;
                    ge = (AGrilleEngine)GetGrilleEngineClass(Moniker, false); //try again
                    bNewName = !bNewName;
                }
                else
                {
                    throw;
                }
            }
      
            // clean up code provider
            codeProvider.Dispose();
            codeProvider = null;
            engine = null;
      
            return ge;
        }
        
        /// <summary>
        /// Appends Data to the file Name and creates the file if it does not exist.
        /// </summary>
        private void WriteFile(string Name, string Data)
        {
            StreamWriter writer = new StreamWriter(Name, true);
            writer.Write(Data);
            writer.Close();
        }

        /// <summary>
        /// Same engine sequence as windows, without a type cache; the window set type is named WSID
        /// plus the ID, found without regard to case.
        /// </summary>
        private object GetWindowSetClass(int WSID, string Moniker, bool runAgain)
        {
            if (m_eCompiledPKDLLTypes == CompiledPKDLLTypes.VBNET)
            {
                return GetWindowSetClassVBNET(WSID);
            }

            AWindowset windowset = null;

            CodeProvider codeProvider = GetCodeProvider();
            Microsoft.Vsa.Hosting.Runtime engine = new Microsoft.Vsa.Hosting.Runtime(codeProvider.GetPKVersion(Moniker), codeProvider.GetMoniker(Moniker));
            engine.SetCodeProviderLocal(codeProvider);
            engine.Load(null);
            engine.ClientDebug = mbDebug;
            if (bNewName)
            {
                engine.RootNamespace = "WeltaRia.LoadedWindowSets." + msCompanyNameSpace;
            }
            else
            {
                engine.RootNamespace = "WeltaRia.LoadedWindowSets";
            }

            try
            {
                engine.Run();
                Assembly engineAssembly = engine.EngineAssembly;

                Type t = null;
                if (bNewName)
                {
                    t = engineAssembly.GetType("WeltaRia.LoadedWindowSets." + msCompanyNameSpace + ".WSID" + WSID.ToString(), true, true);
                }
                else
                {
                    t = engineAssembly.GetType("WeltaRia.LoadedWindowSets.WSID" + WSID.ToString(), true, true);
                }

                object oWindowset = Activator.CreateInstance(t);

                windowset = (AWindowset)oWindowset;

            }
            catch
            {
                if (runAgain)
                {
                    bNewName = !bNewName;
                    windowset = (AWindowset)GetWindowSetClass(WSID, Moniker, false); //try again
                    bNewName = !bNewName;
                }
                else
                {
                    throw;
                }
            }

            // clean up code provider
            codeProvider.Dispose();
            codeProvider = null;
            engine = null;

            return windowset;
        }

        /// <summary>
        /// The cache key is Class.GetHashCode(), so repeated requests for the same class name reuse
        /// the stored Type without running the engine.
        /// </summary>
        private object GetParametricClass(string Class, string Moniker, bool runAgain)
        {
            if (m_eCompiledPKDLLTypes == CompiledPKDLLTypes.VBNET)
            {
                return GetParametricClassVBNET(Class, Moniker);
            }

            AParametric parametric = null;
            Type parametricType = null;

            parametricType = (Type)oParametricCache.GetData(Class.GetHashCode());
            if (parametricType == null)
            {
                CodeProvider codeProvider = GetCodeProvider();
                Microsoft.Vsa.Hosting.Runtime engine = new Microsoft.Vsa.Hosting.Runtime(codeProvider.GetPKVersion(Moniker), codeProvider.GetMoniker(Moniker));
                engine.SetCodeProviderLocal(codeProvider);
                engine.Load(null);
                engine.ClientDebug = mbDebug;
                if (bNewName)
                {
                    engine.RootNamespace = "WeltaRia.Parametrics." + msCompanyNameSpace;
                }
                else
                {
                    engine.RootNamespace = "WeltaRia.Parametrics";
                }

                try
                {
                    engine.Run();

                    Assembly engineAssembly = engine.EngineAssembly;

                    if (bNewName)
                    {
                        parametricType = engineAssembly.GetType("WeltaRia.Parametrics." + msCompanyNameSpace + "." + Class);
                    }
                    else
                    {
                        parametricType = engineAssembly.GetType("WeltaRia.Parametrics." + Class);
                    }

                    oParametricCache.AddData(parametricType, Class.GetHashCode());
                    
                    parametric = (AParametric)Activator.CreateInstance(parametricType);
                }
                catch
                {
                    if (runAgain)
                    {
                        bNewName = !bNewName;
                        parametric = (AParametric)GetParametricClass(Class, Moniker, false); //try again
                        bNewName = !bNewName;
                    }
                    else
                    {
                        throw;
                    }
                }
            }
            else
            {
                parametric = (AParametric)Activator.CreateInstance(parametricType);
            }
            
            return parametric;
        }

        /// <summary>
        /// Builds type GP plus the pattern ID. Each call runs the engine again, because no Type is
        /// cached.
        /// </summary>
        private object GetGrillePatternClass(int GPI, string Moniker, bool runAgain)
        {
            if (m_eCompiledPKDLLTypes == CompiledPKDLLTypes.VBNET)
            {
                return GetGrillePatternClassVBNET(GPI);
            }

            AGrillePattern gp = null;
            CodeProvider codeProvider = GetCodeProvider();
            Microsoft.Vsa.Hosting.Runtime engine = new Microsoft.Vsa.Hosting.Runtime(codeProvider.GetPKVersion(Moniker), codeProvider.GetMoniker(Moniker));
            engine.SetCodeProviderLocal(codeProvider);
            engine.Load(null);
            engine.ClientDebug = mbDebug;
            if (bNewName)
            {
                engine.RootNamespace = "WeltaRia.GrillePattern." + msCompanyNameSpace;
            }
            else
            {
                engine.RootNamespace = "WeltaRia.GrillePattern";
            }

            try
            {
                engine.Run();
                Assembly engineAssembly = engine.EngineAssembly;

                Type t = null;
                if (bNewName)
                {
                    t = engineAssembly.GetType("WeltaRia.GrillePattern." + msCompanyNameSpace + ".GP" + GPI.ToString());
                }
                else
                {
                    t = engineAssembly.GetType("WeltaRia.GrillePattern.GP" + GPI.ToString());
                }

                gp = (AGrillePattern)Activator.CreateInstance(t);

            }
            catch
            {
                if (runAgain)
                {
                    bNewName = !bNewName;
                    gp = (AGrillePattern)GetGrillePatternClass(GPI, Moniker, false); //try again
                    bNewName = !bNewName;
                }
                else
                {
                    throw;
                }
            }

            // clean up code provider
            codeProvider.Dispose();
            codeProvider = null;
            engine = null;

            return gp;
        }

        /// <summary>
        /// Builds type GA plus the app ID, with the same retry pattern as the other loaders.
        /// </summary>
        private object GetGrilleAppClass(int GAI, string Moniker, bool runAgain)
        {
            if (m_eCompiledPKDLLTypes == CompiledPKDLLTypes.VBNET)
            {
                return GetGrilleAppClassVBNET(GAI);
            }

            AGrilleApp ga = null;

            CodeProvider codeProvider = GetCodeProvider();
            Microsoft.Vsa.Hosting.Runtime engine = new Microsoft.Vsa.Hosting.Runtime(codeProvider.GetPKVersion(Moniker), codeProvider.GetMoniker(Moniker));
            engine.SetCodeProviderLocal(codeProvider);
            engine.Load(null);
            engine.ClientDebug = mbDebug;
            if (bNewName)
            {
                engine.RootNamespace = "WeltaRia.GrilleApp." + msCompanyNameSpace;
            }
            else
            {
                engine.RootNamespace = "WeltaRia.GrilleApp";
            }

            engine.ClientDebug = mbDebug;
            try
            {
                engine.Run();
                Assembly engineAssembly = engine.EngineAssembly;

                Type t = null;
                if (bNewName)
                {
                    t = engineAssembly.GetType("WeltaRia.GrilleApp." + msCompanyNameSpace + ".GA" + GAI.ToString());
                }
                else
                {
                    t = engineAssembly.GetType("WeltaRia.GrilleApp.GA" + GAI.ToString());
                }

                ga = (AGrilleApp)Activator.CreateInstance(t);
            }
            catch
            {
                if (runAgain)
                {
                    bNewName = !bNewName;
                    ga = (AGrilleApp)GetGrilleAppClass(GAI, Moniker, false); //try again
                    bNewName = !bNewName;
                }
                else
                {
                    throw;
                }
            }

            // clean up code provider
            codeProvider.Dispose();
            codeProvider = null;
            engine = null;

            return ga;
        }
        
        /// <summary>
        /// Builds type WRAP plus the ID, from a moniker made from the wrapping ID. The check for an
        /// ID below 0 applies only to the VSA path: an ID of -1 returns null there, while VBNET
        /// mode still tries to load "WRAP-1.dll".
        /// </summary>
        private object GetMullWindowGroupClass(int WrapID, bool runAgain)
        {
            if (m_eCompiledPKDLLTypes == CompiledPKDLLTypes.VBNET)
            {
                return GetMullWindowGroupClassVBNET(WrapID);
            }

            MIREVELWrapping wrapper = null;

            if (WrapID > -1)
            {
                CodeProvider codeProvider = GetCodeProvider();
                Microsoft.Vsa.Hosting.Runtime engine = new Microsoft.Vsa.Hosting.Runtime(codeProvider.GetPKVersion("com.asicode://paradigmplus//Wrapping//" + WrapID.ToString()), codeProvider.GetMoniker("com.asicode://paradigmplus//Wrapping//" + WrapID.ToString()));
                engine.SetCodeProviderLocal(codeProvider);
                engine.Load(null);
                engine.ClientDebug = mbDebug;
                if (bNewName)
                {
                    engine.RootNamespace = "WeltaRia.Wrapping." + msCompanyNameSpace;
                }
                else
                {
                    engine.RootNamespace = "WeltaRia.Wrapping";
                }

                try
                {
                    engine.Run();
                    Assembly engineAssembly = engine.EngineAssembly;

                    Type t = null;
                    if (bNewName)
                    {
                        t = engineAssembly.GetType("WeltaRia.Wrapping." + msCompanyNameSpace + ".WRAP" + WrapID.ToString(), true, true);
                    }
                    else
                    {
                        t = engineAssembly.GetType("WeltaRia.Wrapping.WRAP" + WrapID.ToString(), true, true);
                    }
                    wrapper = (MIREVELWrapping)Activator.CreateInstance(t);
                }
                catch
                {
                    if (runAgain)
                    {
                        bNewName = !bNewName;
                        wrapper = (MIREVELWrapping)GetMullWindowGroupClass(WrapID, false); //try again
                        bNewName = !bNewName;
                    }
                    else
                    {
                        throw;
                    }
                }
            }
            return wrapper;
        }

        /// <summary>
        /// VSA only; resolves type WK plus the ID and casts it to AWorkStationMullGroup. A failed
        /// cast, like any other failure, goes to the retry logic.
        /// </summary>
        private object GetWorkStationClassMull(int ID, string Moniker, bool runAgain)
        {
            CodeProvider codeProvider = GetCodeProvider();
            Microsoft.Vsa.Hosting.Runtime engine = new Microsoft.Vsa.Hosting.Runtime(codeProvider.GetPKVersion(Moniker), codeProvider.GetMoniker(Moniker));
            engine.SetCodeProviderLocal(codeProvider);
      
            engine.Load(null);
            engine.ClientDebug = mbDebug;
            if (bNewName)
            {
                engine.RootNamespace = "WeltaRia.Workstation." + msCompanyNameSpace;
            }
            else
            {
                engine.RootNamespace = "WeltaRia.Workstation";
            }

            try
            {
                engine.Run();
                Assembly engineAssembly = engine.EngineAssembly;

                Type t = null;
                if (bNewName)
                {
                    t = engineAssembly.GetType("WeltaRia.Workstation." + msCompanyNameSpace + ".WK" + ID.ToString());
                }
                else
                {
                    t = engineAssembly.GetType("WeltaRia.Workstation.WK" + ID.ToString());
                }
                AWorkStationMullGroup productClasses = (AWorkStationMullGroup)Activator.CreateInstance(t);

                return productClasses;
            }
            catch
            {
                if (runAgain == true)
                {
                    bNewName = !bNewName;
                    object o = GetWorkStationClassMull(ID, Moniker, false); //try again
                    bNewName = !bNewName;
                    return o;
                }
                else
                {
                    throw;
                }
            }
        }

        /// <summary>
        /// Resolves the same WK type name as GetWorkStationClassMull and differs only in casting to
        /// AWorkStationWindow.
        /// </summary>
        private object GetWorkStationClassWindow(int ID, string Moniker, bool runAgain)
        {
            CodeProvider codeProvider = GetCodeProvider();
            Microsoft.Vsa.Hosting.Runtime engine = new Microsoft.Vsa.Hosting.Runtime(codeProvider.GetPKVersion(Moniker), codeProvider.GetMoniker(Moniker));
            engine.SetCodeProviderLocal(codeProvider);
            engine.Load(null);
            engine.ClientDebug = mbDebug;
            if (bNewName)
            {
                engine.RootNamespace = "WeltaRia.Workstation." + msCompanyNameSpace;
            }
            else
            {
                engine.RootNamespace = "WeltaRia.Workstation";
            }
 
            try
            {
                engine.Run();
                Assembly engineAssembly = engine.EngineAssembly;

                Type t = null;
                if (bNewName)
                {
                    t = engineAssembly.GetType("WeltaRia.Workstation." + msCompanyNameSpace + ".WK" + ID.ToString());
                }
                else
                {
                    t = engineAssembly.GetType("WeltaRia.Workstation.WK" + ID.ToString());
                }
                AWorkStationWindow productClasses = (AWorkStationWindow)Activator.CreateInstance(t);

                return productClasses;
            }
            catch
            {
                if (runAgain == true)
                {
                    bNewName = !bNewName;
                    object o = GetWorkStationClassWindow(ID, Moniker, false); //try again
                    bNewName = !bNewName;
                    return o;
                }
                else
                {
                    throw;
                }
            }
        }

        /// <summary>
        /// Errors are not thrown: with runAgain false, the exception is returned in FailedException
        /// and the result is null. A null EngineAssembly also returns null, but with
        /// FailedException left null.
        /// </summary>
        private object GetWindowGroupClass(bool runAgain, out Exception FailedException)
        {
            FailedException = null;

            if (m_eCompiledPKDLLTypes == CompiledPKDLLTypes.VBNET)
            {
                return GetWindowGroupClassVBNET(out FailedException);
            }

            AWindowGroup wa = null;
            try
            {
                CodeProvider codeProvider = GetCodeProvider();
                Microsoft.Vsa.Hosting.Runtime engine = new Microsoft.Vsa.Hosting.Runtime(codeProvider.GetPKVersion("com.asicode://paradigmplus//WindowGroup"), codeProvider.GetMoniker("com.asicode://paradigmplus//WindowGroup"));
                engine.SetCodeProviderLocal(codeProvider);
                engine.Load(null);
                engine.ClientDebug = mbDebug;
                if (bNewName)
                {
                    engine.RootNamespace = "WeltaRia.VSAWindowGroup." + msCompanyNameSpace;
                }
                else
                {
                    engine.RootNamespace = "WeltaRia.VSAWindowGroup";
                }
                engine.Run();

                if (engine.EngineAssembly != null)
                {
                    Assembly engineAssembly = engine.EngineAssembly;

                    Type t = null;
                    if (bNewName)
                    {
                        t = engineAssembly.GetType("WeltaRia.VSAWindowGroup." + msCompanyNameSpace + ".WindowGroup", true, true);
                    }
                    else
                    {
                        t = engineAssembly.GetType("WeltaRia.VSAWindowGroup.WindowGroup", true, true);
                    }
                    wa = (AWindowGroup)Activator.CreateInstance(t);
                }
            }
            catch (Exception err)
            {
                if (runAgain == true)
                {
                    bNewName = !bNewName;
                    wa = (AWindowGroup)GetWindowGroupClass(false, out FailedException); //try again
                    bNewName = !bNewName;
                }
                else
                {
                    FailedException = err;
                }
            }
            return wa;
        }


        private object GetCommonClass(bool runAgain)
        {
            if (m_eCompiledPKDLLTypes == CompiledPKDLLTypes.VBNET)
            {
                return GetCommonClassVBNET();
            }
            
            CodeProvider codeProvider = GetCodeProvider();
            Microsoft.Vsa.Hosting.Runtime engine = new Microsoft.Vsa.Hosting.Runtime(codeProvider.GetPKVersion("com.asicode://paradigmplus//Common"), codeProvider.GetMoniker("com.asicode://paradigmplus//Common"));
            engine.SetCodeProviderLocal(codeProvider);
            engine.Load(null);
            engine.ClientDebug = mbDebug;
            if (bNewName)
            {
                engine.RootNamespace = "WeltaRia.Common." + msCompanyNameSpace;
            }
            else
            {
                engine.RootNamespace = "WeltaRia.Common";
            }
            
            try
            {
                engine.Run();
                Assembly engineAssembly = engine.EngineAssembly;

                Type t = null;
                if (bNewName)
                {
                    t = engineAssembly.GetType("WeltaRia.Common." + msCompanyNameSpace + ".Common", true, true);
                }
                else
                {
                    t = engineAssembly.GetType("WeltaRia.Common.Common", true, true);
                }

                // The created object is cast to MIREVELCommon, so a type with the matching name that
                // does not derive from it throws here and goes into the retry logic.
                return (MIREVELCommon)Activator.CreateInstance(t);
            }
            catch
            {
                if (runAgain == true)
                {
                    bNewName = !bNewName;
                    object o = GetCommonClass(false);// try again
                    bNewName = !bNewName;
                    return o;
                }
                else
                {
                    throw;
                }
            }
        }

        /// <summary>
        /// Errors are caught and not rethrown, so a failed Library load returns null; with runAgain
        /// true the other naming layout is tried first.
        /// </summary>
        private object GetLibraryClass(bool runAgain)
        {

            if (m_eCompiledPKDLLTypes == CompiledPKDLLTypes.VBNET)
            {
                return GetLibraryClassVBNET();
            }

            CodeProvider codeProvider = GetCodeProvider();

            MIREVELLibrary l = null;
            Microsoft.Vsa.Hosting.Runtime engine = new Microsoft.Vsa.Hosting.Runtime(codeProvider.GetPKVersion("com.asicode://paradigmplus//Library"), codeProvider.GetMoniker("com.asicode://paradigmplus//Library"));
            engine.SetCodeProviderLocal(codeProvider);
            engine.Load(null);
            engine.ClientDebug = mbDebug;
            if (bNewName)
            {
                engine.RootNamespace = "WeltaRia.Library." + msCompanyNameSpace;
            }
            else
            {
                engine.RootNamespace = "WeltaRia.Library";
            }

            try
            {
                engine.Run();
                if (engine.EngineAssembly != null)
                {
                    Assembly engineAssembly = engine.EngineAssembly;

                    Type t = null;
                    if (bNewName)
                    {
                        t = engineAssembly.GetType("WeltaRia.Library." + msCompanyNameSpace + ".Library", true, true);
                    }
                    else
                    {
                        t = engineAssembly.GetType("WeltaRia.Library.Library", true, true);
                    }
                    l = (MIREVELLibrary)Activator.CreateInstance(t);
                }
            }
            catch
            {
                if (runAgain == true)
                {
                    bNewName = !bNewName;
                    l = (MIREVELLibrary)GetLibraryClass(false); //try again
                    bNewName = !bNewName;
                }
            }
            return l;

        }

        #region VBNET Methods

        /// <summary>
        /// Finds the DLL path in one of three ways. With NGEN loading, a private bin path is added
        /// and the DLL is loaded by name. With a version list but no NGEN, the versioned path under
        /// the configurator is loaded. Without a version list, the working path is used. When
        /// ReturnNullOnError is true, any failure, including missing version information, returns
        /// null instead of throwing.
        /// </summary>
        private Assembly LoadVBNETAssembly(string BaseDLLName, PKCommonLibrary.PKDLLTypes DLLType, string sWithinPKDirectory, bool ReturnNullOnError)
        {
            Assembly retVal;

            try
            {
                bool newIsNGENed = false;
                string fullPrivatePathAndPkVersion = string.Empty;
                string DLLName;

                if (m_alPKInfo != null && m_alPKInfo.Count > 0 && m_iPKVersion >= 0)
                {
                    // Worked key: prefix "", base name "W12.dll" and type Window give "w12.dll:"
                    // followed by the Window enum's number, all lowercased, so the lookup ignores
                    // case.
                    string keyForPKInfo = (m_sBrandDllPrefix + BaseDLLName + ":" + Convert.ToInt32(DLLType).ToString()).ToLower();
                    if (m_alPKInfo.PKDLLInfoByBaseNameAndType.ContainsKey(keyForPKInfo))
                    {
                        PKDLLInfoByVersion dllInfo = m_alPKInfo.PKDLLInfoByBaseNameAndType[keyForPKInfo];
                        if (dllInfo != null)
                        {
                            if (NGENCompliantPKLoading)
                            {
                                newIsNGENed = true;

                                if (!RemoveConfiguratorDirectoryFromPrivateBinPaths)
                                {
                                    // Example: PrivatePath "Cfg", DLLPKVersion 3, brand folder
                                    // "\North" and subfolder "\w\" give "Cfg\PK3\North\w\",
                                    // trimmed to "Cfg\PK3\North\w"; with the configurator removal
                                    // flag set, the path starts at "PK3".
                                    fullPrivatePathAndPkVersion = fullPrivatePathAndPkVersion + PrivatePath + "\\";
                                }

                                fullPrivatePathAndPkVersion = fullPrivatePathAndPkVersion + "PK" + dllInfo.DLLPKVersion + m_sBrandFolder + sWithinPKDirectory;

                                if (fullPrivatePathAndPkVersion.EndsWith("\\"))
                                {
                                    fullPrivatePathAndPkVersion = fullPrivatePathAndPkVersion.Substring(0, fullPrivatePathAndPkVersion.Length - 1);
                                }

                                DLLName = dllInfo.VersionedDLLName;
                                // Assembly.Load takes an assembly name, so "W12_3.DLL" becomes
                                // "W12_3"; the extension check ignores case.
                                if (DLLName.EndsWith(".DLL", StringComparison.InvariantCultureIgnoreCase))
                                {
                                    DLLName = DLLName.Substring(0, DLLName.Length - 4); //strip .dll from the name of the file
                                }
                            }
                            else
                            {
                                // Example: with the same version and folders, this gives
                                // configurator path + "\PK3\North\w\" + the versioned DLL name,
                                // loaded by full path.
                                DLLName = m_sConfiguratorPath + @"\PK" + dllInfo.DLLPKVersion + m_sBrandFolder + sWithinPKDirectory + dllInfo.VersionedDLLName;
                            }
                        }
                        else
                        {
                            throw new Exception("ERROR - unable to find version information for " + BaseDLLName);
                        }
                    }
                    else
                    {
                        throw new Exception("ERROR - unable to find version information for " + BaseDLLName);
                    }
                }
                else
                {
                    //this is a test dat directory
                    DLLName = sBasePath + m_sBrandFolder + sWithinPKDirectory + m_sBrandDllPrefix + BaseDLLName;

                    // Only a negative PK version allows the pattern search. With a non-negative
                    // version and an empty list, a missing file is left for LoadFrom to fail on.
                    if (m_iPKVersion < 0 && !File.Exists(DLLName))
                    {
                        DLLName = FindFileForTestDirectory(BaseDLLName, sWithinPKDirectory);
                    }
                }

                if (newIsNGENed)
                {
                    // The folder is registered before Assembly.Load, so that loading by name can
                    // find the DLL in it.
                    ZALDETIA.CommonLibrary.PrivateBinPathManager.AddPrivateBinPath(fullPrivatePathAndPkVersion);
                    retVal = Assembly.Load(DLLName); // new name where the version is defined in the backup directory
                }
                else
                {
                    // With the platform's separators, so a PK library's own references resolve from its folder.
                    retVal = Assembly.LoadFrom(DLLName.Replace('\\', Path.DirectorySeparatorChar)); // old name where each brand has its own version of pk dll's
                }
            }
            catch
            {
                // Only WindowGroup loads during the cache build pass true here; every on-demand
                // loader passes false, so its errors reach the caller.
                if (ReturnNullOnError)
                {
                    retVal = null;
                }
                else
                {
                    throw;
                }
            }

            return retVal;
        }

        /// <summary>
        /// Looks up the wrapping assembly in the brand's cache by "WRAP&lt;id&gt;.dll", or loads
        /// it. CreateInstance ignores case, and a null result becomes an ApplicationException that
        /// names the assembly location.
        /// </summary>
        private object GetMullWindowGroupClassVBNET(int WrapID)
        {
            object pWrappingClass = null;
            Assembly pAssembly = null;
            PKCachedData pkCache = GetPKDataCache();

            if (pkCache != null && pkCache.WrappingCacheAssembly.ContainsKey("WRAP" + WrapID.ToString() + ".dll"))
            {
                pAssembly = (Assembly)pkCache.WrappingCacheAssembly["WRAP" + WrapID.ToString() + ".dll"];
            }
            else
            {
                pAssembly = LoadVBNETAssembly("WRAP" + WrapID.ToString() + ".dll", PKCommonLibrary.PKDLLTypes.Wrap, m_sWrappingDirectory, false);
            }

            if (pAssembly != null)
            {
                pWrappingClass = pAssembly.CreateInstance("WeltaRia.Wrapping.WRAP" + WrapID.ToString(), true);
                if (pWrappingClass == null)
                {
                    throw new ApplicationException("Could not create object " + pAssembly.Location + ".WeltaRia.Wrapping.WRAP" + WrapID.ToString());
                }
            }

            return pWrappingClass;
        }

        /// <summary>
        /// The cached entry is found by app ID, not by DLL name; without one the DLL
        /// "GA&lt;id&gt;.dll" is loaded from the grille app folder.
        /// </summary>
        private object GetGrilleAppClassVBNET(int GAI)
        {
            object pGrilleAppClass = null;
            Assembly pAssembly = null;
            PKCachedData pkCache = GetPKDataCache();

            if (pkCache != null && pkCache.GrilleAppCacheClass.ContainsKey(GAI))
            {
                pAssembly = (Assembly)pkCache.GrilleAppCacheClass[GAI].Assembly;
            }
            else
            {
                pAssembly = LoadVBNETAssembly("GA" + GAI.ToString() + ".dll", PKCommonLibrary.PKDLLTypes.GrilleApp, m_sGrilleAppDirectory, false);
            }

            if (pAssembly != null)
            {
                pGrilleAppClass = pAssembly.CreateInstance("WeltaRia.GrilleApp.GA" + GAI.ToString(), true);

                if (pGrilleAppClass == null)
                {
                    throw new ApplicationException("Could not create object " + pAssembly.Location + ".WeltaRia.GrilleApp.GA" + GAI.ToString());
                }
            }

            return pGrilleAppClass;
        }

        /// <summary>
        /// Same pattern for grille patterns: cache by ID, otherwise "GP&lt;id&gt;.dll", and the
        /// type is named GP plus the ID.
        /// </summary>
        private object GetGrillePatternClassVBNET(int GPI)
        {
            object GPClass = null;
            Assembly pAssembly = null;
            PKCachedData pkCache = GetPKDataCache();

            if (pkCache != null && pkCache.GrillePatternCacheClass.ContainsKey(GPI))
            {
                pAssembly = (Assembly)pkCache.GrillePatternCacheClass[GPI].Assembly;
            }
            else
            {
                pAssembly = LoadVBNETAssembly("GP" + GPI.ToString() + ".dll", PKCommonLibrary.PKDLLTypes.GrillePattern, m_sGrillePatternDirectory, false);
            }

            if (pAssembly != null)
            {
                GPClass = pAssembly.CreateInstance("WeltaRia.GrillePattern.GP" + GPI.ToString(), true);
                if (GPClass == null)
                {
                    throw new ApplicationException("Could not create object " + pAssembly.Location + ".WeltaRia.GrillePattern.GP" + GPI.ToString());
                }
            }

            return GPClass;
        }

        /// <summary>
        /// The DLL name comes from the moniker's last segment, while Class names the type. For
        /// example, a moniker ending in "//Doors" with Class "Arch" loads "PDoors.dll" and creates
        /// "WeltaRia.Parametrics.Arch".
        /// </summary>
        private object GetParametricClassVBNET(string Class, string Moniker)
        {
            object parametricObject = null;
            Assembly pAssembly = null;
            PKCachedData pkCache = GetPKDataCache();

            if (pkCache != null && pkCache.ParametricCacheAssembly.ContainsKey("P" + GetFileNameFromMoniker(Moniker) + ".dll"))
            {
                pAssembly = (Assembly)pkCache.ParametricCacheAssembly["P" + GetFileNameFromMoniker(Moniker) + ".dll"];
            }
            else
            {
                pAssembly = LoadVBNETAssembly("P" + GetFileNameFromMoniker(Moniker) + ".dll", PKCommonLibrary.PKDLLTypes.Parametric, m_sParametricDirectory, false);
            }

            if (pAssembly != null)
            {
                parametricObject = pAssembly.CreateInstance("WeltaRia.Parametrics." + Class, true);
                if (parametricObject == null)
                {
                    throw new ApplicationException("Could not create object " + pAssembly.Location + "." + Class);
                }
            }

            return parametricObject;
        }

        /// <summary>
        /// Cached by library ID; otherwise "PK&lt;id&gt;.dll" is loaded from the library folder,
        /// which the Library DLL also uses.
        /// </summary>
        private Assembly GetPKLibraryAssemblyVBNET(int ID)
        {
            Assembly pAssembly = null;

            PKCachedData pkCache = GetPKDataCache();
            string keyForPK = "PK" + ID.ToString() + ".dll";
            if (pkCache != null && pkCache.PKLibraryCacheClass.ContainsKey(ID))
            {
                pAssembly = (Assembly)pkCache.PKLibraryCacheClass[ID].Assembly;
            }
            else
            {
                pAssembly = LoadVBNETAssembly(keyForPK, PKCommonLibrary.PKDLLTypes.PKLibrary, m_sLibraryDirectory, false);
            }
            return pAssembly;
        }

        /// <summary>
        /// Every class of a library shares the assembly returned for its ID; only the type name
        /// differs.
        /// </summary>
        private object GetPKLibraryClassVBNET(int ID, string Class)
        {
            object pObject = null;

            Assembly pAssembly = GetPKLibraryAssemblyVBNET(ID);

            if (pAssembly != null)
            {
                pObject = pAssembly.CreateInstance("WeltaRia.PKLibrary." + Class, true);
                if (pObject == null)
                {
                    throw new ApplicationException("Could not create WeltaRia.PKLibrary." + Class + " from " + pAssembly.Location);
                }
            }

            return pObject;
        }

        /// <summary>
        /// Uses the single cached Library assembly when present, otherwise loads "Library.dll".
        /// </summary>
        private object GetLibraryClassVBNET()
        {
            object pObject = null;
            Assembly pAssembly = null;
            PKCachedData pkCache = GetPKDataCache();

            if (pkCache != null && pkCache.LibraryAssembly != null)
            {
                pAssembly = (Assembly)pkCache.LibraryAssembly;
            }
            else
            {
                pAssembly = LoadVBNETAssembly("Library.dll", PKCommonLibrary.PKDLLTypes.Library, m_sLibraryDirectory, false);
            }

            if (pAssembly != null)
            {
                pObject = pAssembly.CreateInstance("WeltaRia.Library.Library", true);

                if (pObject == null)
                {
                    throw new ApplicationException("Could not create object " + pAssembly.Location + ".WeltaRia.Library.Library");
                }
            }

            return pObject;
        }

        /// <summary>
        /// Uses the single cached Common assembly when present, otherwise loads "Common.dll".
        /// </summary>
        private object GetCommonClassVBNET()
        {
            object pObject = null;
            Assembly pAssembly = null;
            PKCachedData pkCache = GetPKDataCache();

            if (pkCache != null && pkCache.CommonAssembly != null)
            {
                pAssembly = (Assembly)pkCache.CommonAssembly;
            }
            else
            {
                pAssembly = LoadVBNETAssembly("Common.dll", PKCommonLibrary.PKDLLTypes.Common, m_sCommonDirectory, false);
            }

            if (pAssembly != null)
            {
                pObject = pAssembly.CreateInstance("WeltaRia.Common.Common", true);
                if (pObject == null)
                {
                    throw new ApplicationException("Could not create object " + pAssembly.Location + ".WeltaRia.Common.Common");
                }
            }

            return pObject;
        }

        /// <summary>
        /// Every failure, from loading or from a null instance, is caught and returned in
        /// FailedException with a null result.
        /// </summary>
        private object GetWindowGroupClassVBNET(out Exception FailedException)
        {
            FailedException = null;
            object pObject = null;

            try 
            {
                Assembly pAssembly = null; 
                PKCachedData pkCache = GetPKDataCache();

                if(pkCache != null && pkCache.WindowGroupAssembly != null)
                {
                    pAssembly = (Assembly)pkCache.WindowGroupAssembly;
                }
                else
                {
                    pAssembly = LoadVBNETAssembly("WindowGroup.dll", PKCommonLibrary.PKDLLTypes.WindowGroup, m_WindowgroupDirectory, false);
                }

                if(pAssembly != null)
                {
                    pObject = pAssembly.CreateInstance("WeltaRia.VSAWindowGroup.WindowGroup",true);
                    if(pObject == null)
                    {
                        throw new ApplicationException("Could not create object " + pAssembly.Location + ".WeltaRia.VSAWindowGroup.WindowGroup");
                    }
                } 
            } 
            catch (Exception err) 
            {
                FailedException = err;
            }
            return pObject;
        }

        /// <summary>
        /// Uses the cached grille engine assembly when present, otherwise loads "GrilleEngine.dll",
        /// and creates VSAGrilleEngine from it.
        /// </summary>
        private object GetGrilleEngineClassVBNET()
        {
          object pObject = null;
          Assembly pAssembly = null;
          PKCachedData pkCache = GetPKDataCache();

          if (pkCache != null && pkCache.GrilleEngineAssembly != null)
          {
            pAssembly = (Assembly)pkCache.GrilleEngineAssembly;
          }
          else
          {
            pAssembly = LoadVBNETAssembly("GrilleEngine.dll", PKCommonLibrary.PKDLLTypes.GrilleEngine, m_GrilleEngineDirectory, false);
          }

          if (pAssembly != null)
          {
            pObject = pAssembly.CreateInstance("WeltaRia.GrilleEngine.VSAGrilleEngine", true);
            if (pObject == null)
            {
              throw new ApplicationException("Could not create object " + pAssembly.Location + ".WeltaRia.GrilleEngine.VSAGrilleEngine");
            }
          }

          return pObject;
        }

        /// <summary>
        /// Unlike the other VBNET loaders, a null assembly from either the cache or the loader
        /// throws at once, with a message that says which source it came from.
        /// </summary>
        private object GetWindowSetClassVBNET(int WSID)
        {
            object pWindowSetClass = null;
            Assembly pAssembly = null;
            PKCachedData pkCache = GetPKDataCache();

            string keyForPK = "WS" + WSID.ToString() + ".dll";
            if (pkCache != null && pkCache.WindowsetCacheAssembly.ContainsKey(keyForPK))
            {
                pAssembly = (Assembly)pkCache.WindowsetCacheAssembly[keyForPK];
                if (pAssembly == null)
                {
                    throw new ApplicationException("Cached assembly is null for key " + keyForPK);
                }                
            }
            else
            {
                pAssembly = LoadVBNETAssembly("WS" + WSID.ToString() + ".dll", PKCommonLibrary.PKDLLTypes.Windowset, m_sWindowsetDirectory, false);
                if (pAssembly == null)
                {
                    throw new ApplicationException("Assembly is null for file name WS" + WSID.ToString() + ".dll");
                }                
            }

            if (pAssembly != null)
            {                
                pWindowSetClass = pAssembly.CreateInstance("WeltaRia.LoadedWindowSets.WSID" + WSID.ToString(), true);
                
                if (pWindowSetClass == null)
                {
                    throw new ApplicationException("Could not create object " + pAssembly.Location + ".WeltaRia.LoadedWindowSets.WSID" + WSID.ToString());
                }
            }

            return pWindowSetClass;
        }

        /// <summary>
        /// Cached by window ID; otherwise "W&lt;id&gt;.dll" is loaded from the window folder, and
        /// the class is named WID plus the ID.
        /// </summary>
        private object GetWindowClassVBNET(int WID)
        {
            object pWindowClass = null;
            Assembly pAssembly = null;
            PKCachedData pkCache = GetPKDataCache();

            if (pkCache != null && pkCache.WindowCacheClass.ContainsKey(WID))
            {
                pAssembly = (Assembly)pkCache.WindowCacheClass[WID].Assembly;
            }
            else
            {
                pAssembly = LoadVBNETAssembly("W" + WID.ToString() + ".dll", PKCommonLibrary.PKDLLTypes.Window, m_sWindowDirectory, false);
            }

            if (pAssembly != null)
            {
                pWindowClass = pAssembly.CreateInstance("WeltaRia.LoadedWindows.WID" + WID.ToString(), true);
                if (pWindowClass == null)
                {
                    throw new ApplicationException("Could not create object " + pAssembly.Location + ".WeltaRia.LoadedWindows.WID" + WID.ToString());
                }
            }

            return pWindowClass;
        }

        /// <summary>
        /// The name is cut at its first dot and given the brand prefix. For example, "W12.dll" with
        /// prefix "North." searches the working path + "\North\w\" for "North.W12.*dll" and returns
        /// the first match. A name with no dot makes Substring throw.
        /// </summary>
        private String FindFileForTestDirectory(String DLLName, String DirectoryName)
        {
            string szDLLFileName = m_sBrandDllPrefix + DLLName.Substring(0, DLLName.IndexOf("."));

            string path = sBasePath + m_sBrandFolder + DirectoryName;

            string[] szFile = Directory.GetFiles(path, szDLLFileName + ".*dll");

            if (szFile.Length >= 1)
            {
                return szFile[0];
            }
            else
            {
                throw new Exception("ERROR - unable to find DLL " + path + "\\" + szDLLFileName + ".*dll");
            }
        }

        /// <summary>
        /// Keeps the text after the last '/'; a moniker with no slash is returned whole, because
        /// LastIndexOf gives -1 and Remove(0, 0) removes nothing.
        /// </summary>
        private string GetFileNameFromMoniker(string moniker)
        {
            string sAssemblyName = moniker;
            int iRPos = sAssemblyName.LastIndexOf("/");
            return sAssemblyName.Remove(0, iRPos + 1);
        }

        /// <summary>
        /// Returns null when there is no data cache or no entry for the current brand, and the
        /// VBNET loaders then load from disk.
        /// </summary>
        private PKCachedData GetPKDataCache()
        {
            PKCachedData cache = null;
            if (m_oPKDataCache != null && m_oPKDataCache.BrandCache.ContainsKey(m_iCurrentBrandID))
            {
                cache = m_oPKDataCache.BrandCache[m_iCurrentBrandID];
            }
            return cache;
        }

        private void LogPKCacheAssemblyLoading(PKCommonLibrary.PKDLLTypes dllType, int dllID, Assembly assembly)
        {
            if ((m_eTraceLog & PKCommonLibrary.PKCacheLogLevels.AssemblyLoading) == PKCommonLibrary.PKCacheLogLevels.AssemblyLoading)
            {
                // A null assembly is logged as "Brand" followed by m_iCurrentBrandID, which
                // GeneratePKCacheForBrand does not change.
                string dllName = (assembly == null) ? "Brand" + m_iCurrentBrandID.ToString() : Path.GetFileName(assembly.Location);
                dllName = dllName + "; ID=" + dllID;

                TTrace.Debug.Send("Loaded Assembly: " + dllType.ToString(), dllName);
            }
        }

        private void LogPKCacheMRULoading(PKCommonLibrary.PKDLLTypes dllType, int dllID, Int32 brandID)
        {
            // Logs MRU entries registered during the first cache pass, when the MRUPreLoad flag is
            // set.
            if ((m_eTraceLog & PKCommonLibrary.PKCacheLogLevels.MRUPreLoad) == PKCommonLibrary.PKCacheLogLevels.MRUPreLoad)
            {
                string itemName = "Brand=" + brandID.ToString();
                itemName = itemName + "; ID=" + dllID;

                TTrace.Debug.Send("Loaded : " + dllType.ToString() + " from dat file", itemName);
            }
        }

        #endregion
            

        /// <summary>
        /// Builds a new factory by running Initialize again with the stored settings, so it gets
        /// new type caches and brand ID 0 until its first GetObject. The cache object passed is
        /// null, so the clone has no PKDataCache and its VBNET loaders always load from disk. The
        /// stored NGEN value is already reduced, and applying the same conditions again leaves it
        /// unchanged.
        /// </summary>
        public object Clone()
        {
            TelvoTia newClassFactory = new TelvoTia();
            newClassFactory.Initialize(mbDebug
                                        , null
                                        , sBasePath
                                        , msCompanyNameSpace
                                        , m_sConfiguratorPath
                                        , m_alPKInfo
                                        , Convert.ToInt32(m_eCompiledPKDLLTypes)
                                        , null
                                        , m_lBrands
                                        , m_iPKVersion
                                        , Remote
                                        , UseCTest
                                        , PrivatePath
                                        , NGENCompliantPKLoading
                                        , RemoveConfiguratorDirectoryFromPrivateBinPaths
                                        , m_eTraceLog
                                        , m_bIsBackupMode
                                        );
            return newClassFactory;

        }
    }
}
