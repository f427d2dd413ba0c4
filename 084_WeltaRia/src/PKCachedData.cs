/*
 * Holds, per session, the assemblies loaded for each kind of PK DLL and the object instances built
 * from them. Four kinds keep a single assembly slot, three keep assembly dictionaries keyed by
 * string, and seven keep caches of created instances. The constructor creates every collection so
 * the methods can walk them without null checks. ClearClassVariables strips caller-specific
 * references from the cached instances while leaving them, and the assemblies, in the caches for
 * reuse. GetAssemblyCacheCount and GetClassCacheCount report sizes per PKDLLTypes value. Both read
 * the same fields the properties expose.
 */
using System.Collections.Generic;
using ZALDETIA.CommonLibrary;


namespace WeltaRia
{
    /// <summary>
    /// Holds the cached assemblies and cached class instances.
    /// </summary>
    public class PKCachedData
    {
        #region constructor
        
        /// <summary>
        /// Class Declaration/Constructor
        /// 
        /// Initialize Variables for this Class.
        /// </summary>
        public PKCachedData()
        {

            //Assembly Managment Class Data
            m_alParametricCacheAssembly = new Dictionary<string, System.Reflection.Assembly>();
            // Windowset and wrapping assemblies are keyed by string names, just like the
            // parametric ones, even though their instance caches below use int keys.
            m_alWindowsetCacheAssembly = new Dictionary<string, System.Reflection.Assembly>();
            m_alWrappingCacheAssembly = new Dictionary<string, System.Reflection.Assembly>();

            //Cache Class Data
            m_alWindowCacheClass = new WindowCacheInfoList();
            // Windowsets and wrappings are cached by int key, parametrics by string, and the
            // window, grille and PK library caches use their own list types, which
            // ClearClassVariables reads through their Values.
            m_alWindowSetCacheClass = new Dictionary<int,AWindowset>();
            m_alGrilleAppCacheClass = new GrilleAppCacheInfoList();
            m_alGrillePatternCacheClass = new GrillePatternCacheInfoList();
            m_alWrappingCacheClass = new Dictionary<int,MIREVELWrapping>();
            m_alParametricCacheClass = new Dictionary<string, AParametric>();
            m_alPKLibraryCacheClass = new PKLibraryAssemblyCacheInfoList();
        }
        #endregion

        #region Variable Declarations

        /// <summary>
        /// Single-assembly slots: null means nothing is loaded, and GetAssemblyCacheCount turns
        /// that into a count of 0, or 1 once the slot is set.
        /// </summary>
        System.Reflection.Assembly m_oLibraryAssembly = null;
        System.Reflection.Assembly m_oGrilleEngineAssembly = null;
        System.Reflection.Assembly m_oWindowGroupAssembly = null;
        System.Reflection.Assembly m_oCommonAssembly = null;


        //Assembly Managment Class Data
        Dictionary<string, System.Reflection.Assembly> m_alParametricCacheAssembly = null;
        Dictionary<string, System.Reflection.Assembly> m_alWindowsetCacheAssembly = null;
        Dictionary<string, System.Reflection.Assembly> m_alWrappingCacheAssembly = null;

        //Cached Class Data
        WindowCacheInfoList m_alWindowCacheClass = null;
        Dictionary<int, AWindowset> m_alWindowSetCacheClass = null;
        GrilleAppCacheInfoList m_alGrilleAppCacheClass = null;
        GrillePatternCacheInfoList m_alGrillePatternCacheClass = null;
        Dictionary<int, MIREVELWrapping> m_alWrappingCacheClass = null;
        Dictionary<string, AParametric> m_alParametricCacheClass = null;
        /// <summary>
        /// A two-level cache: each value is a PKLibraryCacheInfoList, whose own values are the
        /// PKLibraryCacheInfo entries that ClearClassVariables visits.
        /// </summary>
        PKLibraryAssemblyCacheInfoList m_alPKLibraryCacheClass = null;


        #endregion

        #region properties

