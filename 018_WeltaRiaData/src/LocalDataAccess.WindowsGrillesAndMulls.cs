using System;
using System.IO;
using System.Data;
using System.Data.Common;
using System.Collections;
using System.Linq;
using System.Reflection;
using System.Threading;
using ZALDETIA.CommonLibrary;
using ZALDETIA.LocalDataAccess;
using FENMERO.ParadigmSqlRetry;
using System.Runtime.Caching;
using WeltaRia.Data.Cache;

namespace WeltaRia.Data
{
    /// <summary>
    /// Summary description for LocalDataAccess.
    /// </summary>
    public partial class LocalDataAccess : IInternalDataAccess
    {
        #region "IDalaAccess methods"

        #region "Windows"

        /// <summary>
        /// Gets a window class from the database.
        /// </summary>
        public object GetWindow(int WID)
        {

            // Every public loader takes m_oLocker, so loads, cache reads and cache writes for one
            // instance never interleave. GetWindow(WID, windowSet, templates) calls back into
            // GetWindow while already holding the lock, which works because C# lock is re-entrant
            // on the same thread.
            lock (m_oLocker)
            {
                DataAccessTraceHelper.AddDebugTrace(m_oAppConfig, m_cTracePrefix, "GetWindow");

                // Product group dates are used only when a config exists and enables them.
                // Otherwise pgKey stays null and the product group and grille loaders get no key.
                bool useProductGroupDates = m_oAppConfig != null && m_oAppConfig.UseProductGroupDates;
                ZALDETIA.CommonLibrary.ProductGroups.ProductGroupKey pgKey = useProductGroupDates ? new ZALDETIA.CommonLibrary.ProductGroups.ProductGroupKey() : null; //used to load grilles/patterns/windows and go through all of the questions
                //See if there is already cached data for this window, if we're not creating the PK cache at this time
                PKCachedData oCacheData = DataAccessStatic.GetPKDataCache(m_oPKDataCache, m_iCurrentBrandID);
                AWindow ClassByteArray = null;
                // The brand's template cache is consulted only when it is not being built right
                // now. While CreatingPKCache is true, every window goes through the full load
                // path.
                if (!CreatingPKCache && oCacheData != null && oCacheData.WindowCacheClass.ContainsKey(WID))
                {
                   ClassByteArray = oCacheData.WindowCacheClass[WID].Window;
                   // Stamping the entry with the current MRU number marks it as recently used, so
                   // EvictLeastRecentlyUsedWindows will drop other windows before this one.
                   oCacheData.WindowCacheClass[WID].MRUNumber = m_oPKDataCache.CurrentWindowMRUNumber;
                    m_oPKDataCache.WindowHits++;
                    DataAccessStatic.LogPKCacheHitOrMiss(PKDLLTypes.Window, WID.ToString(), true, ClassByteArray, m_oAppConfig, CreatingPKCache, m_iCurrentBrandID, m_oPKDataCache.PKCacheUsedExclusions, oCacheData.WindowCacheClass[WID].MRUNumber);
                }
                else if (oCacheData != null && oCache == null)
                {
                    oCache = new ZALDETIACache();
                }
                    


                // A window taken from the template cache still needs its per-instance properties
                // filled and its product groups loaded for the current WSID. Those values are not
                // kept in the cached template.
                if (ClassByteArray != null)
                {
                    DataAccessStatic.FillWindowProperties(ClassByteArray, this);
                    DataAccessStatic.LoadWindowProductGroups(ClassByteArray, m_iWSID, useProductGroupDates, pgKey, this);
                }
                else
                {
                    //File it up the first time through
                    ClassByteArray = (AWindow)oCache.GetData(WID);
                }
                // ClassByteArray is still null only when neither cache had the window, so the full
                // load below runs. A non-null value skips to the clone in the final else.
                if (ClassByteArray == null)
                {
                    // Two sources are supported: window rows read from the database, or a template
                    // addressed only by WID. Any other method value throws.
                    if (ePKDataMethod == PKDataMethods.DBDriven)
                    {
                        string cmd1String = "select Moniker, WrapID";
                        // ObjectTypeID is selected only from schema AutoPK1 on, because older
                        // databases do not have that column. The same version check guards the
                        // read further down.
                        if (m_eCurrentSchemaVersion >= DBSchemaVersions.AutoPK1)
                        {
                            cmd1String += ", ObjectTypeID";
                        }

						cmd1String = cmd1String + " from windows where windowid = " + WID.ToString();
           
                        using (DbCommand cmd = DBFactory.GetCommand(m_ProviderType, cmd1String, pplusConn))
                        {
                            cmd.CommandType = CommandType.Text;
                            using (DbDataAdapter cmdadapter = DBFactory.GetDataAdapter(m_ProviderType, cmd))
                            {
                                DataSet oData = new DataSet();                           
                                cmdadapter.Fill(oData);
                                // A WID with no window row is a hard error rather than a null
                                // result.
                                if (oData.Tables[0].Rows.Count < 1)
                                {
                                    throw new ApplicationException("No window record exists for WID " + WID.ToString());
                                }

                                DataRow r = oData.Tables[0].Rows[0];
                                string monikeranddll = (string)r["Moniker"];
                                
                                // The Moniker column names the class to create. GetWindowClass
                                // turns it into the concrete AWindow instance.
                                ClassByteArray = (AWindow)this.GetWindowClass(WID, monikeranddll);

                                object oWrapID = r["WrapID"];
                                // WrapID and ObjectTypeID are optional. A DBNull leaves the
                                // window's own default in place.
                                if (oWrapID != System.DBNull.Value)
                                    ((AWindow)ClassByteArray).WrapID = Convert.ToInt32(oWrapID);

                                if (m_eCurrentSchemaVersion >= DBSchemaVersions.AutoPK1)
                                {
                                    oWrapID = r["ObjectTypeID"];
                                    if (oWrapID != System.DBNull.Value)
                                        ((AWindow)ClassByteArray).ObjectType = (WindowObjectTypes)Convert.ToInt32(oWrapID);
                                }

                                ((AWindow)ClassByteArray).DimensionGroup = this.GetWindowDimensionGroup();
                                
                                //Load up a wrapping QA Group				
                                ((AWindow)ClassByteArray).WrappingQAGroup = this.GetWrappingQAGroup();

                                // Questions are loaded before system settings and dimensions, and
                                // in the database path only. The template path gets its questions
                                // from LoadWindowPKGeneratedQA instead.
                                this.LoadWindowQuestions((AWindow)ClassByteArray);

                               
                                //Get Window System Settings				
                                ((AWindow)ClassByteArray).SystemSettings = this.GetWindowSystemSettings(WID);				               
                                
                                this.LoadWindowDimensions((AWindow)ClassByteArray); 
                            }
                        }
                    }
                    else if (ePKDataMethod == PKDataMethods.FromPK)
                    {
                        // In the template path the moniker is built from the WID alone, so no row
                        // is read from the windows table.
                        string monikeranddll = "com.asicode://paradigmplus//Window//" + WID.ToString();
                        ClassByteArray = (AWindow)this.GetWindowClass(WID, monikeranddll);

                        ((AWindow)ClassByteArray).DimensionGroup = this.GetWindowDimensionGroup();

                        //Load up a wrapping QA Group				
                        ((AWindow)ClassByteArray).WrappingQAGroup = this.GetWrappingQAGroup();

                        DataAccessStatic.LoadWindowPKGeneratedQA(ClassByteArray, m_oAppConfig);
                       
                        
                    }
                    else
                    {
                        throw new Exception("ERROR - no DB method? " + ePKDataMethod.ToString());
                    }

                    // Standards are reloaded only for top-level windows. Sub-units and other
                    // object types keep whatever standards they already carry.
                    if (!((AWindow)ClassByteArray).IsSubUnit && ClassByteArray.ObjectType == WindowObjectTypes.Normal)
                    {
                        //reload the standards from the database 
                        //Restricted to the specified product configuration
                        StandardList oSL;

                        // The narrower standards lookup is used only when all four of series,
                        // product type, shape and base product type are positive. If any of them
                        // is zero or unset, every standard for the WID is loaded.
                        if (((AWindow)ClassByteArray).SeriesID > 0 &&
                            ((AWindow)ClassByteArray).ProductTypeID > 0 &&
                            ((AWindow)ClassByteArray).ShapeID > 0 &&
                            ((AWindow)ClassByteArray).BaseProductTypeID > 0)
                        {
                            oSL = (StandardList)this.GetAllWindowStandards(WID, ((AWindow)ClassByteArray).SeriesID, ((AWindow)ClassByteArray).ProductTypeID, ((AWindow)ClassByteArray).ShapeID, ((AWindow)ClassByteArray).BaseProductTypeID, ((AWindow)ClassByteArray).ProductConfigurationID);
                        }
                        else
                            oSL = (StandardList)this.GetAllWindowStandards(WID);

                        //Overwrite the standards only if they are not null
                        if (((AWindow)ClassByteArray).StandardsCouldBeNull != null || oSL.Count > 0)
                        {
                            ((AWindow)ClassByteArray).Standards = oSL;
                        }
                 
                    }

                    //Load the Grille Question Group
                    if (ClassByteArray.ObjectType == WindowObjectTypes.Normal)
                    {
                        // The grille question group is shared through m_oCachedGrilleGroup, passed
                        // by ref so the helper can fill it once and reuse it on later calls.
                        ClassByteArray.GrilleQuestionGroup = DataAccessStatic.GetGrilleQuestionGroupFull(pplusConn, false, this.m_eCurrentSchemaVersion, m_bEnableTranslator, m_oTranslator, ref this.m_oCachedGrilleGroup);
                    }
                    
                    //Load grilles and grille patterns that are not really in use
                    if (ClassByteArray.ObjectType != WindowObjectTypes.SubUnitTemplate)
                    {
                        // Widgets get no grille applications or patterns. Every other object type
                        // loads both lists for the current WSID.
                        ClassByteArray.AllGrilleApps = DataAccessStatic.GetWindowGrilleApps(WID, m_iWSID, useProductGroupDates, pgKey, this, pplusConn);
                        ClassByteArray.AllGrillePatterns = DataAccessStatic.GetWindowGrillePatterns(WID, m_iWSID, useProductGroupDates, pgKey, this, pplusConn);
                    }
                  
                    // InitializeWindow must run before the Clone calls below, because the cached
                    // copy has to be a fully drawn window.
                    ClassByteArray.InitializeWindow(); //this calls the DrawBase() function, which is needed so that we can Clone it and save to the cache
                    if (ClassByteArray.ObjectType == WindowObjectTypes.Normal)
                    {
                        // Product groups are loaded after InitializeWindow. TrackQuestionChange
                        // must come last, so that nothing done during loading counts as a user
                        // change.
                        DataAccessStatic.LoadWindowProductGroups(ClassByteArray, m_iWSID, useProductGroupDates, pgKey, this);
                       
                        //to make sure that the changed flag is not being set as a result of load, we reset
                        //the "TrackChangesFlag", after initializing the window.
                        ClassByteArray.TrackQuestionChange();                       
                      
                    }

                    //Cache up an Item that will never get destroyed unless it is cloned
                   if (oCacheData == null || m_oAppConfig.PKCacheExclusion.Contains(PKDLLTypes.Window))
   						oCache.AddData(ClassByteArray.Clone(), WID);
                else if (!CreatingPKCache && m_oAppConfig != null && oCacheData != null && !m_oPKDataCache.PKCacheUsedExclusions.Contains(PKDLLTypes.Window))
                        //If we're not creating the cache and we're not in an exclusion situation related to the template cache, do the cache template
                    {                    
                        // Reaching this branch means the window was not in the template cache, so
                        // it is logged as a miss.
                        DataAccessStatic.LogPKCacheHitOrMiss(PKDLLTypes.Window, WID.ToString(), false, ClassByteArray, m_oAppConfig, CreatingPKCache, m_iCurrentBrandID, m_oPKDataCache.PKCacheUsedExclusions);
                       // A WindowLimit of zero or less turns off template caching for windows.
                       // Only the miss counter is updated then.
                       if (m_oPKDataCache.WindowLimit > 0)
                       {
                           int mruNumber = m_oPKDataCache.CurrentWindowMRUNumber;
                           // The cache stores its own clone, so later changes the caller makes to
                           // the returned window never reach the cached template.
                           oCacheData.WindowCacheClass.Add(WID, new WindowCacheInfo((AWindow)ClassByteArray.Clone(), Assembly.GetAssembly(ClassByteArray.GetType()), mruNumber, WID, m_iCurrentBrandID));

                           //Log cache info                        
                           DataAccessStatic.LogPKCacheClassAdd(PKDLLTypes.Window, WID.ToString(), ClassByteArray, m_oAppConfig, m_iCurrentBrandID, mruNumber);
                           
                           //Store a reference to this WindowCacheInfo in order to quickly evict the least recently used
                           m_oPKDataCache.AllCachedWindows.Add(oCacheData.WindowCacheClass[WID]);

                           // Eviction runs after the add, so the cache can briefly hold one window
                           // over WindowLimit before the least recently used entry is removed.
                           m_oPKDataCache.EvictLeastRecentlyUsedWindows();
                       }
                        m_oPKDataCache.WindowMisses++;
                    }
                 
                }
                else
                {
                    //clone it since they are loaded from the cache and on GC.Collect the AWindows were undergoing garbage collect - and thereby causing - corrupting operations
                    //the false flag keeps the window history from being loaded
                    ClassByteArray = ClassByteArray.Clone(false, this);
                    // A cached window is never handed out directly. Each caller gets a clone
                    // (without window history), with properties filled for this instance.
                    DataAccessStatic.FillWindowProperties(ClassByteArray, this);
                }
                //Corrects the DimPricingLoaded state
                ClassByteArray.InitializeWindowAfterLoad();
                DataAccessTraceHelper.EndDebugTrace(m_oAppConfig);
                return ClassByteArray;
            }
        }

