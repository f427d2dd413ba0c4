/*
 * Keeps a per-brand cache of loaded window, grille-app, grille-pattern and library objects, and
 * enforces a size limit on each kind by evicting the entries with the lowest MRU numbers. For each
 * kind, PKDataCache holds a flat list of MRU records next to the dictionaries that BrandCacheList
 * keeps for each brand, and eviction or purging removes an entry from both places. On shutdown,
 * Save writes the flat lists through PKCacheMRUInformation as a compact binary file. On load, the
 * records come back sorted with fresh consecutive MRU numbers; the Create*ForPreLoad methods
 * rebuild the brand maps from them, and CalculateMRUNumbers restarts the counters above the
 * highest loaded number. ZALDETIACache is a separate small fixed-size keyed cache.
 */
using System;
using System.Collections.Generic;
using System.Reflection;
using System.Resources;
using TraceTool;
using System.IO;
using System.Diagnostics;
using System.Collections;
using ZALDETIA.CommonLibrary;
using WeltaRia.WebCommon;

namespace WeltaRia
{
    /// <summary>
    /// Holds, for each object kind, a flat MRU list plus hit and miss counters, next to the brand
    /// dictionary in BrandCache; the flat lists are what eviction, purging and saving work from.
    /// </summary>
    public class PKDataCache : ZALDETIA.CommonLibrary.IWindowAndDoorPKCache
    {

        private BrandCacheList m_alBrandCache;
        private PKCacheLogLevels m_eLogLevel;
        /// <summary>
        /// Backing fields for the Current*MRUNumber properties; each holds the last number handed
        /// out, and the property getters increment it before returning.
        /// </summary>
        private int m_iCurrentWindowMRUNumber;
        private int m_iCurrentGrilleAppMRUNumber;
        private int m_iCurrentGrillePatternMRUNumber;
        private int m_iCurrentPKLibraryMRUNumber;

        /// <summary>
        /// The four limits start at 0, which the Evict methods treat as unlimited, so nothing is
        /// evicted until a caller sets them.
        /// </summary>
        public PKDataCache(PKCacheLogLevels logLevel)
        {
            m_eLogLevel = logLevel;
            PKCacheUsedExclusions = new List<PKDLLTypes>();
            m_alBrandCache = new BrandCacheList();
            AllCachedWindows = new List<WindowCacheInfo>();
            AllCachedGrillePatterns = new List<GrillePatternCacheInfo>();
            AllCachedGrilleApps = new List<GrilleAppCacheInfo>();
            AllCachedPKLibraries = new List<PKLibraryCacheInfo>();
        }

        /// <summary>
        /// Passes the call on to each registered brand's cached data; it does not touch the flat
        /// MRU lists or the counters.
        /// </summary>
        public void ClearClassVariables()
        {

            foreach (var cat in this.BrandCache)
            {
                cat.Value.ClearClassVariables();
            }

        }

        #region Properties

        /// <summary>
        /// Brands modules already in memory
        /// </summary>
        public BrandCacheList BrandCache
        {
            get { return m_alBrandCache; }
            set { m_alBrandCache = value; }
        }

        /// <summary>
        /// Maximum number of records kept in the matching flat list; a value of 0 or below turns
        /// eviction off for that kind.
        /// </summary>
        public int WindowLimit { get; set; }
        public int GrilleAppLimit { get; set; }
        public int GrillePatternLimit { get; set; }
        public int PKLibraryLimit { get; set; }
       
        /// <summary>
        /// Flat MRU records across all brands; an entry here is expected to match an entry in the
        /// brand's own map, and the private eviction overloads remove both together.
        /// </summary>
        public List<WindowCacheInfo> AllCachedWindows { get; set; }
        public List<GrillePatternCacheInfo> AllCachedGrillePatterns { get; set; }
        public List<GrilleAppCacheInfo> AllCachedGrilleApps { get; set; }
        public List<PKLibraryCacheInfo> AllCachedPKLibraries { get; set; }

        /// <summary>
        /// Trims AllCachedWindows down to WindowLimit by keeping the highest MRU numbers. The
        /// method does nothing when the limit is off or when the list is already within it.
        /// </summary>
        public void EvictLeastRecentlyUsedWindows()
        {
            if (WindowLimit > 0)
            {
                if (AllCachedWindows.Count > WindowLimit)
                {
                    // WindowCacheInfoComparer orders by descending MRUNumber, so the most recently
                    // used records come first and the ones to drop end up at the tail. This sort
                    // reorders the shared list in place.
                    AllCachedWindows.Sort(new WindowCacheInfoComparer());
                    // Copies the tail into a new list so the overload can remove items from
                    // AllCachedWindows while looping over the copy. Example: limit 3, MRU numbers
                    // 9,2,7,5,1 sort to 9,7,5,2,1, and GetRange(3,2) selects 2 and 1.
                    List<WindowCacheInfo> l = AllCachedWindows.GetRange(WindowLimit, AllCachedWindows.Count - WindowLimit);
                    EvictLeastRecentlyUsedWindows(l, true);
                }
            }
        }