        /// <summary>
        /// Every property below is a plain get/set over its field. A setter replaces the whole
        /// reference, so anyone still holding the previous collection keeps the old one. Assigning
        /// null to a collection property makes ClearClassVariables and the matching count throw
        /// NullReferenceException.
        /// </summary>
        public System.Reflection.Assembly CommonAssembly
        {
            get
            {
                return m_oCommonAssembly;
            }
            set
            {
                m_oCommonAssembly = value;
            }
        }

        public System.Reflection.Assembly LibraryAssembly
        {
            get
            {
                return m_oLibraryAssembly;
            }
            set
            {
                m_oLibraryAssembly = value;
            }
        }

        public System.Reflection.Assembly GrilleEngineAssembly
        {
            get
            {
                return m_oGrilleEngineAssembly;
            }
            set
            {
                m_oGrilleEngineAssembly = value;
            }
        }

        public System.Reflection.Assembly WindowGroupAssembly
        {
            get
            {
                return m_oWindowGroupAssembly;
            }
            set
            {
                m_oWindowGroupAssembly = value;
            }
        }


        /// <summary>
        /// Exposes the parametric assembly dictionary, which GetAssemblyCacheCount counts for
        /// Parametric. GetClassCacheCount counts ParametricCacheClass instead.
        /// </summary>
        public Dictionary<string, System.Reflection.Assembly> ParametricCacheAssembly
        {
            get
            {
                return m_alParametricCacheAssembly;
            }
            set
            {
                m_alParametricCacheAssembly = value;
            }
        }

        public Dictionary<string, System.Reflection.Assembly> WindowsetCacheAssembly
        {
            get
            {
                return m_alWindowsetCacheAssembly;
            }
            set
            {
                m_alWindowsetCacheAssembly = value;
            }
        }

        public Dictionary<string, System.Reflection.Assembly> WrappingCacheAssembly
        {
            get
            {
                return m_alWrappingCacheAssembly;
            }
            set
            {
                m_alWrappingCacheAssembly = value;
            }
        }

        /// <summary>
        /// Window cache entries wrap a window; ClearClassVariables reaches the window and its
        /// grille objects through each entry's Window property.
        /// </summary>
        public WindowCacheInfoList WindowCacheClass
        {
            get
            {
                return m_alWindowCacheClass;
            }

            set
            {
                m_alWindowCacheClass = value;
            }
        }


        public Dictionary<int, AWindowset> WindowSetCacheClass
        {
            get
            {
                return m_alWindowSetCacheClass;
            }
            set
            {
                m_alWindowSetCacheClass = value;
            }
        }

        public GrilleAppCacheInfoList GrilleAppCacheClass
        {
            get
            {
                return m_alGrilleAppCacheClass;
            }
            set
            {
                m_alGrilleAppCacheClass = value;
            }
        }

        public GrillePatternCacheInfoList GrillePatternCacheClass
        {
            get
            {
                return m_alGrillePatternCacheClass;
            }
            set
            {
                m_alGrillePatternCacheClass = value;
            }
        }

        public Dictionary<int, MIREVELWrapping> WrappingCacheClass
        {
            get
            {
                return m_alWrappingCacheClass;
            }
            set
            {
                m_alWrappingCacheClass = value;
            }
        }

        public Dictionary<string, AParametric> ParametricCacheClass
        {
            get
            {
                return m_alParametricCacheClass;
            }
            set
            {
                m_alParametricCacheClass = value;
            }
        }

        public PKLibraryAssemblyCacheInfoList PKLibraryCacheClass
        {
            get
            {
                return m_alPKLibraryCacheClass;
            }
            set
            {
                m_alPKLibraryCacheClass = value;
            }
        }

        #endregion

        #region methods