        /// <summary>
        /// Added for PK DLL's - so they have access to the current WSID
        /// </summary>
        /// <param name="WID"></param>
        /// <param name="windowSet"></param>
        /// <returns></returns>
        public object GetWindow(int WID, object windowSet)
        {
            //Let the window have a reference to its parent windowset without setting the window into the wset
            AWindow oReturnWindow = (AWindow)GetWindow(WID);
            // The window keeps a reference to its parent windowset but is not added to it. This
            // only happens when the config asks for it.
            if (m_oAppConfig != null && m_oAppConfig.SetParentWindowsetOnLoad)
            {
                oReturnWindow.ParentWindowset = (AWindowset)windowSet;
            }
            return oReturnWindow;
        }

        /// <summary>
        /// For PK DLL's - come in through IWPADataAccess - add the Templates here
        /// </summary>
        /// <param name="WID"></param>
        /// <returns></returns>
        public object GetWindow(int WID, object windowSet, WindowTemplateCombo templates)
        {
            lock (m_oLocker)
            {
                // Without templates this is the plain windowset overload, with no templated
                // caching.
                if (templates == null)
                {
                    return GetWindow(WID, windowSet);
                }
                
                //Get the windows that we need
                string ckey = WID.ToString() + " " + templates.GetHashCode().ToString();
                // The cache key joins the WID with the templates' hash code. For example, WID 42
                // with a hash of 1234 gives "42 1234". Two template combos with the same hash
                // would share an entry.
                AWindow oReturnWindow = m_TemplatedWindowCache.GetData(ckey);

                bool useProductGroupDates = m_oAppConfig != null && m_oAppConfig.UseProductGroupDates;
                ZALDETIA.CommonLibrary.ProductGroups.ProductGroupKey pgKey = useProductGroupDates ? new ZALDETIA.CommonLibrary.ProductGroups.ProductGroupKey() : null; //used to load grilles/patterns/windows and go through all of the questions
                if (oReturnWindow == null)
                {
                    oReturnWindow = (AWindow)GetWindow(WID);//get the base
                    // The order matters here: load the base window, apply the templates, load
                    // product groups, cache that instance, then return a filled clone. This keeps
                    // the cached copy separate from what the caller changes.
                    oReturnWindow.LoadFromTemplates(templates);
                    DataAccessStatic.LoadWindowProductGroups(oReturnWindow, m_iWSID, useProductGroupDates, pgKey, this);
                    //Cache the item
                    m_TemplatedWindowCache.AddData(oReturnWindow, ckey);
                    //Clone it
                    oReturnWindow = (AWindow)oReturnWindow.Clone();
                    //And fill it
                    DataAccessStatic.FillWindowProperties(oReturnWindow, this);
                }
                else
                {
                    //We don't have to load the templates, since we have something cached
                    oReturnWindow = oReturnWindow.Clone(false, this);
                    DataAccessStatic.FillWindowProperties(oReturnWindow, this);
                }

                if (m_oAppConfig != null && m_oAppConfig.SetParentWindowsetOnLoad)
                {
                    oReturnWindow.ParentWindowset = (AWindowset)windowSet;
                }
                return oReturnWindow;
            }
        }