        /// <summary>
        /// Same trimming as for windows, applied to grille apps and GrilleAppLimit.
        /// </summary>
        public void EvictLeastRecentlyUsedGrilleApps()
        {
            if (GrilleAppLimit > 0)
            {
                if (AllCachedGrilleApps.Count > GrilleAppLimit)
                {
                    // GrilleAppCacheInfoComparer also sorts by descending MRUNumber, so GetRange
                    // picks the least recently used tail.
                    AllCachedGrilleApps.Sort(new GrilleAppCacheInfoComparer());
                    List<GrilleAppCacheInfo> l = AllCachedGrilleApps.GetRange(GrilleAppLimit, AllCachedGrilleApps.Count - GrilleAppLimit);
                    EvictLeastRecentlyUsedGrilleApps(l, true);
                }
            }
        }

        /// <summary>
        /// Same trimming, applied to grille patterns and GrillePatternLimit, using that type's
        /// comparer.
        /// </summary>
        public void EvictLeastRecentlyUsedGrillePatterns()
        {
            if (GrillePatternLimit > 0)
            {
                if (AllCachedGrillePatterns.Count > GrillePatternLimit)
                {
                    AllCachedGrillePatterns.Sort(new GrillePatternCacheInfoComparer());
                    List<GrillePatternCacheInfo> l = AllCachedGrillePatterns.GetRange(GrillePatternLimit, AllCachedGrillePatterns.Count - GrillePatternLimit);
                    EvictLeastRecentlyUsedGrillePatterns(l, true);
                }
            }
        }

        /// <summary>
        /// Same trimming, applied to library records and PKLibraryLimit, using that type's
        /// comparer.
        /// </summary>
        public void EvictLeastRecentlyUsedPKLibraries()
        {
            if (PKLibraryLimit > 0)
            {
                if (AllCachedPKLibraries.Count > PKLibraryLimit)
                {
                    AllCachedPKLibraries.Sort(new PKLibraryCacheInfoComparer());
                    List<PKLibraryCacheInfo> l = AllCachedPKLibraries.GetRange(PKLibraryLimit, AllCachedPKLibraries.Count - PKLibraryLimit);
                    EvictLeastRecentlyUsedPKLibraries(l, true);
                }
            }
        }

        /// <summary>
        /// Removes each given record from its brand's map and from the flat list, and logs the
        /// removal only when allowLogging is set. The remove list must be separate from
        /// AllCachedGrilleApps, because that list is changed inside the loop.
        /// </summary>
        private void EvictLeastRecentlyUsedGrilleApps(List<GrilleAppCacheInfo> remove, bool allowLogging)
        {
            foreach (GrilleAppCacheInfo r in remove)
            {
                // A record whose brand is no longer registered is still dropped from the flat
                // list; only the map removal is skipped.
                if (BrandCache.ContainsKey(r.BrandID))
                    BrandCache[r.BrandID].GrilleAppCacheClass.Remove(r.ID);
                AllCachedGrilleApps.Remove(r);
                if (allowLogging)
                    LogPKCacheRemoval(PKDLLTypes.GrilleApp, r.ID, r.BrandID, r.Assembly, r.MRUNumber);
            }
        }

        private void EvictLeastRecentlyUsedGrillePatterns(List<GrillePatternCacheInfo> remove, bool allowLogging)
        {
            foreach (GrillePatternCacheInfo r in remove)
            {
                if (BrandCache.ContainsKey(r.BrandID))
                    BrandCache[r.BrandID].GrillePatternCacheClass.Remove(r.ID);
                AllCachedGrillePatterns.Remove(r);
                if (allowLogging)
                    LogPKCacheRemoval(PKDLLTypes.GrillePattern, r.ID, r.BrandID, r.Assembly, r.MRUNumber);
            }
        }

        /// <summary>
        /// Window version of the removal loop: the brand map entry is removed by ID, then the flat
        /// record, then the removal is optionally logged.
        /// </summary>
        private void EvictLeastRecentlyUsedWindows(List<WindowCacheInfo> remove, bool allowLogging)
        {
            foreach (WindowCacheInfo r in remove)
            {
                if (BrandCache.ContainsKey(r.BrandID))
                    BrandCache[r.BrandID].WindowCacheClass.Remove(r.ID);
                AllCachedWindows.Remove(r);
                if (allowLogging)
                    LogPKCacheRemoval(PKDLLTypes.Window, r.ID, r.BrandID, r.Assembly, r.MRUNumber);
            }
        }

        /// <summary>
        /// Library version of the removal loop. The brand map is keyed by library ID and holds a
        /// group of class-name entries under each ID.
        /// </summary>
        private void EvictLeastRecentlyUsedPKLibraries(List<PKLibraryCacheInfo> remove, bool allowLogging)
        {
            foreach (PKLibraryCacheInfo r in remove)
            {
                if (BrandCache.ContainsKey(r.BrandID))
                    BrandCache[r.BrandID].PKLibraryCacheClass.Remove(r.ID);
                AllCachedPKLibraries.Remove(r);
                if (        allowLogging)
                    LogPKCacheRemoval(PKDLLTypes.PKLibrary, r.ID, r.BrandID, r.Assembly, r.MRUNumber);
            }
        }