        /// <summary>
        /// Walks every instance cache and drops the references each cached object holds to the
        /// current caller's context. These are data access, library object, config name values,
        /// user security XML, user object, client info, performance list and app config. Each
        /// cleared object also gets a fresh empty PropertyBag. The objects themselves stay in the
        /// caches, and no assembly dictionary or slot is touched. Both count methods therefore
        /// return the same values before and after this call. Null entries, and entries whose
        /// wrapped object is null, are skipped.
        /// </summary>
        public void ClearClassVariables()
        {
            //Only Clear Class Variables, not arrays.
            foreach (WindowCacheInfo oCacheItem in m_alWindowCacheClass.Values)
            {
                if (oCacheItem != null)
                {
                    WeltaRia.AWindow oWindow = oCacheItem.Window;
                    if (oWindow != null)
                    {
                        oWindow.DataAccess = null;
                        oWindow.LibraryObject = null;
                        oWindow.ConfigNameValues = null;
                        oWindow.UserSecurityXML = null;
                        oWindow.UserObject = null;
                        oWindow.clientInfo = null;
                        oWindow.paradigmPerformanceList = null;
                        // PropertyBag is given a new empty Hashtable rather than null, so code
                        // reading the bag after a reset finds it empty instead of missing.
                        oWindow.PropertyBag = new System.Collections.Hashtable();
                        // Only the window's single Grillepattern and Grilleapp references are
                        // nulled. The objects in its AllGrilleApps and AllGrillePatterns
                        // collections stay and are stripped one by one in the loops that follow.
                        oWindow.Grillepattern = null;
                        oWindow.Grilleapp = null;

                        foreach (AGrilleApp oGrilleApp in oWindow.AllGrilleApps)
                        {
                            if (oGrilleApp != null)
                            {
                                oGrilleApp.DataAccess = null;
                                oGrilleApp.ConfigNameValues = null;
                                oGrilleApp.UserSecurityXML = null;
                                oGrilleApp.UserObject = null;
                                oGrilleApp.clientInfo = null;
                                oGrilleApp.LibraryObject = null;
                                oGrilleApp.paradigmPerformanceList = null;
                                oGrilleApp.PropertyBag = new System.Collections.Hashtable();
                                oGrilleApp.ParadigmPlusAppConfig = null;
                            }
                        }
                     
                        foreach (AGrillePattern oGrillePattern in oWindow.AllGrillePatterns)
                        {
                            if (oGrillePattern != null)
                            {                                
                                oGrillePattern.DataAccess = null;
                                oGrillePattern.ParadigmPlusAppConfig = null;
                                oGrillePattern.ConfigNameValues = null;
                                oGrillePattern.UserSecurityXML = null;
                                oGrillePattern.UserObject = null;
                                oGrillePattern.clientInfo = null;
                                oGrillePattern.LibraryObject = null;
                                oGrillePattern.paradigmPerformanceList = null;
                                oGrillePattern.PropertyBag = new System.Collections.Hashtable();
                            }
                        }
                    }
                }
            }

            // Windowsets are stored directly in the dictionary, so the entry itself is cleared,
            // with the same set of references as a window apart from the grille links.
            foreach (AWindowset oCacheItem in m_alWindowSetCacheClass.Values)
            {
                if (oCacheItem != null)
                {
                    oCacheItem.DataAccess = null;
                    oCacheItem.LibraryObject = null;
                    oCacheItem.ConfigNameValues = null;
                    oCacheItem.UserSecurityXML = null;
                    oCacheItem.UserObject = null;
                    oCacheItem.clientInfo = null;
                    oCacheItem.paradigmPerformanceList = null;
                    oCacheItem.PropertyBag = new System.Collections.Hashtable();
                    oCacheItem.ParadigmPlusAppConfig = null;
                }
            }

           

            // Wrappings are cleared with the same reference set as windowsets, in a different
            // order; the order of these assignments has no effect on the result.
            foreach (MIREVELWrapping oCacheItem in m_alWrappingCacheClass.Values)
            {
                if (oCacheItem != null)
                {
                    oCacheItem.ParadigmPlusAppConfig = null;
                    oCacheItem.DataAccess = null;
                    oCacheItem.ConfigNameValues = null;
                    oCacheItem.UserSecurityXML = null;
                    oCacheItem.UserObject = null;
                    oCacheItem.clientInfo = null;
                    oCacheItem.paradigmPerformanceList = null;
                    oCacheItem.PropertyBag = new System.Collections.Hashtable();
                    oCacheItem.LibraryObject = null;
                }
            }
         
            // Grille app cache entries wrap the app, so the wrapped object is unwrapped and
            // null-checked before its references are cleared.
            foreach (GrilleAppCacheInfo oCacheItem in m_alGrilleAppCacheClass.Values)
            {
                if (oCacheItem != null)
                {
                    WeltaRia.AGrilleApp oGrilleApp = oCacheItem.GrilleApp;
                    if (oGrilleApp != null)
                    {
                        oGrilleApp.DataAccess = null;
                        oGrilleApp.ConfigNameValues = null;
                        oGrilleApp.UserSecurityXML = null;
                        oGrilleApp.UserObject = null;
                        oGrilleApp.clientInfo = null;
                        oGrilleApp.LibraryObject = null;
                        oGrilleApp.paradigmPerformanceList = null;
                        oGrilleApp.PropertyBag = new System.Collections.Hashtable();
                        oGrilleApp.ParadigmPlusAppConfig = null;
                    }
                }
            }


            foreach (GrillePatternCacheInfo oCacheItem in m_alGrillePatternCacheClass.Values)
            {
                if (oCacheItem != null)
                {
                    WeltaRia.AGrillePattern oGrillePattern = oCacheItem.GrillePattern;
                    if (oGrillePattern != null)
                    {
                        oGrillePattern.DataAccess = null;
                        oGrillePattern.ParadigmPlusAppConfig = null;
                        oGrillePattern.ConfigNameValues = null;
                        oGrillePattern.UserSecurityXML = null;
                        oGrillePattern.UserObject = null;
                        oGrillePattern.clientInfo = null;
                        oGrillePattern.LibraryObject = null;
                        oGrillePattern.paradigmPerformanceList = null;
                        oGrillePattern.PropertyBag = new System.Collections.Hashtable();
                    }
                }
            }

            // Parametrics clear a narrower set than the other caches: DataAccess, UserSecurityXML
            // and PropertyBag are left as they are. Their glass collection is emptied in place
            // with Clear when present, instead of being replaced.
            foreach (AParametric oCacheItem in m_alParametricCacheClass.Values)
            {
                if (oCacheItem != null)
                {
                    oCacheItem.LibraryObject = null;
                    oCacheItem.ConfigNameValues = null;
                    oCacheItem.UserObject = null;
                    oCacheItem.paradigmPerformanceList = null;
                    oCacheItem.ParadigmPlusAppConfig = null;
                    oCacheItem.clientInfo = null;
                    if(oCacheItem.glass != null)
                        oCacheItem.glass.Clear();
                }
            }

            // Each outer value is itself a list, so every PK library entry in every inner list is
            // visited. For example, two inner lists of three entries each lead to six libraries
            // being cleared.
            foreach (PKLibraryCacheInfoList oBoardList in m_alPKLibraryCacheClass.Values)
            {
                foreach (PKLibraryCacheInfo oCacheItem in oBoardList.Values)
                {
                    if (oCacheItem != null)
                    {
                        WeltaRia.AVSAPKLibrary oPKLibrary = oCacheItem.PKLibrary;
                        if (oPKLibrary != null)
                        {
                            // PK libraries clear only client info, data access, library object,
                            // app config, user object and the property bag; their config name
                            // values and security XML are not touched here.
                            oPKLibrary.clientInfo = null;
                            oPKLibrary.DataAccess = null;
                            oPKLibrary.LibraryObject = null;
                            oPKLibrary.ParadigmPlusAppConfig = null;
                            oPKLibrary.PropertyBag = new System.Collections.Hashtable();
                            oPKLibrary.UserObject = null;
                        }
                    }
                }
            }

        }