        #endregion

        #region "Grilles"

        public object GetGrillePattern(int GPI, int WID, int WSID)
        {
            lock (m_oLocker)
            {
                DataAccessTraceHelper.AddDebugTrace(m_oAppConfig, m_cTracePrefix, "GetGrillePattern");

                // Each call opens an on-demand wrapper around the shared connection, and the
                // grille pattern itself comes from the static helper.
                AGrillePattern ReturnPattern = DataAccessStatic.GetGrillePattern(GPI, WID, WSID, this, new OnDemandConnection(pplusConn, false));
                DataAccessTraceHelper.EndDebugTrace(m_oAppConfig);
                return ReturnPattern;
            }
        }

        public object GetGrillePattern(int GPI)
        {
            // -1 for WID and WSID asks the helper for the pattern with no window or windowset
            // context.
            return GetGrillePattern(GPI, -1, -1);
        }

        public object GetGrilleApp(int GAI)
        {
            // -1 for WID and WSID asks the helper for the application with no window or windowset
            // context.
            return GetGrilleApp(GAI, -1, -1);
        }

        public object GetGrilleApp(int GAI, int WID, int WSID)
        {
            lock (m_oLocker)
            {
                DataAccessTraceHelper.AddDebugTrace(m_oAppConfig, m_cTracePrefix, "GetGrilleApp");

                AGrilleApp ReturnApp = DataAccessStatic.GetGrilleApp(GAI, WID, WSID, this, new OnDemandConnection(pplusConn, false));

                DataAccessTraceHelper.EndDebugTrace(m_oAppConfig);
                return ReturnApp;
            }
        }
        #endregion

