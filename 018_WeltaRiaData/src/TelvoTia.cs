using System;
using System.Collections.Generic;
using System.IO;
using System.Reflection;
using System.Text;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Brands;

namespace WeltaRia.Data
{
    /// <summary>
    /// Creates plug-in class instances from assemblies in per-brand folders, preferring assemblies
    /// already held in the shared per-brand cache. The current brand is kept in instance fields, so
    /// one instance serves one brand at a time between a SetBrandInformation call and the object
    /// creation that follows it.
    /// </summary>
    internal class TelvoTia : IASIClassFactory, ICloneable
    {
        #region Constructor and internal variables
        public TelvoTia()
        {
            // Empty rather than null, so the path and key concatenations add no brand segment
            // until a brand is set.
            this.m_sBrandDllPrefix = string.Empty;
            this.m_sBrandFolder = string.Empty;
            this.m_iCurrentBrandID = 0;
        }

        /// <summary>
        /// Each directory constant starts and ends with a backslash. The brand folder has a leading
        /// backslash and no trailing one, and the DLL name is appended directly, so the segments
        /// join as "\BR" + "\w\" + "W12.dll" with single separators.
        /// </summary>
        private const string m_sWrappingDirectory = "\\wrap\\"; //used in reflection must include "\\";
        private const string m_sWindowDirectory = "\\w\\"; //used in reflection must include "\\";
        private const string m_sWindowsetDirectory = "\\ws\\"; //used in reflection must include "\\";
        private const string m_sGrillePatternDirectory = "\\gp\\"; //used in reflection must include "\\";
        private const string m_sGrilleAppDirectory = "\\ga\\"; //used in reflection must include "\\";
        private const string m_sCommonDirectory = "\\common\\"; //used in reflection must include "\\";
        private const string m_sParametricDirectory = "\\p\\"; //used in reflection must include "\\";
        private const string m_GrilleEngineDirectory = "\\ge\\"; //used in reflection must include "\\";
        private const string m_sLibraryDirectory = "\\library\\"; //used in reflection must include "\\";
        private const string m_WindowgroupDirectory = "\\windowgroup\\"; //used in reflection must include "\\";
        private string m_sConfiguratorPath;
        private string sBasePath;
        private PKDLLInfoByVersionList m_alPKInfo;
        private CompiledPKDLLTypes m_eCompiledPKDLLTypes;
        private int m_iPKVersion;
        private PKDataCache m_oPKDataCache;
        private ZALDETIA.CommonLibrary.Brands.BrandList m_lBrands;
        private string m_sBrandDllPrefix;
        private string m_sBrandFolder;
        private int m_iCurrentBrandID;
        private PKCacheLogLevels m_eTraceLog;
        #endregion Constructor and internal variables

        #region IASIClassFactory Members
        /// <summary>
        /// Intializes the generator object for basic PK operation
        /// </summary>
        /// <param name="Debug"></param>
        /// <param name="sDataBaseLocation"></param>
        /// <param name="sWorkingPath"></param>
        /// <param name="CompanyNameSpace"></param>
        /// <param name="ConfiguratorPath"></param>
        /// <param name="ExtraInformation"></param>
        /// <param name="CompiledDLLType"></param>
        /// <param name="CacheObject"></param>
        /// <param name="AvailableBrands"></param>
        /// <param name="PKVersion"></param>
        /// <param name="Remote"></param>
        /// <param name="UseCTest"></param>
        /// <param name="PrivatePath"></param>
        /// <param name="NGENCompliantPKLoading"></param>
        /// <param name="RemoveConfiguratorDirectoryFromPrivateBinPaths"></param>
        /// <param name="traceLevels"></param>
        /// <param name="IsBackupMode"></param>
        /// <returns></returns>
        public void Initialize(bool Debug, string sDataBaseLocation, string sWorkingPath, string CompanyNameSpace, string ConfiguratorPath, Object ExtraInformation, int CompiledDLLType, object CacheObject, object AvailableBrands, int PKVersion, bool Remote, bool UseCTest, string PrivatePath, bool NGENCompliantPKLoading, bool RemoveConfiguratorDirectoryFromPrivateBinPaths, PKCacheLogLevels traceLevels, bool IsBackupMode)
        {
            // These are direct casts, so passing the wrong runtime type throws
            // InvalidCastException here. A null ExtraInformation or CacheObject is accepted and
            // turns off the versioned lookup or the cache.
            this.m_iPKVersion = PKVersion;
            this.m_sConfiguratorPath = ConfiguratorPath;
            this.m_alPKInfo = (PKDLLInfoByVersionList)ExtraInformation;
            this.m_eCompiledPKDLLTypes = (CompiledPKDLLTypes)CompiledDLLType;
            this.m_oPKDataCache = (PKDataCache)CacheObject;
            this.m_eTraceLog = traceLevels;
            // When AvailableBrands is null, any earlier brand list is kept. With no list,
            // SetBrandInformation leaves the prefix and folder empty.
            if (AvailableBrands != null)
            {
                this.m_lBrands = (ZALDETIA.CommonLibrary.Brands.BrandList)AvailableBrands;
            }
            // The working path is the root for the test-harness lookup in LoadVBNETAssembly. It is
            // used only when no versioned DLL information applies.
            sBasePath = sWorkingPath;
        }

        public void Dispose()
        {
            return;
        }

        private string GetVsaExceptionMessage()
        {
            return "This PK version was scripted using Visual Studio for Applications, which is no longer supported. Update to the latest PK version.";
        }