        /// <summary>
        /// Sends a trace message only when the MRUEviction flag is set in the log level given to
        /// the constructor.
        /// </summary>
        private void LogPKCacheRemoval(PKDLLTypes dllType, int dllID, int brandID, Assembly assembly, int mruNumber)
        {
            if ((m_eLogLevel & PKCacheLogLevels.MRUEviction) == PKCacheLogLevels.MRUEviction)
            {
                string data;
                // Uses the assembly's file name when an assembly is known; otherwise it falls back
                // to a label built from the brand ID.
                if (assembly != null)
                    data = Path.GetFileName(assembly.Location);
                else
                    data = "Brand" + brandID.ToString();
                // Example: no assembly, brand 7, ID 12, MRU 3 gives "Brand7; ID=12; MRUNumber=3".
                // An MRU of -1 means no number and leaves that part out.
                data = data + "; ID=" + dllID.ToString();
                if (mruNumber != -1)
                    data = data + "; MRUNumber=" + mruNumber.ToString();
                TTrace.Debug.Send("Removed item: " + dllType.ToString() + " from the cache due to cache pressure", data);
            }
        }

        /// <summary>
        /// Hit and miss counters for each kind. They are only reset and read here; GetPKCacheHits
        /// and GetPKCacheMisses expose them by object type.
        /// </summary>
        public int WindowHits { get; set; }
        public int WindowMisses { get; set; }

        public int GrilleAppHits { get; set; }
        public int GrilleAppMisses { get; set; }

        public int GrillePatternHits { get; set; }
        public int GrillePatternMisses { get; set; }

        public int PKLibraryHits { get; set; }
        public int PKLibraryMisses { get; set; }

        /// <summary>
        /// Rebuilds each brand's window map from the flat list after a load. Records for brands
        /// that are not in BrandCache are skipped but stay in the flat list.
        /// </summary>
        public void CreateWindowsForPreLoad()
        {
            //assumes a save/load has occurred, with the MRU list loaded for Window instances and the cache maps
            //this assumes that the list of dlls were sorted based on the MRUNumber ASCENDING
            foreach (WindowCacheInfo dll in AllCachedWindows)
            {
                if (BrandCache.ContainsKey(dll.BrandID))
                {
                    BrandCache[dll.BrandID].WindowCacheClass.Add(dll.ID, dll);
                }
            }
        }

        /// <summary>
        /// Grille-app version of the map rebuild; records for brands that are not registered are
        /// skipped.
        /// </summary>
        public void CreateGrilleAppsForPreLoad()
        {
            //assumes a save/load has occurred, with the MRU list loaded for Window instances and the cache maps
            //this assumes that the list of dlls were sorted based on the MRUNumber ASCENDING
            foreach (GrilleAppCacheInfo dll in AllCachedGrilleApps)
            {
                if (BrandCache.ContainsKey(dll.BrandID))
                {
                    BrandCache[dll.BrandID].GrilleAppCacheClass.Add(dll.ID, dll);
                }
            }
        }

        /// <summary>
        /// Grille-pattern version of the map rebuild; records for brands that are not registered
        /// are skipped.
        /// </summary>
        public void CreateGrillePatternsForPreLoad()
        {
            //assumes a save/load has occurred, with the MRU list loaded for Window instances and the cache maps
            //this assumes that the list of dlls were sorted based on the MRUNumber ASCENDING
            foreach (GrillePatternCacheInfo dll in AllCachedGrillePatterns)
            {
                if (BrandCache.ContainsKey(dll.BrandID))
                {
                    BrandCache[dll.BrandID].GrillePatternCacheClass.Add(dll.ID, dll);
                }
            }
        }

        /// <summary>
        /// Library version of the map rebuild, which works on two levels: first library ID, then
        /// class name.
        /// </summary>
        public void CreatePKLibrariesForPreLoad()
        {
            //assumes a save/load has occurred, with the MRU list loaded for Window instances and the cache maps
            //this assumes that the list of dlls were sorted based on the MRUNumber ASCENDING
            foreach (PKLibraryCacheInfo dll in AllCachedPKLibraries)
            {
                if (BrandCache.ContainsKey(dll.BrandID))
                {
                    PKCachedData b = BrandCache[dll.BrandID];
                    // The first record seen for a library ID creates that ID's group, using this
                    // record's Assembly; later records with the same ID are added to the existing
                    // group under their own class name.
                    if (!b.PKLibraryCacheClass.ContainsKey(dll.ID))
                        b.PKLibraryCacheClass.Add(dll.ID, new PKLibraryCacheInfoList(dll.Assembly));
                    b.PKLibraryCacheClass[dll.ID].Add(dll.ClassName, dll);
                }
            }
        }

        /// <summary>
        /// Drops flat MRU records that have no loaded object behind them, one kind after another,
        /// without logging. It is meant to run after preloading, once the real objects have or have
        /// not been attached.
        /// </summary>
        public void PurgeUnUsedMRURecords()
        {
            PurgeUnUsedMRURecordsForGrilleApp();
            PurgeUnUsedMRURecordsForGrillePattern();
            PurgeUnUsedMRURecordsForWindow();
            PurgeUnusedMRURecordsForPKLibrary();
        }

        /// <summary>
        /// Collects grille-app records whose brand map lacks the ID, or whose entry has no
        /// GrilleApp object, and then removes them. Records for brands that are not registered are
        /// left alone.
        /// </summary>
        private void PurgeUnUsedMRURecordsForGrilleApp()
        {
            List<GrilleAppCacheInfo> remove = new List<GrilleAppCacheInfo>();
            foreach (GrilleAppCacheInfo dll in AllCachedGrilleApps)
            {
                if (BrandCache.ContainsKey(dll.BrandID))
                {
                        PKCachedData b = BrandCache[dll.BrandID];
                        // Both branches mark the record for removal: the ID missing from the map,
                        // and an entry present but never filled with an object.
                        if (!b.GrilleAppCacheClass.ContainsKey(dll.ID))
                        {
                            remove.Add(dll);
                        }
                        else if (b.GrilleAppCacheClass[dll.ID].GrilleApp == null)
                        {
                            remove.Add(dll);
                        }
                    }
                }
            // Logging is turned off because these removals are cleanup, not evictions caused by
            // the limit.
            EvictLeastRecentlyUsedGrilleApps(remove, false);
        }