        #region "Helper Methods"

        private DBSchemaVersions GetDBSchema(IDbConnection Connection)
        {
            // The schema version is looked up through the time-to-live cache, so repeated calls do
            // not query the database each time.
            return DataAccessStatic.RunCachedLookup<DBSchemaVersions>(m_oCache, m_oCacheSettings, DataAccessCacheTimeToLiveSettings.CacheTypes.SchemaVersion, "GetDBSchema", () =>
            {
                return DataAccessStatic.GetDBSchemaVersion(Connection, false);
            });
        }

        //Test for DimPricing.TotalWidthAndHeight column
        private bool DimPricingTotalWidthAndHeightColumnExists()
        {
            bool oResult = true;
            // From AttributeEffectiveDates on, the column is taken to exist. Only older schemas are probed.
            if (m_eCurrentSchemaVersion < DBSchemaVersions.AttributeEffectiveDates)
            {
                try
                {
                    // The "where 1=0" probe returns no rows but still fails if the column is
                    // missing. Any exception therefore means the column is absent.
                    using (DbCommand command = DBFactory.GetCommand(m_ProviderType, "select TotalWidthAndHeight from dimpricing where 1=0", pplusConn))
                    {

                        command.ExecuteNonQuery();
                    }
                }
                catch
                {
                    oResult = false;
                }
            }
            return oResult;
        }