        /// <summary>
        /// Returns how many assemblies are loaded for a DLL kind. Common, GrilleEngine, Library and
        /// WindowGroup have one slot each and give 0 when it is null, otherwise 1. Parametric,
        /// Windowset and Wrap give their assembly dictionary's Count. GrillePattern, GrilleApp,
        /// PKLibrary and Window give the Count of their instance cache. Any other value gives 0.
        /// </summary>
        public int GetAssemblyCacheCount
            (
            ZALDETIA.CommonLibrary.PKDLLTypes type)
        {
            switch (type)
            {
                case ZALDETIA.CommonLibrary.PKDLLTypes.Common:
                    {
                        if (this.CommonAssembly == null)
                        {
                            return 0;
                        }
                        else
                        {
                            return 1;
                        }
                    }
                case ZALDETIA.CommonLibrary.PKDLLTypes.GrillePattern:
                    {
                        return this.GrillePatternCacheClass.Count;
                    }
                case ZALDETIA.CommonLibrary.PKDLLTypes.GrilleEngine:
                    {
                        if (this.GrilleEngineAssembly == null)
                        {
                            return 0;
                        }
                        else
                        {
                            return 1;
                        }
                    }
                case ZALDETIA.CommonLibrary.PKDLLTypes.GrilleApp:
                    {
                        return this.GrilleAppCacheClass.Count;
                    }
                case ZALDETIA.CommonLibrary.PKDLLTypes.Library:
                    {
                        if (this.LibraryAssembly == null)
                        {
                            return 0;
                        }
                        else
                        {
                            return 1;
                        }
                    }

                case ZALDETIA.CommonLibrary.PKDLLTypes.PKLibrary:
                    {
                        // Counts the outer PK library entries, not the entries inside them: two
                        // inner lists holding three libraries each give 2.
                        return PKLibraryCacheClass.Count;
                    }
                case ZALDETIA.CommonLibrary.PKDLLTypes.Parametric:
                    {
                        return this.ParametricCacheAssembly.Count;
                    }
                case ZALDETIA.CommonLibrary.PKDLLTypes.Window:
                    {
                        return this.WindowCacheClass.Count;
                    }
                case ZALDETIA.CommonLibrary.PKDLLTypes.WindowGroup:
                    {
                        if (this.WindowGroupAssembly == null)
                        {
                            return 0;
                        }
                        else
                        {
                            return 1;
                        }
                    }
                case ZALDETIA.CommonLibrary.PKDLLTypes.Windowset:
                    {
                        return this.WindowsetCacheAssembly.Count;
                    }
                case ZALDETIA.CommonLibrary.PKDLLTypes.Wrap:
                    {
                        return this.WrappingCacheAssembly.Count;
                    }
                default:
                    {
                        return 0;
                    }
            }
        }