        /// <summary>
        /// Grille-pattern version of the purge, marking entries that are missing from the map or
        /// have a null GrillePattern.
        /// </summary>
        private void PurgeUnUsedMRURecordsForGrillePattern()
        {
            List<GrillePatternCacheInfo> remove = new List<GrillePatternCacheInfo>();
            foreach (GrillePatternCacheInfo dll in AllCachedGrillePatterns)
            {
                    if (BrandCache.ContainsKey(dll.BrandID))
                    {
                        PKCachedData b = BrandCache[dll.BrandID];
                        if (!b.GrillePatternCacheClass.ContainsKey(dll.ID))
                        {
                            remove.Add(dll);
                        }
                        else if (b.GrillePatternCacheClass[dll.ID].GrillePattern == null)
                        {
                            remove.Add(dll);
                        }
                }
            }
            EvictLeastRecentlyUsedGrillePatterns(remove, false);
        }

        /// <summary>
        /// Window version of the purge, marking entries that are missing from the map or have a
        /// null Window.
        /// </summary>
        private void PurgeUnUsedMRURecordsForWindow()
        {
            List<WindowCacheInfo> remove = new List<WindowCacheInfo>();
            foreach (WindowCacheInfo dll in AllCachedWindows)
            {
                    if (BrandCache.ContainsKey(dll.BrandID))
                    {
                        PKCachedData b = BrandCache[dll.BrandID];
                        if (!b.WindowCacheClass.ContainsKey(dll.ID))
                        {
                            remove.Add(dll);
                        }
                        else if (b.WindowCacheClass[dll.ID].Window == null)
                        {
                            remove.Add(dll);
                        }
                }
            }
            EvictLeastRecentlyUsedWindows(remove, false);
        }

        /// <summary>
        /// Library version of the purge, which checks both the library ID and the class name before
        /// looking at the PKLibrary object.
        /// </summary>
        private void PurgeUnusedMRURecordsForPKLibrary()
        {
            List<PKLibraryCacheInfo> remove = new List<PKLibraryCacheInfo>();
            foreach (PKLibraryCacheInfo dll in AllCachedPKLibraries)
            {
                if (BrandCache.ContainsKey(dll.BrandID))
                {
                    PKCachedData b = BrandCache[dll.BrandID];
                    // ContainsKeyPair checks the ID and the class name together, so a record whose
                    // group was dropped by an eviction by ID is caught here.
                    if (!b.PKLibraryCacheClass.ContainsKeyPair(dll.ID, dll.ClassName))
                    {
                        remove.Add(dll);
                    }
                    else if (b.PKLibraryCacheClass[dll.ID][dll.ClassName].PKLibrary == null)
                    {
                        remove.Add(dll);
                    }
                }
            }
            EvictLeastRecentlyUsedPKLibraries(remove, false);
        }

        /// <summary>
        /// Sets all eight hit and miss counters back to zero; the MRU numbers and the cached
        /// objects are not affected.
        /// </summary>
        public void ClearCacheHitsAndMisses()
        {
            WindowHits = 0;
            WindowMisses = 0;
            GrilleAppHits = 0;
            GrilleAppMisses = 0;
            GrillePatternHits = 0;
            GrillePatternMisses = 0;
            PKLibraryHits = 0;
            PKLibraryMisses = 0;
        }

        /// <summary>
        /// Returns the hit counter for the given kind, and 0 for any type not listed.
        /// </summary>
        public int GetPKCacheHits(LimitedCachingObjectType objectType)
        {
            switch (objectType)
            {
                case LimitedCachingObjectType.GrilleApp:
                    return GrilleAppHits;
                case LimitedCachingObjectType.GrillePattern:
                    return GrillePatternHits;
                case LimitedCachingObjectType.Window:
                    return WindowHits;
                case LimitedCachingObjectType.PKLibrary:
                    return PKLibraryHits;
                default:
                    return 0;
            }
        }

        /// <summary>
        /// Returns the miss counter for the given kind, and 0 for any type not listed.
        /// </summary>
        public int GetPKCacheMisses(LimitedCachingObjectType objectType)
        {
            switch (objectType)
            {
                case LimitedCachingObjectType.GrilleApp:
                    return GrilleAppMisses;
                case LimitedCachingObjectType.GrillePattern:
                    return GrillePatternMisses;
                case LimitedCachingObjectType.Window:
                    return WindowMisses;
                case LimitedCachingObjectType.PKLibrary:
                    return PKLibraryMisses;
                default:
                    return 0;
            }
        }