        private SystemSettingList GetWindowSystemSettings(int WID)
        {
            DataAccessTraceHelper.AddDebugTrace(m_oAppConfig, m_cTracePrefix, "GetWindowSystemSettings");

            DataSet ds;
            SystemSetting SS;
            
            // The result stays null, not an empty list, when the window has no system settings.
            // Callers must allow for null.
            SystemSettingList ssl = null;

            string cmd1String = "select * from WindowSystemSettings where WindowID = " + WID.ToString();
            using (DbCommand command = DBFactory.GetCommand(m_ProviderType, cmd1String, pplusConn))
            {
                command.CommandType = CommandType.Text;
                using (DbDataAdapter cmdadapter = DBFactory.GetDataAdapter(m_ProviderType, command))
                {
                    ds = new DataSet();
                    cmdadapter.Fill(ds);
                    if (ds.Tables[0].Rows.Count > 0)
                    {
                        ssl = new SystemSettingList();
                        foreach (DataRow r in ds.Tables[0].Rows)
                        {
                            SS = new SystemSetting();
                            // Each ID goes through its string form into a Guid, so an ID value
                            // that is not a valid Guid string throws here.
                            SS.ID = new Guid(r["ID"].ToString());
                            SS.Name = (string)r["Name"];
                            double o = System.Convert.ToDouble(r["SysValue"]);
                            // SysValue is read as a double and narrowed to float, so very precise
                            // values lose digits.
                            SS.Value = (float)o;
                            ssl.Add(SS);
                        }
                    }
                }
            }

            DataAccessTraceHelper.EndDebugTrace(m_oAppConfig);
            return ssl;

        }

        private void LoadWindowQuestions(AWindow window)
        {
            DataAccessTraceHelper.AddDebugTrace(m_oAppConfig, m_cTracePrefix, "LoadWindowQuestions");

            DataAccessStatic.LoadWindowQuestions(window, pplusConn, m_eCurrentSchemaVersion, m_bEnableTranslator, m_oTranslator, false, m_oAppConfig);

            DataAccessTraceHelper.EndDebugTrace(m_oAppConfig);
        }


        #endregion
			
		#region "LDA Specific methods"

		 /// <summary>
        /// Gets a new instance of the class represented by the stored byte array
        /// </summary>
		public object GetGrillePatternClass(int GPI, string monikeranddll )
		{
			return  GetGrillePatternClass(GPI, monikeranddll, false);
		}

		
		public object GetGrillePatternClass(int GPI, string monikeranddll, bool useBaseClass)
		{
            return DataAccessStatic.GetGrillePatternClass(GPI, monikeranddll, useBaseClass, this);
		}

        /// <summary>
        /// Gets a grilleapp from the database.
        /// </summary>
        public object GetGrilleAppClass(int GAI, string monikeranddll)
        {
            return GetGrilleAppClass(GAI, monikeranddll, false);
        }

        public object GetGrilleAppClass(int GAI, string monikeranddll, bool useBaseClass)
        {
            return DataAccessStatic.GetGrilleAppClass(GAI, monikeranddll, useBaseClass, this);
		}

        /// <summary>
        /// Gets a new instance of the class represented by the stored byte array
        /// </summary>
        public object GetWindowClass(int WID, string monikeranddll)
        {
            return DataAccessStatic.GetWindowClass(WID, monikeranddll, this);
		}		
		#endregion		

		/// <summary>
        /// Gets a global system setting value.
        /// </summary>
        public float GetGlobalSystemSetting(string Name)
        {
            // The result is cached per setting Name. The lock and the database call run only when
            // the cache has no live entry.
            return DataAccessStatic.RunCachedLookup<float>(m_oCache, m_oCacheSettings, DataAccessCacheTimeToLiveSettings.CacheTypes.GlobalSystemSetting, Name, () =>
            {
                lock (m_oLocker)
                {
                    const string fname = "GetGlobalSystemSetting";

                    DataAccessTraceHelper.AddDebugTrace(m_oAppConfig, m_cTracePrefix, fname);

                    try
                    {
                        // The finally block closes the trace even when the lookup throws.
                        return DataAccessStatic.GetGlobalSystemSetting(Name, pplusConn);
                    }
                    finally
                    {
                        DataAccessTraceHelper.EndDebugTrace(m_oAppConfig);
                    }
                }
            });


        }

	   #region "Mull Methods" 