        /// <summary>
        /// Builds a new cache in two passes over the brands. First it records MRU entries, then
        /// SetupMRUInformation evicts and builds the preload lists, and then the assemblies are
        /// loaded. GeneratePKCacheForBrand overwrites m_sBrandFolder and m_sBrandDllPrefix, so the
        /// caller's brand state is saved first and restored at the end.
        /// </summary>
        public PKDataCache GeneratePKCache(List<PKDLLTypes> lstPKCacheExclusion, ZALDETIA.CommonLibrary.Brands.BrandList brandsToCache, int windowLimit, int grilleAppLimit, int grillePatternLimit, int pkLibraryLimit, object mruInformation, bool allowLimitedCache)
        {
            //snapshot the current brand folder and brand id so we can restore them after generating the cache
            string currentBrandFolder = this.m_sBrandFolder;
            string currentBrandDllPrefix = this.m_sBrandDllPrefix;
            int currentBrand = this.m_iCurrentBrandID;

            PKDataCache dataCache = new PKDataCache(m_eTraceLog);

            // put the cache limits in the object
            if (allowLimitedCache)
            {
                // The limits are copied only when limited caching is allowed. Otherwise they keep
                // whatever values the new PKDataCache starts with.
                dataCache.WindowLimit = windowLimit;
                dataCache.GrilleAppLimit = grilleAppLimit;
                dataCache.GrillePatternLimit = grillePatternLimit;
                dataCache.PKLibraryLimit = pkLibraryLimit;
            }

            /////////////////////////////////////////////////////////////////////////
            //                      PRELOAD THE MRU                                //
            /////////////////////////////////////////////////////////////////////////
            // load the most recently used items up to  memory limit which is loaded into a special list
            // that is not used in the main cache.


            if ((brandsToCache != null) && brandsToCache.Count > 0)
            {
                // BrandCache.Add throws if brandsToCache holds the same BrandID twice.
                foreach (Brand brand in brandsToCache)
                {
                    if (mruInformation == null)
                    {
                        dataCache.BrandCache.Add(brand.BrandID, PreGeneratePKCacheForBrand(lstPKCacheExclusion, brand, null, dataCache));
                    }
                    else
                    {
                        dataCache.BrandCache.Add(brand.BrandID, PreGeneratePKCacheForBrand(lstPKCacheExclusion, brand, (PKCacheMRUInformation) mruInformation, dataCache));
                    }
                }
            }
            else
            {
                if (mruInformation == null)
                {
                    // With no brands, everything is cached under key 0. That matches the brand ID
                    // GetPKDataCache uses when SetBrandInformation is called with 0.
                    dataCache.BrandCache.Add(0, PreGeneratePKCacheForBrand(lstPKCacheExclusion, null, null, dataCache));
                }
                else
                {
                    dataCache.BrandCache.Add(0, PreGeneratePKCacheForBrand(lstPKCacheExclusion, null, (PKCacheMRUInformation) mruInformation, dataCache));
                }
            }

            // This runs once, after every brand has added its MRU entries and before any assembly
            // is loaded for any brand.
            SetupMRUInformation(dataCache);

            /////////////////////////////////////////////////////////////////////////
            //             CACHE THE REMAINING ITEMS                               //
            /////////////////////////////////////////////////////////////////////////
            // don't bother trying to cache the requested PKDLL types

            if ((brandsToCache != null) && brandsToCache.Count > 0)
            {
                foreach (Brand brand in brandsToCache)
                {
                    // Indexing by BrandID relies on the first pass having added an entry for every
                    // brand in the same list.
                    GeneratePKCacheForBrand(lstPKCacheExclusion, brand, dataCache.BrandCache[brand.BrandID], dataCache);
                }
            }
            else
            {
                GeneratePKCacheForBrand(lstPKCacheExclusion, null, dataCache.BrandCache[0], dataCache);
            }

            //restore the current brand specific info
            this.m_sBrandFolder = currentBrandFolder;
            this.m_sBrandDllPrefix = currentBrandDllPrefix;
            // Restores the brand state so that later GetObject calls are not left pointing at the
            // last brand cached.
            this.m_iCurrentBrandID = currentBrand;

            return dataCache;
        }

        private void SetupMRUInformation(PKDataCache pkCache)
        {
            /////////////////////////////////////////////////////////////////////////
            //                      EVICT THE LEAST USED                           //
            /////////////////////////////////////////////////////////////////////////
            // for each of the four caches of windows, grilleApps, grillePatterns, and PKLibraries
            // want to remove the least used DLLs in case the serialized version isn't currently there
            // the MRU order is determined by the SQL database, so if none of the DLLS were previously loaded,
            // then the order will remain as per the DB order - which should mean that all items are the same
            // MRU order
            pkCache.EvictLeastRecentlyUsedWindows();
            // The four caches are evicted independently, each against its own limit.
            pkCache.EvictLeastRecentlyUsedGrilleApps();
            pkCache.EvictLeastRecentlyUsedGrillePatterns();
            pkCache.EvictLeastRecentlyUsedPKLibraries();

            /////////////////////////////////////////////////////////////////////////
            //                      GENERATE LIST OF MRU ITEMS                     //
            /////////////////////////////////////////////////////////////////////////
            // since we eliminated items cachedUsage dictionary, only the k least recent could
            // be added to the MRU list to be serialized
            pkCache.CreateWindowsForPreLoad();
            pkCache.CreateGrilleAppsForPreLoad();
            pkCache.CreateGrillePatternsForPreLoad();
            pkCache.CreatePKLibrariesForPreLoad();
        }

        /// <summary>
        /// Adds this brand's MRU entries to the shared lists on pkdataCache, skipping IDs that have
        /// no version information for the brand. The returned PKCachedData is always new and empty,
        /// and it is filled later by GeneratePKCacheForBrand. With no DLL info or no MRU
        /// information, nothing is recorded.
        /// </summary>
        private PKCachedData PreGeneratePKCacheForBrand(List<PKDLLTypes> lstPKCacheExclusion, Brand oCurrentBrand, PKCacheMRUInformation MRUInformation, PKDataCache pkdataCache)
        {
            PKCachedData pkCacheData = new PKCachedData();

            if ((this.m_alPKInfo != null) && (this.m_alPKInfo.Count > 0) && MRUInformation != null)
            {
                // Brand 0 stands for "no brand" and matches the key used when brandsToCache is
                // empty.
                int brandID = 0;
                if (oCurrentBrand != null)
                {
                    brandID = oCurrentBrand.BrandID;
                }

                PKDLLInfoByVersionList brandSpecificPKDLLInfo = this.m_alPKInfo.GetBrandSpecificPKDLLInfo(brandID);

                foreach (CachedObjectMRU mrud in MRUInformation.WindowMRUInfo.GetListByBrand(brandID))
                {
                    PKDLLInfoByVersion objectInfo = brandSpecificPKDLLInfo.GetPKInfoByTypeAndID(PKDLLTypes.Window, mrud.ID, brandID);
                    if (objectInfo != null)
                    {
                        pkdataCache.AllCachedWindows.Add(new WindowCacheInfo(mrud));
                        LogPKCacheMRULoading(objectInfo.PKDLLType, objectInfo.ID, objectInfo.BrandID);
                    }
                }

                foreach (CachedObjectMRU mrud in MRUInformation.GrilleAppMRUInfo.GetListByBrand(brandID))
                {
                    PKDLLInfoByVersion objectInfo = brandSpecificPKDLLInfo.GetPKInfoByTypeAndID(PKDLLTypes.GrilleApp, mrud.ID, brandID);
                    if (objectInfo != null)
                    {
                        pkdataCache.AllCachedGrilleApps.Add(new GrilleAppCacheInfo(mrud));
                        LogPKCacheMRULoading(objectInfo.PKDLLType, objectInfo.ID, objectInfo.BrandID);
                    }
                }

                foreach (CachedObjectMRU mrud in MRUInformation.GrillePatternMRUInfo.GetListByBrand(brandID))
                {
                    PKDLLInfoByVersion objectInfo = brandSpecificPKDLLInfo.GetPKInfoByTypeAndID(PKDLLTypes.GrillePattern, mrud.ID, brandID);
                    if (objectInfo != null)
                    {
                        pkdataCache.AllCachedGrillePatterns.Add(new GrillePatternCacheInfo(mrud));
                        LogPKCacheMRULoading(objectInfo.PKDLLType, objectInfo.ID, objectInfo.BrandID);
                    }
                }

                foreach (CachedObjectMRU mrud in MRUInformation.PKLibraryMRUInfo.GetListByBrand(brandID))
                {
                    PKDLLInfoByVersion objectInfo = brandSpecificPKDLLInfo.GetPKInfoByTypeAndID(PKDLLTypes.PKLibrary, mrud.ID, brandID);
                    if (objectInfo != null)
                    {
                        pkdataCache.AllCachedPKLibraries.Add(new PKLibraryCacheInfo(mrud));
                        LogPKCacheMRULoading(objectInfo.PKDLLType, objectInfo.ID, objectInfo.BrandID);
                    }
                }
            }
            return pkCacheData;
        }