        /// <summary>
        /// Writes all four flat lists to filePath as one binary block. If every list is empty, the
        /// method returns without writing, and any existing file is left unchanged.
        /// </summary>
        public void Save(string filePath)
        {
            if ((AllCachedWindows.Count > 0) ||
                (AllCachedGrilleApps.Count > 0) ||
                (AllCachedGrillePatterns.Count > 0) ||
                (AllCachedPKLibraries.Count > 0))
            {
                // Only the record references are copied into the serialization lists. Serializing
                // then sorts those lists by descending MRU, which leaves the order of the flat
                // lists unchanged.
                PKCacheMRUInformation mruInfo = new PKCacheMRUInformation();
                foreach (WindowCacheInfo wci in AllCachedWindows)
                    mruInfo.WindowMRUInfo.Add(wci);
                foreach (GrilleAppCacheInfo gai in AllCachedGrilleApps)
                    mruInfo.GrilleAppMRUInfo.Add(gai);
                foreach (GrillePatternCacheInfo gpi in AllCachedGrillePatterns)
                    mruInfo.GrillePatternMRUInfo.Add(gpi);
                foreach (PKLibraryCacheInfo pkli in AllCachedPKLibraries)
                    mruInfo.PKLibraryMRUInfo.Add(pkli);
                SaveFile(filePath, mruInfo.GetBinarySerialization());
            }
        }

        /// <summary>
        /// Writes the bytes as they are, with no length prefix; this matches
        /// PKCacheMRUInformation.LoadBinarySerializationFromFile, which reads the whole file.
        /// </summary>
        private void SaveFile(string fileName, byte[] data)
        {
            FileStream filStr = new FileStream(fileName, FileMode.OpenOrCreate);
            // OpenOrCreate does not truncate by itself, so setting the length to zero keeps a
            // longer old file from leaving trailing bytes after the new data.
            filStr.SetLength(0);
            BinaryWriter binWriter = new BinaryWriter(filStr);
            binWriter.Write(data);
            binWriter.Close();
            filStr.Close();
        }

        /// <summary>
        /// Object kinds whose saved MRU records should be ignored; it is created empty in the
        /// constructor and is not read anywhere in this class.
        /// </summary>
        public List<PKDLLTypes> PKCacheUsedExclusions { get; set; }

        /// <summary>
        /// Sets each counter to the highest MRU number found in its list, or 0 for an empty list.
        /// Example: numbers 3,2,1 give 3, so the next read of CurrentWindowMRUNumber returns 4.
        /// </summary>
        public void CalculateMRUNumbers()
        {
            int maxNumber = 0;
            foreach (CachedObjectMRU mru in AllCachedWindows)
            {
                if (mru.MRUNumber > maxNumber)
                    maxNumber = mru.MRUNumber; 
            }
            CurrentWindowMRUNumber = maxNumber;
            maxNumber = 0;
            foreach (CachedObjectMRU mru in AllCachedGrilleApps)
            {
                if (mru.MRUNumber > maxNumber)
                    maxNumber = mru.MRUNumber;
            }
            CurrentGrilleAppMRUNumber = maxNumber;
            maxNumber = 0;
            foreach (CachedObjectMRU mru in AllCachedGrillePatterns)
            {
                if (mru.MRUNumber > maxNumber)
                    maxNumber = mru.MRUNumber;
            }
            CurrentGrillePatternMRUNumber = maxNumber;
            maxNumber = 0;
            foreach (CachedObjectMRU mru in AllCachedPKLibraries)
            {
                if (mru.MRUNumber > maxNumber)
                    maxNumber = mru.MRUNumber;
            }
            CurrentPKLibraryMRUNumber = maxNumber;
        }

        /// <summary>
        /// Each read increments the counter first and then returns it, so every get hands out a
        /// new, higher number; even an inspection read uses one up. The setter stores the last-used
        /// value.
        /// </summary>
        public int CurrentWindowMRUNumber 
        {
            get { m_iCurrentWindowMRUNumber++; return m_iCurrentWindowMRUNumber; }
            set { m_iCurrentWindowMRUNumber = value; }
        }
        public int CurrentGrilleAppMRUNumber 
        {
            get { m_iCurrentGrilleAppMRUNumber++; return m_iCurrentGrilleAppMRUNumber; }
            set { m_iCurrentGrilleAppMRUNumber = value; }
        }
        public int CurrentGrillePatternMRUNumber 
        {
            get { m_iCurrentGrillePatternMRUNumber++; return m_iCurrentGrillePatternMRUNumber; }
            set { m_iCurrentGrillePatternMRUNumber = value; }
        }
        public int CurrentPKLibraryMRUNumber 
        {
            get { m_iCurrentPKLibraryMRUNumber++; return m_iCurrentPKLibraryMRUNumber; }
            set { m_iCurrentPKLibraryMRUNumber = value; }
        }
      
        #endregion
    }

    /// <summary>
    /// A dictionary from brand ID to that brand's cached data. The Add* methods fill only the
    /// brand's inner maps and never touch the flat MRU lists in PKDataCache.
    /// </summary>
    public class BrandCacheList : Dictionary<int, PKCachedData>
    {
        public void AddGrilleAppClass(int brandID, int GAI, int MRUNumber, AGrilleApp grilleApp)
        {
            // A null object or a brand that is not registered is ignored without any message.
            if ((grilleApp != null) && (base.ContainsKey(brandID)))
            {
                // An existing entry gets its object and brand ID replaced in place; a new ID gets
                // a new info record with the MRU number that was passed in.
                if (base[brandID].GrilleAppCacheClass.ContainsKey(GAI))
                {
                    base[brandID].GrilleAppCacheClass[GAI].GrilleApp = grilleApp;
                    base[brandID].GrilleAppCacheClass[GAI].BrandID = brandID;
                    // -1 means no new MRU number, so the entry keeps its previous recency.
                    if (MRUNumber != -1)
                        base[brandID].GrilleAppCacheClass[GAI].MRUNumber = MRUNumber;
                }
                else
                    base[brandID].GrilleAppCacheClass.Add(GAI, new GrilleAppCacheInfo(grilleApp, null, MRUNumber, GAI, brandID));
            }
        }