        private Mull GetWindowSetMullByOrientation(int WSID, MullOrientations Orientation)
        {
            //Thread lock 
            lock (m_oLocker)
            {

                const string fname = "GetWindowSetMullByOrientation";

                DataAccessTraceHelper.AddDebugTrace(m_oAppConfig, m_cTracePrefix, fname);    
                //if we have both that are cached -return it
                ZALDETIACacheGeneric<int, Mull> cache = Orientation == MullOrientations.Horizontal ? m_HMullCache : m_VMullCache;
                // Horizontal and vertical mulls have separate caches keyed by WSID, so each
                // orientation is loaded and cached on its own.
                Mull returnMull = cache.GetData(WSID);
                //skip to out of the using statement if we have the mull in cache already
                if (returnMull == null)
                {
                    //Get the Mull information, which is now stored in the eesw.
                    #region dbquery
                    using (DbCommand cmd = DBFactory.GetCommand(m_ProviderType, "select " + ((Orientation == MullOrientations.Horizontal) ? "MaximumHMull,MinimumHMull,HMullType" : "MaximumVMull,MinimumVMull,VMullType") + " from windowsets where windowsetID = " + WSID.ToString(), pplusConn))
                    {

                        cmd.CommandType = CommandType.Text;

                        using (DbDataAdapter cmdadapter = DBFactory.GetDataAdapter(m_ProviderType, cmd))
                        {
                            DataSet Mulls = new DataSet();
                            cmdadapter.Fill(Mulls);
                            // A windowset with no row returns null and caches nothing, so a later
                            // call queries again.
                            if (Mulls.Tables != null && Mulls.Tables.Count > 0
                                && Mulls.Tables[0].Rows.Count > 0)
                            {
                                DataRow r = Mulls.Tables[0].Rows[0];

                                //product group dates for the mulls
                                bool useProductGroupDates = m_oAppConfig != null && m_oAppConfig.UseProductGroupDates;
                                ZALDETIA.CommonLibrary.ProductGroups.ProductGroupKey pgKey = useProductGroupDates ? new ZALDETIA.CommonLibrary.ProductGroups.ProductGroupKey() : null; //used to load grilles/patterns/windows and go through all of the questions

                                returnMull = new Mull(Orientation);
                                // Columns are read by position and follow the select order:
                                // maximum, minimum, then type.
                                returnMull.MaxValue = (float)Convert.ToDouble(r[0]);
                                returnMull.MinValue = (float)Convert.ToDouble(r[1]);
                                returnMull.DisplayName = "Mull";
                                returnMull.ConvertUOM = true;
                                returnMull.Locked = false;
                                returnMull.MullType = MullTypes.Dynamic;
                                returnMull.MullTypeAnsweredBy = AnsweredBy.User;
                                returnMull.QuestionType = (MullQuestionTypes)Convert.ToInt32(r[2]);                                
                                returnMull.WSID = WSID;

                                // Answers must be loaded before the defaults below, because
                                // multi-choice mulls take their first answer as the default.
                                LoadMullAnswers(returnMull, WSID, Orientation, useProductGroupDates, pgKey);
                                

                                //We've loaded the orientation set for default 
                                if (returnMull.QuestionType == MullQuestionTypes.FreeNumeric)
                                {
                                    //sets the string type box like 25.125
                                    returnMull.Value = returnMull.MinValue;
                                }
                                else if (returnMull.QuestionType == MullQuestionTypes.MultiChoiceNumeric)
                                {
                                    //IMPORTANT: gets the FIRST discrete value
                                    if (returnMull.Answers.Count > 0)
                                    {
                                        returnMull.CurrentAnswer = returnMull.Answers[0];
                                        returnMull.MullValueAnsweredBy = AnsweredBy.User;
                                    }

                                    // With no answers, a vertical multi-choice mull falls back to
                                    // AlignedWith if ShowAlignedWithMull is set, and throws
                                    // otherwise. A horizontal one is left without a value.
                                    if (Orientation == MullOrientations.Vertical)
                                    {
                                        if (returnMull.Answers.Count > 0)
                                        {
                                            returnMull.Value = returnMull.CurrentAnswer.FloatValue;
                                        }
                                        else if (m_oAppConfig.ShowAlignedWithMull)
                                        {
                                            returnMull.MullType = MullTypes.AlignedWith;
                                            returnMull.MullTypeAnsweredBy = AnsweredBy.User;
                                        }
                                        else
                                        {
                                            throw new Exception("There are no available Mull Answers in this Windowset.");
                                        }
                                    }
                                }

                              

                                // The template is cached before cloning, so every later call
                                // starts from this default state.
                                cache.AddData(returnMull, WSID);
                            }
                        }
                    }
                    #endregion
                }
                if (returnMull != null)
                {
                    // Callers always get a clone with a fresh MullID, so two mulls from the same
                    // windowset never share identity or state.
                    returnMull = (Mull)returnMull.Clone();
                    returnMull.MullID = Guid.NewGuid();
                }

                DataAccessTraceHelper.EndDebugTrace(m_oAppConfig);
                return returnMull;
            
                
                
            }
         }