        /// <summary>
        /// Loads every DLL listed for this brand whose type is not excluded and files it in
        /// pkCache. This method sets m_sBrandFolder and clears m_sBrandDllPrefix as a side effect,
        /// and LoadVBNETAssembly reads both to build the path. lstPKCacheExclusion must be non-null
        /// whenever DLL info is present.
        /// </summary>
        private void GeneratePKCacheForBrand(List<PKDLLTypes> lstPKCacheExclusion, Brand oCurrentBrand, PKCachedData pkCache, PKDataCache dataCache)
        {
            // The base DLL names in the version list already carry the brand prefix, so the
            // prefix is cleared here and the versioned-path lookup key is the base name alone.
            m_sBrandFolder = string.Empty;
            m_sBrandDllPrefix = string.Empty;
            int iBrandID = 0;
            if (oCurrentBrand != null)
            {
                m_sBrandFolder = string.IsNullOrEmpty(oCurrentBrand.BackendName) ? string.Empty : "\\" + oCurrentBrand.BackendName;
                iBrandID = oCurrentBrand.BrandID;
            }

            if ((this.m_alPKInfo != null) && (this.m_alPKInfo.Count > 0))
            {
                foreach (PKDLLInfoByVersion dllInfo in this.m_alPKInfo)
                {
                    // The DLL's BrandID must equal this brand exactly, so brand-0 DLLs are loaded
                    // only in the brand-0 pass.
                    if ((lstPKCacheExclusion.Contains(dllInfo.PKDLLType) == false)
                        && (iBrandID == dllInfo.BrandID))
                    {
                        string sDLLDirectory = null;
                        Dictionary<String, Assembly> dllCache = null;
                        string strDLLName = dllInfo.BaseDLLName;
                        // Only window groups are allowed to fail to load. Every other type
                        // rethrows and aborts cache generation.
                        bool returnNullOnLoadError = false;

                        switch (dllInfo.PKDLLType)
                        {
                            case PKDLLTypes.GrilleApp:
                                // A limit of 0 loads every grille app. Any other limit loads only
                                // IDs already present in this brand's class dictionary. The same
                                // rule applies to grille patterns, windows and PK libraries below.
                                if (dataCache.GrilleAppLimit == 0 || pkCache.GrilleAppCacheClass.ContainsKey(dllInfo.ID))
                                {
                                    sDLLDirectory = m_sGrilleAppDirectory;
                                }
                                break;
                            case PKDLLTypes.GrillePattern:
                                if (dataCache.GrillePatternLimit == 0 || pkCache.GrillePatternCacheClass.ContainsKey(dllInfo.ID))
                                {
                                    sDLLDirectory = m_sGrillePatternDirectory;
                                }
                                break;
                            // Parametrics, windowsets and wrappings are always loaded and stored
                            // by DLL name in a dictionary, with no limit applied.
                            case PKDLLTypes.Parametric:
                                dllCache = pkCache.ParametricCacheAssembly;
                                sDLLDirectory = m_sParametricDirectory;
                                break;
                            case PKDLLTypes.Window:
                                if (dataCache.WindowLimit == 0 || pkCache.WindowCacheClass.ContainsKey(dllInfo.ID))
                                {
                                    sDLLDirectory = m_sWindowDirectory;
                                }
                                break;
                            case PKDLLTypes.Windowset:
                                dllCache = pkCache.WindowsetCacheAssembly;
                                sDLLDirectory = m_sWindowsetDirectory;
                                break;
                            case PKDLLTypes.Wrap:
                                dllCache = pkCache.WrappingCacheAssembly;
                                sDLLDirectory = m_sWrappingDirectory;
                                break;
                            case PKDLLTypes.PKLibrary:
                                if (dataCache.PKLibraryLimit == 0 || pkCache.PKLibraryCacheClass.ContainsKey(dllInfo.ID))
                                {
                                    sDLLDirectory = m_sLibraryDirectory;
                                }
                                break;
                            case PKDLLTypes.Common:
                                sDLLDirectory = m_sCommonDirectory;
                                break;
                            case PKDLLTypes.GrilleEngine:
                                sDLLDirectory = m_GrilleEngineDirectory;
                                break;
                            // Library shares the "\library\" directory with PKLibrary and is told
                            // apart by its DLL type.
                            case PKDLLTypes.Library:
                                sDLLDirectory = m_sLibraryDirectory;
                                break;
                            case PKDLLTypes.WindowGroup:
                                sDLLDirectory = m_WindowgroupDirectory;
                                returnNullOnLoadError = true;
                                break;
                        }

                        // A null directory means a limited type whose ID was not kept, so it is
                        // skipped without loading.
                        if (sDLLDirectory != null)
                        {
                            Assembly assy = this.LoadVBNETAssembly(strDLLName, dllInfo.PKDLLType, sDLLDirectory, returnNullOnLoadError);

                            LogPKCacheAssemblyLoading(dllInfo.PKDLLType, dllInfo.ID, assy);

                            if (dllCache != null)
                            {
                                // Add throws if two entries in the list share a BaseDLLName for
                                // the same type and brand.
                                dllCache.Add(strDLLName, assy);
                            }
                            else
                            {
                                switch (dllInfo.PKDLLType)
                                {
                                    case PKDLLTypes.GrilleApp:
                                        if (pkCache.GrilleAppCacheClass.ContainsKey(dllInfo.ID))
                                        {
                                            // An entry already present keeps its MRU data, and
                                            // only its assembly is filled in.
                                            pkCache.GrilleAppCacheClass[dllInfo.ID].Assembly = assy;
                                        }
                                        else
                                        {
                                            // New entries get the cache's current MRU number and a
                                            // null first argument.
                                            pkCache.GrilleAppCacheClass.Add(dllInfo.ID, new GrilleAppCacheInfo(null, assy, dataCache.CurrentGrilleAppMRUNumber, dllInfo.ID, dllInfo.BrandID));
                                        }
                                        break;
                                    case PKDLLTypes.GrillePattern:
                                        if (pkCache.GrillePatternCacheClass.ContainsKey(dllInfo.ID))
                                        {
                                            pkCache.GrillePatternCacheClass[dllInfo.ID].Assembly = assy;
                                        }
                                        else
                                        {
                                            pkCache.GrillePatternCacheClass.Add(dllInfo.ID, new GrillePatternCacheInfo(null, assy, dataCache.CurrentGrillePatternMRUNumber, dllInfo.ID, dllInfo.BrandID));
                                        }
                                        break;
                                    case PKDLLTypes.Window:
                                        if (pkCache.WindowCacheClass.ContainsKey(dllInfo.ID))
                                        {
                                            pkCache.WindowCacheClass[dllInfo.ID].Assembly = assy;
                                        }
                                        else
                                        {
                                            pkCache.WindowCacheClass.Add(dllInfo.ID, new WindowCacheInfo(null, assy, dataCache.CurrentWindowMRUNumber, dllInfo.ID, dllInfo.BrandID));
                                        }
                                        break;
                                    case PKDLLTypes.PKLibrary:
                                        if (!pkCache.PKLibraryCacheClass.ContainsKey(dllInfo.ID))
                                        {
                                            pkCache.PKLibraryCacheClass.Add(dllInfo.ID, new PKLibraryCacheInfoList(assy));
                                        }
                                        // GetTypes throws ReflectionTypeLoadException if any type
                                        // in the library fails to load. Only classes whose direct
                                        // base is AVSAPKLibrary are registered, keyed by class
                                        // name within the library ID.
                                        foreach (Type classType in assy.GetTypes())
                                        {
                                            if (classType.IsClass && (classType.BaseType == typeof(AVSAPKLibrary)))
                                            {
                                                if (pkCache.PKLibraryCacheClass[dllInfo.ID].ContainsKey(classType.Name))
                                                {
                                                    pkCache.PKLibraryCacheClass[dllInfo.ID][classType.Name].Assembly = assy;
                                                }
                                                else
                                                {
                                                    pkCache.PKLibraryCacheClass[dllInfo.ID].Add(classType.Name, new PKLibraryCacheInfo(null, assy, dataCache.CurrentPKLibraryMRUNumber, dllInfo.ID, classType.Name, dllInfo.BrandID));
                                                }
                                            }
                                        }
                                        break;
                                    case PKDLLTypes.Common:
                                        pkCache.CommonAssembly = assy;
                                        break;
                                    case PKDLLTypes.GrilleEngine:
                                        pkCache.GrilleEngineAssembly = assy;
                                        break;
                                    case PKDLLTypes.Library:
                                        pkCache.LibraryAssembly = assy;
                                        break;
                                    case PKDLLTypes.WindowGroup:
                                        // This may store null, because window groups load with
                                        // returnNullOnLoadError set.
                                        pkCache.WindowGroupAssembly = assy;
                                        break;
                                }
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Sets the brand ID even when no such brand exists or there is no brand list. In that case
        /// the prefix and folder stay empty, but GetPKDataCache still looks up that ID. Example:
        /// BackendName "BR" gives the prefix "BR." and the folder "\BR".
        /// </summary>
        private void SetBrandInformation(int BrandID)
        {
            m_sBrandDllPrefix = string.Empty;
            m_sBrandFolder = string.Empty;
            m_iCurrentBrandID = BrandID;
            if (m_lBrands != null)
            {
                Brand oBrand = m_lBrands.Find(m_iCurrentBrandID);
                if (oBrand != null)
                {
                    m_sBrandDllPrefix = String.IsNullOrEmpty(oBrand.BackendName) ? string.Empty : oBrand.BackendName + ".";
                    m_sBrandFolder = String.IsNullOrEmpty(oBrand.BackendName) ? string.Empty : "\\" + oBrand.BackendName;
                }
            }
        }

        public Object GetObject(string Type, string ID, string Moniker, int BrandID)
        {
            // Must run before the factory calls, because both the cache lookup and the file paths
            // read the fields it sets.
            SetBrandInformation(BrandID);
            // Matching ignores case. IDs are parsed with int.Parse, so a non-numeric ID throws
            // FormatException. A parametric ID is a class name and is not parsed. An unknown type
            // returns null.
            switch (Type.ToLower())
            {
                case "window":
                    return GetWindowClass(int.Parse(ID), Moniker, false);
                case "windowset":
                    return GetWindowSetClass(int.Parse(ID), Moniker, false);
                case "parametric":
                    return GetParametricClass(ID, Moniker, false);
                case "grillepattern":
                    return GetGrillePatternClass(int.Parse(ID), Moniker, false);
                case "grilleapp":
                    return GetGrilleAppClass(int.Parse(ID), Moniker, false);
                case "pklibrary":
                    // Here the Moniker is passed as the class name.
                    return GetPKLibraryClass(int.Parse(ID), Moniker);
                default:
                    return null;
            }
        }

        public Object GetObject(string Type, string ID, int BrandID)
        {
            SetBrandInformation(BrandID);
            switch (Type.ToLower())
            {
                case "grilleengine":
                    return GetGrilleEngineClass(ID, false);
                case "mullwindowgroup":
                    // The "mullwindowgroup" type is served by the wrapping DLLs.
                    return GetWrapClass(int.Parse(ID), false);
                default:
                    return null;
            }
        }

        /// <summary>
        /// Only a window group reports its failure through FailedException. The other types throw,
        /// or return null for an unknown type.
        /// </summary>
        public Object GetObject(string Type, int BrandID, out Exception FailedException)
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
                default:
                    return null;
            }
        }

        /// <summary>
        /// Discards any window-group failure, so a null return is the only sign of one.
        /// </summary>
        public Object GetObject(string Type, int BrandID)
        {
            Exception FailedException;
            return GetObject(Type, BrandID, out FailedException);
        }

        /// <summary>
        /// instantiates the pk library
        /// </summary>
        /// <param name="Class">either a name or moniker, name if the pk library does not have a
        /// package or is in the default package</param>
        /// <param name="Moniker">full moniker with package</param>
        /// <returns>instance of a pk library</returns>
        private Object GetPKLibraryClass(int ID, string Class)
        {
            // Only VB.NET-compiled DLLs are supported. Any other compile type throws
            // NotSupportedException with the VSA message. The same rule applies in every
            // GetXxxClass method below.
            if (this.m_eCompiledPKDLLTypes == CompiledPKDLLTypes.VBNET)
            {
                return GetPKLibraryClassVBNET(ID, Class);
            }
            else
            {
                throw new NotSupportedException(GetVsaExceptionMessage());
            }
        }

        /// <summary>
        /// instantiates the window class specified by the Moniker, which because we cache each DLL basically
        /// specifies it's own package, which in turn may have a version, but we don't care about versions
        /// yet.
        /// </summary>
        /// <param name="WID">unique window id, expected to be the same across versions type of WID expected to
        /// be a number</param>
        /// <param name="Moniker">local moniker, does not have a version specified, but does specify the
        /// package, and should be that of the currently running PK</param>
        /// <param name="runAgain"></param>
        /// <returns></returns>
        private Object GetWindowClass(int WID, string Moniker, bool runAgain)
        {
            if (this.m_eCompiledPKDLLTypes == CompiledPKDLLTypes.VBNET)
            {
                return GetWindowClassVBNET(WID);
            }
            else
            {
                throw new NotSupportedException(GetVsaExceptionMessage());
            }
        }

        /// <summary>
        /// instantiates the grille engine, type of WID is expected to be a number
        /// </summary>
        /// <param name="Moniker"></param>
        /// <returns>instance of the grille engine</returns>
        private Object GetGrilleEngineClass(string Moniker, bool runAgain)
        {
            if (this.m_eCompiledPKDLLTypes == CompiledPKDLLTypes.VBNET)
            {
                return GetGrilleEngineClassVBNET();
            }
            else
            {
                throw new NotSupportedException(GetVsaExceptionMessage());
            }
        }

        /// <summary>
        /// instantiates the WindowSet class specified by the Moniker, which because we cache each DLL basically
        /// specifies it's own package, which in turn may have a version, but we don't care about versions
        /// yet.
        /// </summary>
        /// <param name="WSID">unique window id, expected to be the same across versions type of WID expected to
        /// be a number</param>
        /// <param name="Moniker">local moniker, does not have a version specified, but does specify the
        /// package, and should be that of the currently running PK</param>
        /// <returns></returns>
        private Object GetWindowSetClass(int WSID, string Moniker, bool runAgain)
        {
            if (this.m_eCompiledPKDLLTypes == CompiledPKDLLTypes.VBNET)
            {
                return GetWindowSetClassVBNET(WSID);
            }
            else
            {
                throw new NotSupportedException(GetVsaExceptionMessage());
            }
        }

        /// <summary>
        /// instantiates the parametric class specified by the Moniker, which because we cache each DLL basically
        /// specifies it's own package, which in turn may have a version, but we don't care about versions
        /// yet.  The parametric file names in the target/parametric and target/wrap directories are the
        /// subcomponent names for the @MATH Parametrics only.
        /// </summary>
        /// <param name="ParametricID">unique parametric id</param>
        /// <param name="Moniker">local moniker, does not have a version specified, but does specify the
        /// package, and should be that of the currently running PK</param>
        /// <returns></returns>
        private Object GetParametricClass(string Class, string Moniker, bool runAgain)
        {
            if (this.m_eCompiledPKDLLTypes == CompiledPKDLLTypes.VBNET)
            {
                return GetParametricClassVBNET(Class, Moniker);
            }
            else
            {
                throw new NotSupportedException(GetVsaExceptionMessage());
            }
        }

        /// <summary>
        /// instantiates the window class specified by the Moniker, which because we cache each DLL basically
        /// specifies it's own package, which in turn may have a version, but we don't care about versions
        /// yet.
        /// </summary>
        /// <param name="GPI">unique window id, expected to be the same across versions type of WID expected to
        /// be a number
        /// </param>
        /// <param name="Moniker">local moniker, does not have a version specified, but does specify the
        /// package, and should be that of the currently running PK</param>
        /// <param name="runAgain"></param>
        /// <returns></returns>
        private Object GetGrillePatternClass(int GPI, string Moniker, bool runAgain)
        {
            if (this.m_eCompiledPKDLLTypes == CompiledPKDLLTypes.VBNET)
            {

                return GetGrillePatternClassVBNET(GPI);
            }
            else
            {
                throw new NotSupportedException(GetVsaExceptionMessage());
            }
        }

        /// <summary>
        /// instantiates the window class specified by the Moniker, which because we cache each DLL basically
        /// specifies it's own package, which in turn may have a version, but we don't care about versions
        /// yet.
        /// </summary>
        /// <param name="GAI">unique window id, expected to be the same across versions type of WID expected to
        /// be a number
        /// </param>
        /// <param name="Moniker">local moniker, does not have a version specified, but does specify the
        /// package, and should be that of the currently running PK</param>
        /// <param name="runAgain"></param>
        /// <returns></returns>
        private Object GetGrilleAppClass(int GAI, string Moniker, bool runAgain)
        {
            if (this.m_eCompiledPKDLLTypes == CompiledPKDLLTypes.VBNET)
            {
                return GetGrilleAppClassVBNET(GAI);
            }
            else
            {
                throw new NotSupportedException(GetVsaExceptionMessage());
            }
        }

        /// <summary>
        /// instantiates the MULLIONWINDOWGROUP, type of WID is expected to be a number
        /// </summary>
        /// <param name="WrapID"></param>
        /// <returns></returns>
        private Object GetWrapClass(int WrapID, bool runAgain)
        {
            if (this.m_eCompiledPKDLLTypes == CompiledPKDLLTypes.VBNET)
            {
                return GetWrapClassVBNET(WrapID);
            }
            else
            {

                throw new NotSupportedException(GetVsaExceptionMessage());
            }
        }

        /// <summary>
        /// instantiates the windowgroup
        /// </summary>
        /// <returns></returns>
        private Object GetWindowGroupClass(bool runAgain, out Exception FailedException)
        {
            FailedException = null;
            if (this.m_eCompiledPKDLLTypes == CompiledPKDLLTypes.VBNET)
            {
                return GetWindowGroupClassVBNET(out FailedException);
            }
            else
            {
                throw new NotSupportedException(GetVsaExceptionMessage());
            }
        }

        /// <summary>
        /// instantiates the Common Library
        /// </summary>
        /// <returns></returns>
        private Object GetCommonClass(bool runAgain)
        {
            if (this.m_eCompiledPKDLLTypes == CompiledPKDLLTypes.VBNET)
            {
                return GetCommonClassVBNET();
            }
            else
            {
                throw new NotSupportedException(GetVsaExceptionMessage());
            }
        }

        /// <summary>
        /// instantiates the Library
        /// </summary>
        /// <returns></returns>
        private Object GetLibraryClass(bool runAgain)
        {
            if (this.m_eCompiledPKDLLTypes == CompiledPKDLLTypes.VBNET)
            {
                return GetLibraryClassVBNET();
            }
            else
            {
                throw new NotSupportedException(GetVsaExceptionMessage());
            }
        }

        /// <summary>
        /// We will attempt to load DLLs built using all PK configurator versions.
        /// If the version for the current PK version is specified in the PKDLLInfoByVersionList we 
        /// will use that version, otherwise the test directory is searched.
        /// </summary>
        /// <param name="BaseDLLName"></param>
        /// <param name="DLLType"></param>
        /// <param name="sWithinPKDirectory">if it's a DLL that will be in brand by brand folders 
        /// we will pass in the folder name of the DLL like differentiate between a window and a gp. 
        /// we will not append folder name for things like library, common</param>
        /// <param name="ReturnNullOnError"></param>
        /// <returns>the loaded assembly</returns>
        private Assembly LoadVBNETAssembly(String BaseDLLName, PKDLLTypes DLLType, string sWithinPKDirectory, bool ReturnNullOnError)
        {
            Assembly assyForInstance;

            try
            {
                string sDLLToLoad;
                // currently the DLLInformation cache is only populated with the list when running the 
                // configurator and specific PK export ( see the MultiBrandPKConfiguratorProgram.cs file
                // to see where this is performed )
                if ((this.m_alPKInfo != null) && (this.m_alPKInfo.Count > 0) && (this.m_iPKVersion >= 0))
                {
                    // Example: with prefix "BR.", base "W12.dll" and a type whose enum value is n,
                    // the key is "br.w12.dll:n". It is lowercased, so the keys in
                    // PKDLLInfoByBaseNameAndType must be lowercase too.
                    string sDLLKey = m_sBrandDllPrefix + BaseDLLName + ":" + Convert.ToInt32(DLLType).ToString();
                    sDLLKey = sDLLKey.ToLower();

                    if (this.m_alPKInfo.PKDLLInfoByBaseNameAndType.ContainsKey(sDLLKey))
                    {
                        PKDLLInfoByVersion objectInfo = this.m_alPKInfo.PKDLLInfoByBaseNameAndType[sDLLKey];
                        if (objectInfo != null)
                        {
                            // used in configurator scenario
                            sDLLToLoad = this.m_sConfiguratorPath + "\\PK" + objectInfo.DLLPKVersion.ToString() + this.m_sBrandFolder + sWithinPKDirectory + objectInfo.VersionedDLLName;
                        }
                        else
                        {
                            // With DLL info present, a name with no entry always throws. There is
                            // no fallback to the test folder in this branch.
                            throw new Exception("ERROR - unable to find version information for " + BaseDLLName);
                        }
                    }
                    else
                    {
                        // resolve base_name/sub-component exist on the wrong tool type
                        throw new Exception("ERROR - unable to find version information for " + BaseDLLName);
                    }
                }
                else
                {
                    // use in test harness scenario - works for ALL PK versions using a very loose file-name requirement.
                    // where PK version is less than zero
                    string sTestDLLFolder = this.sBasePath + this.m_sBrandFolder + sWithinPKDirectory;
                    sDLLToLoad = sTestDLLFolder + this.m_sBrandDllPrefix + BaseDLLName;

                    // The loose file-name search is used only when the PK version is negative and
                    // the exact file is missing. With a version of 0 or greater and no DLL info,
                    // the exact path must exist or LoadFrom fails.
                    if ((this.m_iPKVersion < 0) && !File.Exists(sDLLToLoad))
                    {
                        sDLLToLoad = FindFileForTestDirectory(BaseDLLName, sTestDLLFolder);
                    }
                    // used in test harness scenario
                }

                assyForInstance = System.Reflection.Assembly.LoadFrom(sDLLToLoad);
            }
            catch
            {
                if (ReturnNullOnError)
                {
                    assyForInstance = null;
                }
                else
                {
                    throw;
                }
            }

            return assyForInstance;
        }
        #endregion IASIClassFactory Members

        #region Other Object Creators
        /// <summary>
        /// creates the requested type from the assembly, throwing a descriptive exception when the type
        /// can not be created
        /// </summary>
        /// <param name="assembly"></param>
        /// <param name="desiredType"></param>
        /// <returns></returns>
        private Object CreateInstanceOrThrowException(Assembly assembly, string desiredType)
        {
            // The case-insensitive CreateInstance returns null, rather than throwing, when the
            // type is missing.
            Object instance = assembly.CreateInstance(desiredType, true);
            if (instance == null)
            {
                StringBuilder message = new StringBuilder();
                message.AppendFormat("Failed to find type {0} in assembly {1}.", desiredType, assembly.Location);
                try
                {
                    // Called only to bring out ReflectionTypeLoadException, whose LoaderExceptions
                    // usually name the missing dependency that hid the type.
                    assembly.GetTypes();
                }
                catch (Exception exc)
                {
                    ReflectionTypeLoadException loadException = exc as ReflectionTypeLoadException;
                    if (loadException != null && loadException.LoaderExceptions != null && loadException.LoaderExceptions.Length != 0)
                    {
                        message.AppendLine().AppendLine("These loader exceptions may help debug the problem:");
                        foreach (Exception loaderException in loadException.LoaderExceptions)
                        {
                            message.AppendLine(loaderException.ToString());
                        }
                    }
                    else
                    {
                        message.AppendLine().AppendLine("The following exception occurred when trying to retrieve more information about what went wrong:").AppendLine(exc.ToString());
                    }
                }
                // The message always starts with the type name and the assembly location. Loader
                // details are added when GetTypes failed.
                throw new ApplicationException(message.ToString());
            }
            return instance;
        }

        /// <summary>
        /// To form the DLL name, for a specified WID in SQL table PackageDLLs under databasename dbo, we do:
        /// SELECT (CONVERT (varchar(10),PriceSheetId)) + (CONVERT (varchar(10),PriceSheetRevision - 1) + 'V' + CONVERT (varchar(10),IsNull(VariantNumber,'0'))) as P#V#, FileName
        /// FROM dbo.packagedlls 
        /// WHERE/AND PackageDLLTypeId = 1 (wrappings are PackageDLLTypeId = 9)
        /// AND WindowTypeId =1326
        /// GO
        /// </summary>
        /// <param name="WrapID"></param>
        /// <returns></returns>
        private Object GetWrapClassVBNET(int WrapID)
        {

            Object objWrap = null;
            Assembly assyForWrap;

            PKCachedData pkDataCache = this.GetPKDataCache();

            // Wrappings are cached by the exact file name "WRAP<id>.dll". The lookup matches case
            // as the dictionary compares it, and the name must match BaseDLLName as it was stored
            // during caching.
            if (pkDataCache != null && pkDataCache.WrappingCacheAssembly.ContainsKey("WRAP" + WrapID.ToString() + ".dll"))
            {
                assyForWrap = pkDataCache.WrappingCacheAssembly["WRAP" + WrapID.ToString() + ".dll"];
            }
            else
            {
                assyForWrap = this.LoadVBNETAssembly("WRAP" + WrapID.ToString() + ".dll", PKDLLTypes.Wrap, m_sWrappingDirectory, false);
            }

            if (assyForWrap != null)
            {
                // use the above assembly to instantiate the main class in this assembly.
                objWrap = CreateInstanceOrThrowException(assyForWrap, "WeltaRia.Wrapping.WRAP" + WrapID.ToString());
            }

            return objWrap;
        }

        /// <summary>
        /// To form the DLL name, for a specified WID in SQL table PackageDLLs under databasename dbo, we do:
        /// SELECT (CONVERT (varchar(10),PriceSheetId)) + (CONVERT (varchar(10),PriceSheetRevision - 1) + 'V' + CONVERT (varchar(10),IsNull(VariantNumber,'0'))) as P#V#, FileName
        /// FROM dbo.packagedlls 
        /// WHERE/AND PackageDLLTypeId = 1 (wrappings are PackageDLLTypeId = 9)
        /// AND WindowTypeId =1326
        /// GO
        /// </summary>
        /// <param name="GAI"></param>
        /// <returns></returns>
        private Object GetGrilleAppClassVBNET(int GAI)
        {
            Object objGrilleApp = null;
            Assembly assyForGrilleApp;

            PKCachedData pkDataCache = this.GetPKDataCache();

            if (pkDataCache != null && pkDataCache.GrilleAppCacheClass.ContainsKey(GAI))
            {
                // A cached entry's Assembly can still be null when the entry came only from MRU
                // data. In that case nothing is created and null is returned.
                assyForGrilleApp = pkDataCache.GrilleAppCacheClass[GAI].Assembly;
            }
            else
            {
                assyForGrilleApp = this.LoadVBNETAssembly("GA" + GAI.ToString() + ".dll", PKDLLTypes.GrilleApp, m_sGrilleAppDirectory, false);
            }

            if (assyForGrilleApp != null)
            {
                // use the above assembly to instantiate the main class in this assembly.
                objGrilleApp = CreateInstanceOrThrowException(assyForGrilleApp, "WeltaRia.GrilleApp.GA" + GAI.ToString());
            }

            return objGrilleApp;
        }

        /// <summary>
        /// To form the DLL name, for a specified WID in SQL table PackageDLLs under databasename dbo, we do:
        /// SELECT CONVERT (varchar(10),PriceSheetId) + (CONVERT (varchar(10),PriceSheetRevision - 1) + 'V' + CONVERT (varchar(10),IsNull(VariantNumber,'0'))) as P#V#, FileName
        /// FROM dbo.packagedlls 
        /// WHERE PackageDLLTypeId = 4 (grill patterns are PackageDLLTypeId = 4)
        /// AND WindowTypeId =1326
        /// GO
        /// </summary>
        /// <param name="GPI"></param>
        /// <returns></returns>
        private Object GetGrillePatternClassVBNET(int GPI)
        {
            Object objGrillePattern = null;
            Assembly assyForGrillePattern;

            PKCachedData pkDataCache = this.GetPKDataCache();

            if (pkDataCache != null && pkDataCache.GrillePatternCacheClass.ContainsKey(GPI))
            {
                assyForGrillePattern = pkDataCache.GrillePatternCacheClass[GPI].Assembly;
            }
            else
            {
                assyForGrillePattern = this.LoadVBNETAssembly("GP" + GPI.ToString() + ".dll", PKDLLTypes.GrillePattern, m_sGrillePatternDirectory, false);
            }

            if (assyForGrillePattern != null)
            {
                // use the above assembly to instantiate the main class in this assembly.
                objGrillePattern = CreateInstanceOrThrowException(assyForGrillePattern, "WeltaRia.GrillePattern.GP" + GPI.ToString());

            }
            return objGrillePattern;
        }

        private Object GetParametricClassVBNET(string Class, string Moniker)
        {
            Object objParametric = null;
            Assembly assyForParametric;

            PKCachedData pkDataCache = this.GetPKDataCache();

            // The parametric DLL is "P" plus the last moniker segment. The class created is the
            // one given by Class, not by the moniker. Example: moniker "pkg/Frame" with Class
            // "Sash" loads "PFrame.dll" and creates "WeltaRia.Parametrics.Sash".
            if (pkDataCache != null && pkDataCache.ParametricCacheAssembly.ContainsKey("P" + GetFileNameFromMoniker(Moniker) + ".dll"))
            {
                assyForParametric = pkDataCache.ParametricCacheAssembly["P" + GetFileNameFromMoniker(Moniker) + ".dll"];
            }
            else
            {
                assyForParametric = this.LoadVBNETAssembly("P" + GetFileNameFromMoniker(Moniker) + ".dll", PKDLLTypes.Parametric, m_sParametricDirectory, false);
            }

            if (assyForParametric != null)
            {
                // use the above assembly to instantiate the main class in this assembly.
                objParametric = CreateInstanceOrThrowException(assyForParametric, "WeltaRia.Parametrics." + Class);
            }

            return objParametric;
        }

        private Assembly GetPKLibraryAssemblyVBNET(int ID)
        {
            Assembly assyForPKLibrary;

            PKCachedData pkDataCache = this.GetPKDataCache();

            // Example: ID 3 gives "PK3.dll", which is looked up in "\library\".
            string dllName = "PK" + ID.ToString() + ".dll";

            if (pkDataCache != null && pkDataCache.PKLibraryCacheClass.ContainsKey(ID))
            {
                // Returns the assembly stored on the per-ID list that GeneratePKCacheForBrand
                // built with PKLibraryCacheInfoList(assy).
                assyForPKLibrary = pkDataCache.PKLibraryCacheClass[ID].Assembly;
            }
            else
            {
                assyForPKLibrary = this.LoadVBNETAssembly(dllName, PKDLLTypes.PKLibrary, m_sLibraryDirectory, false);
            }

            return assyForPKLibrary;
        }

        private Object GetPKLibraryClassVBNET(int ID, string Class)
        {
            Object objPKLibrary = null;

            Assembly assyForPKLibrary;

            assyForPKLibrary = GetPKLibraryAssemblyVBNET(ID);

            if (assyForPKLibrary != null)
            {
                // use the above assembly to instantiate the main class in this assembly.
                objPKLibrary = CreateInstanceOrThrowException(assyForPKLibrary, "WeltaRia.PKLibrary." + Class);
            }

            return objPKLibrary;
        }

        private Object GetLibraryClassVBNET()
        {
            Object objLibrary = null;
            Assembly assyForLibrary;

            PKCachedData pkDataCache = this.GetPKDataCache();

            // A null cached assembly falls back to a disk load. The same applies to common, window
            // group and grille engine.
            if (pkDataCache != null && pkDataCache.LibraryAssembly != null)
            {
                assyForLibrary = pkDataCache.LibraryAssembly;
            }
            else
            {
                assyForLibrary = this.LoadVBNETAssembly("Library.dll", PKDLLTypes.Library, m_sLibraryDirectory, false);
            }

            if (assyForLibrary != null)
            {
                // use the above assembly to instantiate the main class in this assembly.
                objLibrary = CreateInstanceOrThrowException(assyForLibrary, "WeltaRia.Library.Library");
            }

            return objLibrary;
        }
        private Object GetCommonClassVBNET()
        {
            Object objCommon = null;
            Assembly assyForCommon;

            PKCachedData pkDataCache = this.GetPKDataCache();

            if (pkDataCache != null && pkDataCache.CommonAssembly != null)
            {
                assyForCommon = pkDataCache.CommonAssembly;
            }
            else
            {
                assyForCommon = this.LoadVBNETAssembly("Common.dll", PKDLLTypes.Common, m_sCommonDirectory, false);
            }

            if (assyForCommon != null)
            {
                // use the above assembly to instantiate the main class in this assembly.
                objCommon = CreateInstanceOrThrowException(assyForCommon, "WeltaRia.Common.Common");
            }

            return objCommon;
        }

        private Object GetWindowGroupClassVBNET(out Exception FailedException)
        {
            FailedException = null;
            Object objWindowGroup = null;

            // Every failure, including NotSupportedException-free load errors and a missing type,
            // is caught. The method then returns null and passes the error out through
            // FailedException instead of throwing.
            try
            {
                Assembly assyForWindowGroup;

                PKCachedData pkDataCache = this.GetPKDataCache();

                if (pkDataCache != null && pkDataCache.WindowGroupAssembly != null)
                {
                    assyForWindowGroup = pkDataCache.WindowGroupAssembly;
                }
                else
                {
                    assyForWindowGroup = this.LoadVBNETAssembly("WindowGroup.dll", PKDLLTypes.WindowGroup, m_WindowgroupDirectory, false);
                }

                if (assyForWindowGroup != null)
                {
                    // use the above assembly to instantiate the main class in this assembly.
                    objWindowGroup = CreateInstanceOrThrowException(assyForWindowGroup, "WeltaRia.VSAWindowGroup.WindowGroup");
                }

            }
            catch (Exception exc)
            {
                FailedException = exc;
            }
            return objWindowGroup;
        }

        private Object GetGrilleEngineClassVBNET()
        {
            Object objGrilleEngine = null;
            Assembly assyForGrilleEngine;

            PKCachedData pkDataCache = this.GetPKDataCache();

            if (pkDataCache != null && pkDataCache.GrilleEngineAssembly != null)
            {
                assyForGrilleEngine = pkDataCache.GrilleEngineAssembly;
            }
            else
            {
                assyForGrilleEngine = this.LoadVBNETAssembly("GrilleEngine.dll", PKDLLTypes.GrilleEngine, m_GrilleEngineDirectory, false);
            }

            if (assyForGrilleEngine != null)
            {
                // use the above assembly to instantiate the main class in this assembly.
                objGrilleEngine = CreateInstanceOrThrowException(assyForGrilleEngine, "WeltaRia.GrilleEngine.VSAGrilleEngine");
            }

            return objGrilleEngine;
        }

        /// <summary>
        /// To form the DLL name, for a specified WID in SQL table PackageDLLs under databasename dbo, we do:
        /// SELECT (CONVERT (varchar(10),PriceSheetId)) + (CONVERT (varchar(10),PriceSheetRevision - 1) + 'V' + CONVERT (varchar(10),IsNull(VariantNumber,'0'))) as P#V#, FileName
        /// FROM dbo.[package-dlls]
        /// WHERE/AND PackageDLLTypeId = 2
        /// AND WindowTypeId = 1326
        /// GO
        /// </summary>
        /// <param name="WSID"></param>
        /// <returns></returns>
        private Object GetWindowSetClassVBNET(int WSID)
        {
            Object objWindowSet = null;
            Assembly assyForWS;

            PKCachedData pkDataCache = this.GetPKDataCache();
            // Windowsets are cached by the file name "WS<id>.dll". Example: 4 gives "WS4.dll" and
            // the type "WeltaRia.LoadedWindowSets.WSID4".
            string sWSKey = "WS" + WSID.ToString() + ".dll";

            if (pkDataCache != null && pkDataCache.WindowsetCacheAssembly.ContainsKey(sWSKey))
            {
                assyForWS = pkDataCache.WindowsetCacheAssembly[sWSKey];

                // A cached null throws here, unlike the other types, which silently return null.
                if (assyForWS == null)
                {
                    throw new ApplicationException("Cached assembly is null for key " + sWSKey);
                }
            }
            else
            {
                assyForWS = this.LoadVBNETAssembly("WS" + WSID.ToString() + ".dll", PKDLLTypes.Windowset, m_sWindowsetDirectory, false);
                if (assyForWS == null)
                {
                    throw new ApplicationException("Assembly is null for file name WS" + WSID.ToString() + ".dll");
                }
            }

            if (assyForWS != null)
            {
                // use the above assembly to instantiate the main class in this assembly.
                objWindowSet = CreateInstanceOrThrowException(assyForWS, "WeltaRia.LoadedWindowSets." + "WSID" + WSID.ToString());

            }
            return objWindowSet;
        }

        /// <summary>
        /// To form the DLL name, for a specified WID in SQL table PackageDLLs under databasename dbo, we do:
        /// SELECT (CONVERT (varchar(10),PriceSheetId)) + (CONVERT (varchar(10),PriceSheetRevision - 1) + 'V' + CONVERT (varchar(10),IsNull(VariantNumber,'0'))) as P#V#, FileName
        /// FROM dbo.[package-dlls]
        /// WHERE/AND PackageDLLTypeId = 1
        /// AND WindowTypeId = 1326
        /// GO
        /// </summary>
        /// <param name="WID"></param>
        /// <returns></returns>
        private Object GetWindowClassVBNET(int WID)
        {
            Object objWindow = null;
            Assembly assyForWindow;

            PKCachedData pkDataCache = this.GetPKDataCache();

            if (pkDataCache != null && pkDataCache.WindowCacheClass.ContainsKey(WID))
            {
                assyForWindow = pkDataCache.WindowCacheClass[WID].Assembly;
            }
            else
            {
                assyForWindow = this.LoadVBNETAssembly("W" + WID.ToString() + ".dll", PKDLLTypes.Window, m_sWindowDirectory, false);
            }

            if (assyForWindow != null)
            {
                // We have our window assembly, now instantiate it
                objWindow = CreateInstanceOrThrowException(assyForWindow, "WeltaRia.LoadedWindows." + "WID" + WID.ToString());
            }
            return objWindow;
        }
        #endregion

        #region private helper methods
        /// <summary>
        /// Keeps everything before the first dot, adds the brand prefix and matches any
        /// "&lt;name&gt;.*dll" file. Example: "W12.dll" with prefix "BR." matches "BR.W12.v3.dll".
        /// A name with no dot makes Substring throw ArgumentOutOfRangeException. When several files
        /// match, the first one Directory.GetFiles returns is used, and that order is not defined.
        /// </summary>
        private string FindFileForTestDirectory(string dllName, string folderToSearch)
        {
            string baseDLLName = this.m_sBrandDllPrefix + dllName.Substring(0, dllName.IndexOf("."));
            string[] files = Directory.GetFiles(folderToSearch, baseDLLName + ".*dll");

            if (files.Length >= 1)
            {
                return files[0];
            }
            else
            {
                throw new Exception("ERROR - unable to find DLL " + folderToSearch + baseDLLName + ".*dll");
            }
        }

        /// <summary>
        /// Returns the text after the last "/". With no "/", LastIndexOf gives -1, so nothing is
        /// removed and the whole moniker is returned. Example: "a/b/Frame" gives "Frame".
        /// </summary>
        private string GetFileNameFromMoniker(string moniker)
        {
            string tempString = moniker;
            int val = tempString.LastIndexOf("/");
            tempString = tempString.Remove(0, val + 1);
            return tempString;
        }

        /// <summary>
        /// Returns null when there is no cache or the current brand has no entry. Callers then load
        /// from disk on every call.
        /// </summary>
        private PKCachedData GetPKDataCache()
        {
            PKCachedData pkDataCache = null;
            if (this.m_oPKDataCache != null && this.m_oPKDataCache.BrandCache.ContainsKey(this.m_iCurrentBrandID))
            {
                pkDataCache = this.m_oPKDataCache.BrandCache[this.m_iCurrentBrandID];
            }
            return pkDataCache;
        }

        private void LogPKCacheAssemblyLoading(PKDLLTypes dllType, int dllID, Assembly assembly)
        {
            // The bit test lets several log levels be combined in one flags value.
            if ((int)(this.m_eTraceLog & PKCacheLogLevels.AssemblyLoading) == (int)PKCacheLogLevels.AssemblyLoading)
            {
                string info;
                if (assembly != null)
                {
                    info = Path.GetFileName(assembly.Location);
                }
                else
                {
                    // A failed, null assembly has no file name, so the brand ID is logged in its
                    // place.
                    info = "Brand" + this.m_iCurrentBrandID.ToString();
                }
                info = info + "; ID=" + dllID.ToString();

                TraceTool.TTrace.Debug.Send("Loaded Assembly: " + dllType.ToString(), info);
            }
        }

        private void LogPKCacheMRULoading(PKDLLTypes dllType, int dllID, int brandID)
        {
            if ((int)(this.m_eTraceLog & PKCacheLogLevels.MRUPreLoad) == (int)PKCacheLogLevels.MRUPreLoad)
            {
                string info = "Brand=" + brandID.ToString();
                info = info + "; ID=" + dllID.ToString();

                TraceTool.TTrace.Debug.Send("Loaded : " + dllType.ToString() + " from dat file", info);
            }
        }

        #endregion

        #region ICloneable Implementation
        /// <summary>
        /// Clones the generator
        /// </summary>
        /// <returns></returns>
        public object Clone()
        {
            // The clone starts with empty brand state, which is set on its first GetObject call.
            TelvoTia objNew = new TelvoTia();
            // The cache object is passed as null, so the clone never uses the shared cache and
            // loads every assembly from disk. The DLL info list and the brand list are shared by
            // reference.
            objNew.Initialize(false, null, this.sBasePath, null, this.m_sConfiguratorPath, this.m_alPKInfo, Convert.ToInt32(this.m_eCompiledPKDLLTypes), null, this.m_lBrands, this.m_iPKVersion, false, false, null, false, false, this.m_eTraceLog,false); //last parameter is false because this function already means the caller isn't in backup mode
            return objNew;
        }

        #endregion

    }
}