        /// <summary>
        /// Grille-pattern version of the add-or-update rule: ignore null or unknown brand, update
        /// in place, and keep the old MRU on -1.
        /// </summary>
        public void AddGrillePatternClass(int brandID, int GPI, int MRUNumber, AGrillePattern grillePattern)
        {
            if ((grillePattern != null) && (base.ContainsKey(brandID)))
            {
                if (base[brandID].GrillePatternCacheClass.ContainsKey(GPI))
                {
                    base[brandID].GrillePatternCacheClass[GPI].GrillePattern = grillePattern;
                    base[brandID].GrillePatternCacheClass[GPI].BrandID = brandID;
                    if (MRUNumber != -1)
                        base[brandID].GrillePatternCacheClass[GPI].MRUNumber = MRUNumber;
                }
                else
                    base[brandID].GrillePatternCacheClass.Add(GPI, new GrillePatternCacheInfo(grillePattern, null, MRUNumber, GPI, brandID));
            }
        }

        #region Window Methods
        /// <summary>
        /// Window version of the add-or-update rule, with the same null, brand and -1 MRU handling.
        /// </summary>
        public void AddWindowClass(int brandID, int WID, int MRUNumber, AWindow window)
        {
            if ((window != null) && (base.ContainsKey(brandID)))
            {
                if (base[brandID].WindowCacheClass.ContainsKey(WID))
                {
                    base[brandID].WindowCacheClass[WID].Window = window;
                    base[brandID].WindowCacheClass[WID].BrandID = brandID;
                    if (MRUNumber != -1)
                        base[brandID].WindowCacheClass[WID].MRUNumber = MRUNumber;
                }
                else
                    base[brandID].WindowCacheClass.Add(WID, new WindowCacheInfo(window, null, MRUNumber, WID, brandID));
            }
        }
        #endregion

        /// <summary>
        /// Adds a library object on two levels: the library ID picks or creates the group, and the
        /// class name picks or creates the entry inside it.
        /// </summary>
        public void AddPKLibraryClass(int brandID, int libraryID, string className, int MRUNumber, AVSAPKLibrary library)
        {
            if ((library != null) && (base.ContainsKey(brandID)))
            {
                if (base[brandID].PKLibraryCacheClass.ContainsKey(libraryID))
                {
                    if (base[brandID].PKLibraryCacheClass[libraryID].ContainsKey(className))
                    {
                        base[brandID].PKLibraryCacheClass[libraryID][className].PKLibrary = library;
                        base[brandID].PKLibraryCacheClass[libraryID][className].BrandID = brandID;
                        if (MRUNumber != -1)
                            base[brandID].PKLibraryCacheClass[libraryID][className].MRUNumber = MRUNumber;
                    }
                    else
                        base[brandID].PKLibraryCacheClass[libraryID].Add(className, new PKLibraryCacheInfo(library, null, MRUNumber, libraryID, className, brandID));
                }
                else
                {
                    // A group created here starts with a null assembly, unlike groups built by
                    // CreatePKLibrariesForPreLoad, which take the record's Assembly.
                    PKLibraryCacheInfoList alCache = new PKLibraryCacheInfoList(null);
                    alCache.Add(className, new PKLibraryCacheInfo(library, null, MRUNumber, libraryID, className, brandID));
                    base[brandID].PKLibraryCacheClass.Add(libraryID, alCache);
                }
            }
        }

        #region Window Set Methods

        /// <summary>
        /// Registers a window set for a known brand and does not check whether WSID is already
        /// present; no MRU record is kept for window sets.
        /// </summary>
        public void AddWindowsetClass(int brandID, int WSID, AWindowset windowset)
        {
            if ((windowset != null) && (base.ContainsKey(brandID)))
            {
                base[brandID].WindowSetCacheClass.Add(WSID, windowset);
            }
        }
        #endregion

        /// <summary>
        /// Registers a wrapping object for a known brand, with no existing-key check and no MRU
        /// tracking.
        /// </summary>
        public void AddWrappingClass(int brandID, int wrapID, MIREVELWrapping wrap)
        {
            if ((wrap != null) && (base.ContainsKey(brandID)))
            {
                base[brandID].WrappingCacheClass.Add(wrapID, wrap);
            }
        }
    }

    /// <summary>
    /// Orders records by descending MRUNumber, so higher (more recent) numbers sort first and equal
    /// numbers compare equal.
    /// </summary>
    public class CachedObjectMRUComparer : IComparer<CachedObjectMRU>
    {
        public int Compare(CachedObjectMRU x, CachedObjectMRU y)
        {
            if (x.MRUNumber < y.MRUNumber)
                return 1;
            else if (x.MRUNumber == y.MRUNumber)
                return 0;
            else
                return -1;
        }
    }

    /// <summary>
    /// Record that also carries the Assembly; the Assembly is not part of the serialized data.
    /// </summary>
    public class CachedObjectMRUAssembly : CachedObjectMRU
    {
        public Assembly Assembly { get; set; }
    }