        public object GetWindowSetHMull(int WSID)
        {
            return GetWindowSetMullByOrientation(WSID, MullOrientations.Horizontal);
        }

        public object GetWindowSetVMull(int WSID)
        {
            return GetWindowSetMullByOrientation(WSID, MullOrientations.Vertical);
        }

        #endregion
	
        #region "Parametrics"

        //This needs to be added into the window array so that the selector source is properly loaded
        public object GetParametric(string Class)
        {
            //Thread lock 
            lock (m_oLocker)
            {
                const string fname = "GetParametric";

                DataAccessTraceHelper.AddDebugTrace(m_oAppConfig, m_cTracePrefix, fname);

                AParametric Param = null;

                PKCachedData oCacheData = DataAccessStatic.GetPKDataCache(m_oPKDataCache, m_iCurrentBrandID);
                // Class must not be null on the non-cache path, because its GetHashCode is called
                // there.
                if (!CreatingPKCache && oCacheData != null && Class != null && oCacheData.ParametricCacheClass.ContainsKey(Class))
                {
                   // Template cache hits are cloned against the current library and then filled
                   // for this instance.
                   Param = (AParametric)oCacheData.ParametricCacheClass[Class].Clone(DataAccessStatic.GetLibrary(this));                 
                   DataAccessStatic.FillParametricProperties(Param, this);
                       DataAccessStatic.LogPKCacheHitOrMiss(PKDLLTypes.Parametric, Class, true, Param, m_oAppConfig, CreatingPKCache, m_iCurrentBrandID, m_oPKDataCache.PKCacheUsedExclusions);
                 }
                else
                {

                    // The local parametric cache is keyed by the Class string's hash code.
                    Param = (AParametric)oParametricCache.GetData(Class.GetHashCode());
                    if (Param == null)
                    {
                        //Get the parametric
                        #region dbquery
                        string cmdString = "select * from parametrics where Class = '" + Class.Replace("'", "''") + "'";
                        using (DbCommand cmd = DBFactory.GetCommand(m_ProviderType, cmdString, pplusConn))
                        {
                            cmd.CommandType = CommandType.Text;
                            using (DbDataAdapter cmdadapter = DBFactory.GetDataAdapter(m_ProviderType, cmd))
                            {
                                DataSet oData = new DataSet();
                                cmdadapter.Fill(oData);
                                // If no parametrics row matches, Param stays null and null is
                                // returned.
                                if (oData.Tables[0].Rows.Count > 0)
                                {                                    
                                    Param =(AParametric)GetParametricClass(Class, (string)oData.Tables[0].Rows[0]["Moniker"]);

                                    // Only a clone is cached. The freshly built instance goes back
                                    // to the caller.
                                    oParametricCache.AddData(Param.Clone(), Class.GetHashCode());

                                    //log the PK information about adds
                                    if (!CreatingPKCache && oCacheData != null)
                                    {
                                        if (!CreatingPKCache)
                                        {
                                            DataAccessStatic.LogPKCacheHitOrMiss(PKDLLTypes.Parametric, Class, false, Param, m_oAppConfig, CreatingPKCache, m_iCurrentBrandID, m_oPKDataCache.PKCacheUsedExclusions);
                                        }

                                        // The template cache takes a parametric only once per
                                        // Class. An entry that already exists is never replaced.
                                        if (!oCacheData.ParametricCacheClass.ContainsKey(Class))
                                        {
                                            oCacheData.ParametricCacheClass.Add(Class, (AParametric)Param.Clone());

                                            //Log cache info                                     
                                            DataAccessStatic.LogPKCacheClassAdd(PKDLLTypes.Parametric, Class, Param, m_oAppConfig, m_iCurrentBrandID, -1);
                                        }
                                    }
                                }
                            }
                        }
                        #endregion
                    }
                    else
                    {
                        Param = (AParametric)Param.Clone(DataAccessStatic.GetLibrary(this));
                        DataAccessStatic.FillParametricProperties(Param, this);
                    }
                   }
                   DataAccessTraceHelper.EndDebugTrace(m_oAppConfig);
                   return Param;
               }
               
            
        }
        #endregion		

		#region "Backwards Compatibility Window Group + Standards Method" 

        /// <summary>
        /// Gets a new instance of the class represented by the stored byte array
        /// </summary>
        public object GetParametricClass(string Class, string monikeranddll)
        {
            return DataAccessStatic.GetParametricClass(Class, monikeranddll, this);
        }
        #endregion

        #region "Obsolete Methods" 
         //Not included in IDataAccess

        /// <summary>
        /// Gets a list of all the standard groups in the database.
        /// </summary>
        [Obsolete]
        public ArrayList GetAllGroups()
        {
            // The obsolete methods always return empty results and never touch the database.
            return new ArrayList();

        }