        /// <summary>
        /// Returns how many created instances are cached for a DLL kind. Only the seven kinds that
        /// have an instance cache get a count. Common, GrilleEngine, Library and WindowGroup fall
        /// to the default and return 0 even when their assembly slot is set.
        /// </summary>
        public int GetClassCacheCount(ZALDETIA.CommonLibrary.PKDLLTypes type)
        {
            switch (type)
            {
                case ZALDETIA.CommonLibrary.PKDLLTypes.GrilleApp:
                    {
                        return this.GrilleAppCacheClass.Count;
                    }
                case ZALDETIA.CommonLibrary.PKDLLTypes.GrillePattern:
                    {
                        return this.GrillePatternCacheClass.Count;
                    }
                case ZALDETIA.CommonLibrary.PKDLLTypes.PKLibrary:
                    {
                        return PKLibraryCacheClass.Count;
                    }
                case ZALDETIA.CommonLibrary.PKDLLTypes.Parametric:
                    {
                        // Parametric reads ParametricCacheClass here but ParametricCacheAssembly
                        // in GetAssemblyCacheCount. The two results can differ, for instance one
                        // assembly serving three cached parametric instances gives 1 there and 3
                        // here.
                        return this.ParametricCacheClass.Count;
                    }
                case ZALDETIA.CommonLibrary.PKDLLTypes.Window:
                    {
                        return this.WindowCacheClass.Count;
                    }
                case ZALDETIA.CommonLibrary.PKDLLTypes.Windowset:
                    {
                        // Windowset and Wrap likewise count cached instances here, but loaded
                        // assemblies in GetAssemblyCacheCount.
                        return this.WindowSetCacheClass.Count;
                    }
                case ZALDETIA.CommonLibrary.PKDLLTypes.Wrap:
                    {
                        return this.WrappingCacheClass.Count;
                    }
                default:
                    {
                        return 0;
                    }

            }
        }
        #endregion
    }

}