    /// <summary>
    /// Binary-serializable MRU record. MRUNumber is not written; the containing list rebuilds it
    /// from the record's position when loading.
    /// </summary>
    public class CachedObjectMRU : CommonLibrary.WELLERIABinarySerialization
    {
        const short m_iBinarySerializeVersion = 2;

        public int ID { get; set; }
        public string ClassName { get; set; }
        public int BrandID { get; set; }
        public int MRUNumber { get; set; }

        /// <summary>
        /// The write order is version, ID, BrandID, ClassName, and LoadBinarySerialization must
        /// read the fields in the same order.
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);
            // ID is written at full 32-bit width, while BrandID and the version use the optimized
            // encoding; the reader calls ReadInt32 and ReadOptimizedInt32 to match.
            writer.Write(ID);
            writer.WriteOptimized(BrandID);
            writer.Write(ClassName);
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            short version = reader.ReadOptimizedInt16();
            // Version 1 data holds only ID and BrandID; ClassName is read only from version 2
            // onward, and stays unset for older files.
            if (version >= 1)
            {
                ID = reader.ReadInt32();
                BrandID = reader.ReadOptimizedInt32();
            }
            if (version >= 2)
            {
                ClassName = reader.ReadString();
            }
            // The reader is closed only by the top-level call; nested calls leave it open for the
            // fields that follow.
            if (!CalledFromParent)
                reader.Close();
        }
    }

    public class CachedObjectMRUList : CommonLibrary.WELLERIABinarySerializationList<CachedObjectMRU>
    {
        const short m_iBinarySerializeVersion = 1;

        /// <summary>
        /// Returns a new list that holds the same record objects for one brand; an unknown brand
        /// gives an empty list.
        /// </summary>
        public CachedObjectMRUList GetListByBrand(int brandID)
        {
            CachedObjectMRUList alNew = new CachedObjectMRUList();
            foreach (CachedObjectMRU o in this)
            {
                if (o.BrandID == brandID)
                    alNew.Add(o);
            }
            return alNew;
        }

        #region "Methods"

        // The BinarySerializeVersion property and the
        // ChildObjectType property should be overridden

        protected override short BinarySerializeVersion
        {
            get { return m_iBinarySerializeVersion; }
        }

        protected override Type ChildObjectType
        {
            get
            {
                return typeof(CachedObjectMRU);
            }
        }

        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            // Sorts this list in place by descending MRU before writing, so the file order is the
            // recency order the loader depends on.
            this.Sort(new CachedObjectMRUComparer());
            return base.GetBinarySerialization(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            short m_iVersion = reader.ReadOptimizedInt16();
            // Requires an exact version match and throws on any other version, unlike the record
            // and container loaders, which accept older versions.
            if (m_iVersion != BinarySerializeVersion)
                throw new Exception(WeltaRia.WebCommon.SerializationReader.GetVersionMismatchMessage());

            int iCount;
            iCount = reader.ReadOptimizedInt32();
            for (int i = 0; i < iCount; i++)
            {
                // Items are created from ChildObjectType, so loaded items are plain
                // CachedObjectMRU instances.
                CachedObjectMRU item = (CachedObjectMRU)Activator.CreateInstance(ChildObjectType);
                item.LoadBinarySerialization(reader);
                // Gives the first item the highest number, counting down to 1. Example: saved MRUs
                // 40,17,5 reload as 3,2,1, which keeps the order but drops the gaps.
                item.MRUNumber = iCount - i;
                this.Add(item);
            }

            if (!CalledFromParent)
                reader.Close();
        }
        #endregion
    }

    /// <summary>
    /// Container for the four MRU lists that Save writes and the load path reads back, in the order
    /// window, grille app, grille pattern, library.
    /// </summary>
    public class PKCacheMRUInformation : CommonLibrary.WELLERIABinarySerialization
    {
        const short m_iBinarySerializeVersion = 2;

        public PKCacheMRUInformation()
        {
            WindowMRUInfo = new CachedObjectMRUList();
            GrilleAppMRUInfo = new CachedObjectMRUList();
            GrillePatternMRUInfo = new CachedObjectMRUList();
            PKLibraryMRUInfo = new CachedObjectMRUList();
        }

        public CachedObjectMRUList WindowMRUInfo { get; private set; }

        public CachedObjectMRUList GrilleAppMRUInfo { get; private set; }

        public CachedObjectMRUList GrillePatternMRUInfo { get; private set; }

        public CachedObjectMRUList PKLibraryMRUInfo { get; private set; }

        /// <summary>
        /// A missing file is not an error: the lists stay empty. Otherwise the whole file is
        /// parsed, and then the lists for excluded kinds are emptied.
        /// </summary>
        public void LoadBinarySerializationFromFile(string fileName, List<PKDLLTypes> PKCacheExclusions)
        {
            if (File.Exists(fileName))
            {
                byte[] data = File.ReadAllBytes(fileName);
                // Every list is read before any is cleared, so an exclusion does not throw off the
                // reading of the lists that follow it in the stream.
                LoadBinarySerialization(data);
                if (PKCacheExclusions != null)
                {
                    if (PKCacheExclusions.Contains(PKDLLTypes.GrilleApp))
                        GrilleAppMRUInfo.Clear();
                    if (PKCacheExclusions.Contains(PKDLLTypes.GrillePattern))
                        GrillePatternMRUInfo.Clear();
                    if (PKCacheExclusions.Contains(PKDLLTypes.Window))
                        WindowMRUInfo.Clear();
                    if (PKCacheExclusions.Contains(PKDLLTypes.PKLibrary))
                        PKLibraryMRUInfo.Clear();
                }
            }
        }

        #region Serialization Methods

        /// <summary>
        /// The list order here is fixed; the loader reads the same four lists in the same sequence.
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);
            WindowMRUInfo.GetBinarySerialization(writer);
            GrilleAppMRUInfo.GetBinarySerialization(writer);
            GrillePatternMRUInfo.GetBinarySerialization(writer);
            PKLibraryMRUInfo.GetBinarySerialization(writer);
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        /// <summary>
        /// Version 1 files hold only the first three lists; the library list is read only for
        /// version 2 or later, and stays empty otherwise.
        /// </summary>
        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            short version = reader.ReadOptimizedInt16();
            if (version >= 1)
            {
                WindowMRUInfo.LoadBinarySerialization(reader);
                GrilleAppMRUInfo.LoadBinarySerialization(reader);
                GrillePatternMRUInfo.LoadBinarySerialization(reader);
            }
            if (version >= 2)
                PKLibraryMRUInfo.LoadBinarySerialization(reader);
            if (!CalledFromParent)
                reader.Close();
        }
        #endregion
    }

    /// <summary>
    /// An ZALDETIA cache based caching object
    /// </summary>
    public class ZALDETIACache
    {
        /// <summary>
        /// Fixed capacity: once 10 entries are held, each new entry pushes out the oldest one.
        /// </summary>
        private const int m_iMaxCache = 10;

        /// <summary>
        /// Entries are kept newest-first; index 0 is the most recent insertion.
        /// </summary>
        private ArrayList m_alArrayList;

        /// <summary>
        /// Custom copy constructor
        /// </summary>
        public ZALDETIACache(ZALDETIACache source)
            : this()
        {
            // Copies the entry references, so both caches share the same CacheData objects.
            m_alArrayList.AddRange(source.m_alArrayList);
        }

        /// <summary>
        /// Parameterless constructor
        /// - creates a cache with the defined maximum of 10 elements
        /// </summary>
        public ZALDETIACache()
        {
            m_alArrayList = new ArrayList(m_iMaxCache);
        }

        /// <summary>
        /// Dispose - clear the cache
        /// </summary>
        public void Dispose()
        {
            m_alArrayList.Clear();
        }

        /// <summary>
        /// Gets the number of elements in the cache
        /// </summary>
        public int Count
        {
            get
            {
                return m_alArrayList.Count;
            }
        }

        /// <summary>
        /// Add data to the cache
        /// </summary>
        public void AddData(object data, int key)
        {
            // Duplicate keys are not checked, so a repeated key takes an extra slot. Example: the
            // 11th add removes the entry added first.
            CacheData newCache = new CacheData(data, key);
            if (m_alArrayList.Count == m_iMaxCache) // reached max - remove one and insert at front
            {
                m_alArrayList.RemoveAt(m_alArrayList.Count - 1);
                m_alArrayList.Insert(0, newCache); // add the new data at the front
            }
            else // not at max - insert at the front
                m_alArrayList.Insert(0, newCache);
        }

        /// <summary>
        /// Get the requested data
        /// </summary>
        public object GetData(int key)
        {
            object data = null;
            // Searches from the newest entry, so with a duplicate key the latest value wins. A
            // read does not change the order, so eviction follows insertion order, not access
            // order.
            foreach (CacheData oi in m_alArrayList)
            {
                if (oi.Key == key) // found the object
                {
                    data = oi.Data;
                    break;
                }
            }
            // A missing key returns null, the same result as a key stored with null data.
            return data;
        }

        /// <summary>
        /// This class is used to hold cache data
        /// </summary>
        private class CacheData
        {
            private object m_data;
            private int m_key;
            /// <summary>
            /// Parameterized Constructor
            /// </summary>
            public CacheData(object data, int key)
            {
                m_data = data;
                m_key = key;
            }

            /// <summary>
            /// Data
            /// </summary>
            public object Data
            {
                get { return m_data; }
                set { m_data = value; }
            }
            public int Key
            {
                get { return m_key; }
                set { m_key = value; }
            }
        }
    }//eof Cache

    /// <summary>
    /// Puts windows with higher MRU numbers first, so the least recently used windows end up at the
    /// end of a sorted list.
    /// </summary>
    public class WindowCacheInfoComparer : IComparer<WindowCacheInfo>
    {
        public int Compare(WindowCacheInfo x, WindowCacheInfo y)
        {
            if (x.MRUNumber < y.MRUNumber)
                return 1;
            else if (x.MRUNumber == y.MRUNumber)
                return 0;
            else
                return -1;
        }
    }

    /// <summary>
    /// Puts grille apps with higher MRU numbers first, which gives the same descending order as the
    /// window comparer.
    /// </summary>
    public class GrilleAppCacheInfoComparer : IComparer<GrilleAppCacheInfo>
    {
        public int Compare(GrilleAppCacheInfo x, GrilleAppCacheInfo y)
        {
            if (x.MRUNumber < y.MRUNumber)
                return 1;
            else if (x.MRUNumber == y.MRUNumber)
                return 0;
            else
                return -1;
        }
    }
}