        /// <summary>
        /// Gets all of the standards that are associated with <PARAM name="GroupID"></PARAM> 
        /// </summary>
        [Obsolete]
        public ZALDETIA.CommonLibrary.ZALDETIAArrayList3 GetAllStandards(Guid GroupID)
        {
            StandardList sl = new StandardList();
            return sl;
        }

        //Gets a standards serialization from the database.
        [Obsolete]
        public string GetStandardSerialization(Guid StandardID)
        {
            return string.Empty;
        }        
        
        /// <summary>
        /// This routine is really obsolete, since we now allow more than one windowset/standard combo
        /// Now, we load for all windowsets up front.
        /// </summary>
        /// <param name="WindowSetID"></param>
        /// <param name="NumberWide"></param>
        /// <returns></returns>
        [Obsolete]
        public DataSet GetWindowSetStandards(int WindowSetID, int NumberWide)
        {
            return new DataSet();
        }

        #endregion

        #region "Common and WindowGroup methods"

        /// <summary>
        /// Gets the base lead time from the Common table.
        /// </summary>
        public int GetBaseLeadTime()
        {
            lock (m_oLocker)
            {
                const string fname = "GetBaseLeadTime";
                DataAccessTraceHelper.AddDebugTrace(m_oAppConfig, m_cTracePrefix, fname);

                DataSet ds;
                int leadTime = 0;

                //Get the Leadtime from Common.
                string cmdString = "select leadtime from common";
                using (DbCommand cmd = DBFactory.GetCommand(m_ProviderType, cmdString, pplusConn))
                {
                    cmd.CommandType = CommandType.Text;
                    using (DbDataAdapter cmdadapter = DBFactory.GetDataAdapter(m_ProviderType, cmd))
                    {
                        ds = new DataSet();
                        cmdadapter.Fill(ds);
                        // With no row in common, the lead time is 0. Only the first row is read.
                        if (ds.Tables[0].Rows.Count > 0)
                        {
                            leadTime = Convert.ToInt32(ds.Tables[0].Rows[0]["LeadTime"]);
                        }
                    }
                }
                DataAccessTraceHelper.EndDebugTrace(m_oAppConfig);
                return leadTime;
            }
        }

        /// <summary>
        /// This method gets the Common object for use within PPlus.
        /// </summary>
        /// <returns></returns>
        public object GetCommonClass()
        {
            return DataAccessStatic.GetCommon(this);
        }

        /// <summary>
        /// Gets the default Window GROUP, which is a collection of MirevelAttributes.
        /// </summary>
        /// <returns></returns>
        public object GetWindowGroup()
        {
            return DataAccessStatic.GetWindowGroup(this);
        }

        /// <summary>
        /// Gets the code of a business segment.
        /// </summary>
        private string GetBusinessSegmentCode(int bizSegmentID)
        {
            DataAccessTraceHelper.AddDebugTrace(m_oAppConfig, m_cTracePrefix, "GetBusinessSegmentCode");

            string bizSegmentCode = "";

            // Business segments exist only from schema PGandBSPricing. Older schemas return an empty
            // code.
            if (m_eCurrentSchemaVersion >= DBSchemaVersions.PGandBSPricing)
            {
                // If this version has an exception or something related to there not being a businesssegments table,
                // we'll just ignore it.
                try
                {
                    string qry = "select Code from businesssegments where id = " + bizSegmentID.ToString();
                    using (DbCommand cmd = DBFactory.GetCommand(m_ProviderType, qry, pplusConn))
                    {
                        cmd.CommandType = CommandType.Text;

                        using (DbDataReader rdr = cmd.ExecuteReader())
                        {
                            if (rdr.Read())
                            {
                                // When no segment matches the id, the code stays an empty string.
                                bizSegmentCode = rdr["Code"].ToString();
                            }
                        }
                    }
                }
                catch (System.Data.OleDb.OleDbException) { }
                
            }

            DataAccessTraceHelper.EndDebugTrace(m_oAppConfig);
            return bizSegmentCode;
        }

      

        public object GetWindowGroupStandardObject()
        {
            return DataAccessStatic.GetWindowGroup(this);
        }

        #endregion

        #region IDataAccess Members
        public object GetMullWindowGroupObject()
        {
            // A new, empty MullWindowGroups is returned on every call. Nothing is loaded for it.
            return new MullWindowGroups();
        }

        /// <summary>
        /// LEAVE PUBLIC FOR INTERFACE. DOES THE SAME AS GetCommonClass()
        /// </summary>
        public object GetCommonObject()
        {
            DataAccessTraceHelper.AddDebugTrace(m_oAppConfig, m_cTracePrefix, "GetCommonObject");

            // This returns the same Common object as GetCommonClass, with tracing around it.
            MIREVELCommon com = DataAccessStatic.GetCommon(this);

            DataAccessTraceHelper.EndDebugTrace(m_oAppConfig);
            return com;
        }

        #endregion

        #endregion
    }
}
