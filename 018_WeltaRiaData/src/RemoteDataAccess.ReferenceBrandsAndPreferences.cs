/*
 * Answers per-database flags, builds child data-access objects for reference brands, fills a
 * shared PK data cache across a brand and its referenced brands, applies preference lists to
 * windows and wraps, and reads a few lookup values from SQL Server. The vendor flag, the
 * nomenclature flag and the referenced brand IDs are computed on first read and then kept in
 * fields for the life of the instance. GetReferenceBrandDA creates one child RemoteDataAccess per
 * referenced brand and keeps it in m_dicBrandToDA. It copies this instance's settings and cache
 * into that child, and GeneratePKCache and LoadOverrideSettingsForReferenceBrands then walk those
 * children recursively. Most queries branch on m_eCurrentSchemaVersion: newer schemas call stored
 * procedures, and older ones run inline SQL against the tables.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Collections;

using FENMERO.ParadigmSqlRetry.SqlServer;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.User;
using WeltaRia;
using ZALDETIA.CommonLibrary.ProductGroups;
using ZALDETIA.CommonLibrary.Preferences;
using ZALDETIA.CommonLibrary.CentralizedProductFiltering;

namespace WeltaRia.Data
{
	public partial class RemoteDataAccess : IInternalDataAccess, IAppDataAccess, IDataAccess, ICloneable, IDisposable
    {
        /// <summary>
        /// Computed once per instance and cached in m_IsPKVendorDB; later calls make no database
        /// round trip. Schemas before TemplateSettings are never treated as PK vendor databases.
        /// </summary>
        public bool IsPKVendorDatabase
        {
            get
            {
                // A null value means the flag has not been computed yet. Because the field is
                // nullable, a false result is cached as well and is not queried again.
                if (m_IsPKVendorDB == null)
                {
                    if (m_eCurrentSchemaVersion < DBSchemaVersions.TemplateSettings)
                    {
                        m_IsPKVendorDB = false;
                    }
                    else
                    {
                        // Neither branch calls Open on the connection before executing, so the
                        // code relies on GetSQLConnection returning an open connection. The using
                        // block disposes it after either branch.
                        using(var oConn = GetSQLConnection())
                        {
                            // WebConfiguratorSP and later answer through a stored procedure with a bit
                            // output parameter; older schemas read the TemplateSettings row
                            // directly.
                            if (m_eCurrentSchemaVersion >= DBSchemaVersions.WebConfiguratorSP)
                            {
                                SqlCommand oSql = new SqlCommand();
                                SqlCommand oCmd = new SqlCommand("IsPKVendorDatabase", oConn);
                                oCmd.CommandType = System.Data.CommandType.StoredProcedure;

                                // The procedure gets the same setting name, 'Published', that the
                                // older branch reads from TemplateSettings.
                                SqlParameter oName =   new SqlParameter("@NAME", SqlDbType.NVarChar, 255);
                                oName.Direction = ParameterDirection.Input;
                                oName.Value = "Published";

                                SqlParameter oResult = new SqlParameter("@RESULT", SqlDbType.Bit);
                                oResult.Direction = ParameterDirection.Output;
                                
                                oCmd.Parameters.Add(oName);
                                oCmd.Parameters.Add(oResult);
                                oCmd.ExecuteNonQuery();
                                // The output value is unboxed straight to bool. If the procedure
                                // leaves @RESULT as DBNull, the cast throws and the field stays
                                // null, so the next read runs the query again.
                                m_IsPKVendorDB = (bool)oResult.Value;
                            } 
                            else 
                            {
                                var result = new SqlCommand("select [Value] from TemplateSettings where [Name] = 'Published'", oConn).ExecuteScalar();
                                // Only a value whose string form is exactly "1" counts as true. A
                                // missing row (null), "0", "True" or any other text all give
                                // false.
                                if (result!=null && result.ToString() == "1")
                                    m_IsPKVendorDB = true;
                                else
                                    m_IsPKVendorDB = false;
                            }
                        }
                    }
                }

                // Every path that does not throw has set the field by this point, so .Value here
                // does not throw InvalidOperationException.
                return m_IsPKVendorDB.Value;
            }
        }

        public bool IsNomenclatureBrand
        {
            get
            {
                // The value is computed once, for the CurrentBrandID at the time of the first
                // read. From then on this getter returns that cached answer.
                if (m_bIsNomenclatureBrand == null)
                {
                    m_bIsNomenclatureBrand = DataAccessStatic.IsNomenclatureBrand(ParadigmPlusAppConfig, CurrentBrandID);
                }
                return m_bIsNomenclatureBrand.Value;
            }
        }

        /// <summary>
        /// The flag is copied into each reference-brand child when that child is created. A later
        /// change here does not reach children that already exist.
        /// </summary>
        public bool UseRaptorDB
        {
            get
            {
                return m_bUseRaptorDB;
            }
            set
            {
                m_bUseRaptorDB = value;
            }
        }

        /// <summary>
        /// The same factory instance is passed to Initialize for every reference-brand child, so
        /// the whole brand tree shares one factory.
        /// </summary>
        public IASIClassFactory ClassFactory
        {
            get
            {
                return moClassFactory;
            }
        }
        
        /// <summary>
        /// Returns the cached child for brandID, or builds one on the first request. It either
        /// returns a non-null instance or throws ApplicationException. It does not remove entries,
        /// so one child serves each brand for the life of this instance.
        /// </summary>
        private RemoteDataAccess GetReferenceBrandDA(int brandID)
        {
            if (m_dicBrandToDA == null)
            {
                // The capacity is only a starting size taken from the number of init entries, or 0
                // when there is no list. The dictionary grows as needed.
                m_dicBrandToDA = new Dictionary<int, RemoteDataAccess>(m_oBrandInitList == null ? 0 : m_oBrandInitList.Count);
            }
            if (!m_dicBrandToDA.TryGetValue(brandID, out RemoteDataAccess oRemoteDataAccess))
            {
                BrandDataAccessInitialization oBrandDAInit = null;
                if (m_oBrandInitList != null)
                {
                    // Find returns the first entry with a matching BrandID, so any later entries
                    // with the same ID are never used.
                    oBrandDAInit = m_oBrandInitList.Find(oItem => oItem.BrandID == brandID);
                }
                // Both tests must pass: the brand needs an init entry, and the database must list
                // it as referenced. For example, if brand 7 has an init entry but
                // GetReferencedBrandIDs returns [3, 5], the call throws and no child is created.
                if (oBrandDAInit == null || !GetReferencedBrandIDs().Contains(brandID))
                {
                    throw new ApplicationException("The requested brand ID " + brandID.ToString() + " is not a valid reference brand. Ensure the reference brand is active, has been released, and is listed as a dependency of the current brand ID " + this.CurrentBrandID.ToString() + ".");
                }
                // Only these three property-bag keys are forwarded to the child, and each one only
                // when present. Any other key in m_ahPropertyBag is not passed on.
                Hashtable props = new Hashtable();
                if (m_ahPropertyBag != null && m_ahPropertyBag.ContainsKey("DesignPoint"))
                {
                    props.Add("DesignPoint", m_ahPropertyBag["DesignPoint"]);
                }
                if (m_ahPropertyBag != null && m_ahPropertyBag.ContainsKey("TabletCenterPoint"))
                {
                    props.Add("TabletCenterPoint", m_ahPropertyBag["TabletCenterPoint"]);
                }
                if (m_ahPropertyBag != null && m_ahPropertyBag.ContainsKey("WebAPI"))
                {
                    props.Add("WebAPI", m_ahPropertyBag["WebAPI"]);
                }
                // The configuration is rebuilt from this instance's m_oAppConfig for the reference
                // brand's ID, so the child's settings are keyed to its own brand.
                ParadigmPlusAppConfig appConfig = new ParadigmPlusAppConfig(m_oAppConfig, brandID);

                oRemoteDataAccess = new RemoteDataAccess();
                oRemoteDataAccess.WorkingPath = oBrandDAInit.WorkingPath;
                // Values that differ per brand come from the init entry: database strings,
                // preferences, client, PK data method and version, quote, discounts, promotions
                // and warranties. User, security, dates, brand list, user and backend type, and
                // filter rules come from this instance. m_oBrandInitList is passed on so the child
                // can build reference-brand children of its own.
                oRemoteDataAccess.Initialize(oBrandDAInit.PPDatabaseString, oBrandDAInit.Preferences,
                    oBrandDAInit.CPDatabaseString, sSecurityXML, moClassFactory, oUser, oBrandDAInit.Client, ppl, 
                    oBrandDAInit.PKDataMethod, appConfig, oBrandDAInit.PKVersion, props, dtEffectiveDate, m_dtMarkupDate, m_bEnableTranslator,
                    oBrandDAInit.Quote, m_lBrands, oBrandDAInit.BrandID, m_eUserType, m_eBackendType, m_oAppConfig.PKCustomSetupChargeName, null, null,
                    oBrandDAInit.Discounts, oBrandDAInit.Promotions, oBrandDAInit.AppliedPromotions, oBrandDAInit.Warranties, m_oProductGroupHelper.CompareDate,
                    m_oBrandInitList, CentralizedProductFilterRules, m_eWebContext);
                // These are set after Initialize. Most paths are inherited from this instance,
                // while WorkingPath, PKPath, PKMDBPath and ConfiguratorImagesPath come from the
                // brand's init entry.
                oRemoteDataAccess.DebugMode = DebugMode;
                oRemoteDataAccess.OperatingPath = OperatingPath;
                oRemoteDataAccess.AppDomainPrivatePath = AppDomainPrivatePath;
                // The child gets whatever object m_oPKDataCache holds at creation time, so parent
                // and child add to the same cache object.
                oRemoteDataAccess.PKDataCache = this.m_oPKDataCache;
                oRemoteDataAccess.PricingVersion = this.PricingVersion;
                oRemoteDataAccess.AppPath = AppPath;
                oRemoteDataAccess.AppMDBPath = AppMDBPath;
                oRemoteDataAccess.AppImagesPath = AppImagesPath;
                oRemoteDataAccess.ConfiguratorPath = ConfiguratorPath;
                oRemoteDataAccess.PKPath = oBrandDAInit.PKPath;
                oRemoteDataAccess.PKMDBPath = oBrandDAInit.PKMDBPath;
                oRemoteDataAccess.InSunRoomConfigurator = InSunRoomConfigurator;
                oRemoteDataAccess.DLLList = this.DLLList;
                oRemoteDataAccess.UseRaptorDB = this.UseRaptorDB;
                oRemoteDataAccess.ConfiguratorImagesPath = oBrandDAInit.ConfiguratorImagesPath;

                // The child is stored only after it is fully set up. If Initialize or any setter
                // throws, nothing is cached and the next call tries again.
                m_dicBrandToDA.Add(brandID, oRemoteDataAccess);

            }
            return oRemoteDataAccess;
        }

        /// <summary>
        /// Runs only over children that GetReferenceBrandDA has already created. Brands never
        /// requested so far are not touched.
        /// </summary>
        private void LoadOverrideSettingsForReferenceBrands()
        {
            if (m_dicBrandToDA == null)
            {
                return;
            }
            foreach (RemoteDataAccess oRefBrandDA in m_dicBrandToDA.Values)
            {
                // A child whose loaded brand ID already equals this instance's is skipped, and so
                // is its subtree.
                if (oRefBrandDA.m_oAppConfig.LoadedBrandID != this.m_oAppConfig.LoadedBrandID)
                {
                    // Copies this instance's freshly loaded configuration into the child, then
                    // recurses so the child pushes it further down to its own children.
                    oRefBrandDA.m_oAppConfig.CopyAndAddReferenceBrand(this.m_oAppConfig, oRefBrandDA.CurrentBrandID);
                    oRefBrandDA.LoadOverrideSettingsForReferenceBrands();
                }
            }
        }
        /// <summary>
        /// Under the instance lock, the file is loaded only when the loaded brand differs from
        /// CurrentBrandID, so repeated calls for the same brand do nothing.
        /// </summary>
        public void LoadBrandConfigurationFile()
        {
            lock (m_sLocker)
            {
                if (m_oAppConfig.LoadedBrandID != CurrentBrandID)
                {
                    m_oAppConfig.LoadConfigurationFile(CurrentBrandID);
                    // This must follow LoadConfigurationFile, because the children copy from this
                    // instance's newly loaded configuration.
                    LoadOverrideSettingsForReferenceBrands();
                }
            }
        }

        /// <summary>
        /// Loaded once and cached. The result is never null: schemas before WrapperPKFramework, or a query
        /// with no rows, give an empty list, so callers can call Contains and foreach without a
        /// null check.
        /// </summary>
        public List<int> GetReferencedBrandIDs()
        {
            if (m_oReferencedBrandIDs == null)
            {
                if (m_eCurrentSchemaVersion >= DBSchemaVersions.WrapperPKFramework)
                {
                    using (SqlConnection oConn = GetSQLConnection())
                    {
                        SqlCommand oCmd = new SqlCommand("GetReferencedBrandIDs", oConn);
                        oCmd.CommandType = System.Data.CommandType.StoredProcedure;
                        using (var rdr = oCmd.ExecuteReader())
                        {
                            // The list is created only when the reader has rows. Otherwise the
                            // field stays null and the check below turns it into an empty list.
                            if (rdr.HasRows)
                            {
                                m_oReferencedBrandIDs = new List<int>();
                                while (rdr.Read())
                                {
                                    // Reads the first column of each row as a non-null int. IDs
                                    // appear in the order the procedure returns them, and
                                    // duplicates are kept.
                                    m_oReferencedBrandIDs.Add(rdr.GetInt32(0));
                                }
                            }
                        }
                    }
                }
                // Covers both schemas older than WrapperPKFramework and a query that returned no
                // rows.
                if (m_oReferencedBrandIDs == null)
                {
                    m_oReferencedBrandIDs = new List<int>(0);
                }
            }
            return m_oReferencedBrandIDs;
        }

        /// <summary>
        /// Loads every PK DLL for this brand into cache, then recurses into referenced brands.
        /// alreadyCached stops revisits: if brand 1 references 2 and 2 references 1, the call for 1
        /// records 1, visits 2, records 2, sees 1 already listed and stops. Types in exclusions are
        /// skipped, and each DLL's exception is logged with WritePKCacheError without stopping the
        /// loop.
        /// </summary>
        public void GeneratePKCache(PKDataCache cache, List<PKDLLTypes> exclusions, PKDLLInfoByVersionList dllList, List<int> alreadyCached)
        {
            // The cache and the CreatingPKCache flag are set for the duration of the loop and
            // cleared again after it, before any recursion.
            this.PKDataCache = cache;
            CreatingPKCache = true;

            foreach (PKDLLInfoByVersion drDLLInfo in dllList.GetBrandSpecificPKDLLInfo(this.CurrentBrandID))
            {
                if (!exclusions.Contains(drDLLInfo.PKDLLType))
                {
                    switch (drDLLInfo.PKDLLType)
                    {
                        case PKDLLTypes.GrilleApp:
                            try
                            {
                                // When GrilleAppLimit is 0, every grille app is loaded. When the
                                // limit is nonzero, only IDs that already have an entry in this
                                // brand's cache are reloaded.
                                if (cache.GrilleAppLimit == 0 || cache.BrandCache[drDLLInfo.BrandID].GrilleAppCacheClass.ContainsKey(drDLLInfo.ID))
                                {
                                    var grilleApp = (AGrilleApp)GetGrilleApp(drDLLInfo.ID, -1, -1);
                                    // Passes -1 when the ID is already cached, otherwise the
                                    // current MRU number from m_oPKDataCache. For example, with
                                    // the limit at 0 and ID 12 not yet cached, the entry gets
                                    // CurrentGrilleAppMRUNumber.
                                    var mru = cache.BrandCache[drDLLInfo.BrandID].GrilleAppCacheClass.ContainsKey(drDLLInfo.ID) ? -1 : m_oPKDataCache.CurrentGrilleAppMRUNumber;
                                    cache.BrandCache.AddGrilleAppClass(drDLLInfo.BrandID, drDLLInfo.ID, mru, grilleApp);
                                    // The MRU number written to the log is read back from the
                                    // cache after the add, so it shows what AddGrilleAppClass
                                    // stored.
                                    DataAccessStatic.LogPKCacheClassAdd(drDLLInfo.PKDLLType, drDLLInfo.ID.ToString(), grilleApp, this.m_oAppConfig, m_iCurrentBrandID, cache.BrandCache[drDLLInfo.BrandID].GrilleAppCacheClass[drDLLInfo.ID].MRUNumber);
                                }
                            }
                            catch (Exception ex)
                            {
                                DataAccessStatic.WritePKCacheError(drDLLInfo, ex, this.m_oAppConfig);
                            }
                            break;
                        case PKDLLTypes.GrillePattern:
                            try
                            {
                                // Grille patterns use the same limit and MRU rule as grille apps,
                                // with their own limit and counter.
                                if (cache.GrillePatternLimit == 0 || cache.BrandCache[drDLLInfo.BrandID].GrillePatternCacheClass.ContainsKey(drDLLInfo.ID))
                                {
                                    var grillePattern = (AGrillePattern)GetGrillePattern(drDLLInfo.ID, -1, -1);
                                    var mru = cache.BrandCache[drDLLInfo.BrandID].GrillePatternCacheClass.ContainsKey(drDLLInfo.ID) ? -1 : m_oPKDataCache.CurrentGrillePatternMRUNumber;
                                    cache.BrandCache.AddGrillePatternClass(drDLLInfo.BrandID, drDLLInfo.ID, mru, grillePattern);
                                    DataAccessStatic.LogPKCacheClassAdd(drDLLInfo.PKDLLType, drDLLInfo.ID.ToString(), grillePattern, this.m_oAppConfig, m_iCurrentBrandID, cache.BrandCache[drDLLInfo.BrandID].GrillePatternCacheClass[drDLLInfo.ID].MRUNumber);
                                }
                            }
                            catch (Exception ex)
                            {
                                DataAccessStatic.WritePKCacheError(drDLLInfo, ex, this.m_oAppConfig);
                            }
                            break;
                        case PKDLLTypes.Window:
                            try
                            {
                                // Windows follow the same limit rule; only the MRU argument is
                                // chosen in the branches below.
                                if (cache.WindowLimit == 0 || cache.BrandCache[drDLLInfo.BrandID].WindowCacheClass.ContainsKey(drDLLInfo.ID))
                                {
                                    //Window objects cannot be used as-is in cache. Subsequent calls to GetWindow on the same window object return the same object.
                                    //If you make changes to that window object and then get it from cache again, then the changes are still there..forever (until that window DLL is recompiled)
                                    //We have to clone this window so that modifications to it to not affect the copy that is stored on the cache
                                    //We can’t clone every time we get a window from the cache because that would have a negative affect on performance
                                    //(cloning is expensive because it goes though reflection) so we only clone the window when adding it to the cache.
                                    if (cache.BrandCache[drDLLInfo.BrandID].WindowCacheClass.ContainsKey(drDLLInfo.ID))
                                    {
                                        // An existing entry is replaced with a new clone and MRU
                                        // -1.
                                        cache.BrandCache.AddWindowClass(drDLLInfo.BrandID, drDLLInfo.ID, -1, (AWindow)((AWindow)GetWindow(drDLLInfo.ID)).Clone());
                                    }
                                    else
                                    {
                                        // A new entry takes the current window MRU number.
                                        cache.BrandCache.AddWindowClass(drDLLInfo.BrandID, drDLLInfo.ID, m_oPKDataCache.CurrentWindowMRUNumber, (AWindow)((AWindow)GetWindow(drDLLInfo.ID)).Clone());
                                    }
                                    DataAccessStatic.LogPKCacheClassAdd(drDLLInfo.PKDLLType, drDLLInfo.ID.ToString(), cache.BrandCache[drDLLInfo.BrandID].WindowCacheClass[drDLLInfo.ID].Window, this.m_oAppConfig, m_iCurrentBrandID, cache.BrandCache[drDLLInfo.BrandID].WindowCacheClass[drDLLInfo.ID].MRUNumber);
                                }
                            }
                            catch (Exception ex)
                            {
                                DataAccessStatic.WritePKCacheError(drDLLInfo, ex, this.m_oAppConfig);
                            }
                            break;
                        case PKDLLTypes.Windowset:
                            try
                            {
                                // Window sets have no limit check, so every one that is not
                                // excluded is loaded, and it is logged with MRU -1.
                                cache.BrandCache.AddWindowsetClass(drDLLInfo.BrandID, drDLLInfo.ID, (AWindowset)this.GetWindowSet(drDLLInfo.ID, false));
                                DataAccessStatic.LogPKCacheClassAdd(drDLLInfo.PKDLLType, drDLLInfo.ID.ToString(), cache.BrandCache[drDLLInfo.BrandID].WindowSetCacheClass[drDLLInfo.ID], this.m_oAppConfig, m_iCurrentBrandID, -1);
                            }
                            catch (Exception ex)
                            {
                                DataAccessStatic.WritePKCacheError(drDLLInfo, ex, this.m_oAppConfig);
                            }
                            break;
                        case PKDLLTypes.Wrap:
                            try
                            {
                                // Only the WrappingDLL of the loaded mull window group is stored
                                // in the cache, not the group itself. There is no limit check here
                                // either.
                                cache.BrandCache.AddWrappingClass(drDLLInfo.BrandID, drDLLInfo.ID, ((AMullWindowGroup)this.GetMullWindowGroup(drDLLInfo.ID, -1, -1)).WrappingDLL);
                                DataAccessStatic.LogPKCacheClassAdd(drDLLInfo.PKDLLType, drDLLInfo.ID.ToString(), cache.BrandCache[drDLLInfo.BrandID].WrappingCacheClass[drDLLInfo.ID], this.m_oAppConfig, m_iCurrentBrandID, -1);
                            }
                            catch (Exception ex)
                            {
                                DataAccessStatic.WritePKCacheError(drDLLInfo, ex, this.m_oAppConfig);
                            }
                            break;
                        case PKDLLTypes.PKLibrary:
                            try
                            {
                                // The same limit rule applies, but the MRU choice is the reverse
                                // of the other types: mru stays -1 when the ID has no entry and
                                // takes CurrentPKLibraryMRUNumber when it has one.
                                if (cache.PKLibraryLimit == 0 || cache.BrandCache[drDLLInfo.BrandID].PKLibraryCacheClass.ContainsKey(drDLLInfo.ID))
                                {
                                    var mru = -1;
                                    if (cache.BrandCache[drDLLInfo.BrandID].PKLibraryCacheClass.ContainsKey(drDLLInfo.ID))
                                    {
                                        mru = m_oPKDataCache.CurrentPKLibraryMRUNumber;
                                    }
                                    // Reloads each class name already registered under this
                                    // library ID, so a library is refreshed per class name found
                                    // in the cache rather than as a whole.
                                    foreach (string key in cache.BrandCache[drDLLInfo.BrandID].PKLibraryCacheClass[drDLLInfo.ID].Keys)
                                    {
                                        var PK_Library = (AVSAPKLibrary)GetPKLibrary(drDLLInfo.ID, cache.BrandCache[drDLLInfo.BrandID].PKLibraryCacheClass[drDLLInfo.ID][key].ClassName);
                                        cache.BrandCache.AddPKLibraryClass(drDLLInfo.BrandID, drDLLInfo.ID, cache.BrandCache[drDLLInfo.BrandID].PKLibraryCacheClass[drDLLInfo.ID][key].ClassName, mru, PK_Library);
                                        DataAccessStatic.LogPKCacheClassAdd(drDLLInfo.PKDLLType, drDLLInfo.ID.ToString(), PK_Library, this.m_oAppConfig, m_iCurrentBrandID, cache.BrandCache[drDLLInfo.BrandID].PKLibraryCacheClass[drDLLInfo.ID][key].MRUNumber);
                                    }
                                }
                            }
                            catch (Exception ex)
                            {
                                DataAccessStatic.WritePKCacheError(drDLLInfo, ex, this.m_oAppConfig);
                            }
                            break;
                    }
                }
            }
            // Reset before recursing, so each child runs GeneratePKCache with its own flag and
            // cache settings.
            CreatingPKCache = false;
            this.PKDataCache = null;
            // This brand is recorded before its references are visited; that is what stops cycles
            // back to it.
            alreadyCached.Add(this.CurrentBrandID);
            foreach (int nextBrandID in GetReferencedBrandIDs())
            {
                if (!alreadyCached.Contains(nextBrandID))
                {
                    // GetReferenceBrandDA throws for a referenced brand without an init entry.
                    // That exception is not caught here, so it ends the remaining recursion and
                    // leaves GeneratePKCache.
                    RemoteDataAccess oRemoteDataAccess = GetReferenceBrandDA(nextBrandID);
                    if (oRemoteDataAccess != null)
                    {
                        oRemoteDataAccess.GeneratePKCache(cache, exclusions, dllList, alreadyCached);
                    }
                }
            }
        }

        /// <summary>
        /// Opens a connection on every call. Each ApplyWindowAndGrillePreference overload calls
        /// this, so every apply makes a database round trip.
        /// </summary>
        public int GetGrilleQuestionGroupOrder()
        {
            using (SqlConnection sqlConn = GetSQLConnection())
            {
                return DataAccessStatic.GetGrilleQuestionGroupOrder(sqlConn, true, m_eCurrentSchemaVersion);
            }
        }

        /// <summary>
        /// The three overloads forward to the same static helper. C# picks one by the compile-time
        /// type of the argument: AWindow, AWindowGroup, or object for anything else. The lock is
        /// held during both the group-order query and the apply.
        /// </summary>
        public void ApplyWindowAndGrillePreference(object windowOrWindowGroup, ref int WindowPrefsUsed, ref int GrillePrefsUsed, Boolean setPreferenceForStacking)
        {
            lock (m_sLocker)
            {
                DataAccessStatic.ApplyWindowAndGrillePreference(this.preferences,
                                                                windowOrWindowGroup,
                                                                ref WindowPrefsUsed,
                                                                ref GrillePrefsUsed,
                                                                this.UserType,
                                                                this.GetGrilleQuestionGroupOrder(),
                                                                true,
                                                                setPreferenceForStacking);
            }
        }

        public void ApplyWindowAndGrillePreference(AWindow oWindow, ref int WindowPrefsUsed, ref int GrillePrefsUsed, Boolean setPreferenceForStacking)
        {
            lock (m_sLocker)
            {
                DataAccessStatic.ApplyWindowAndGrillePreference(this.preferences, oWindow, ref WindowPrefsUsed, ref GrillePrefsUsed, this.UserType, this.GetGrilleQuestionGroupOrder(), true, setPreferenceForStacking);
            }
        }

        public void ApplyWindowAndGrillePreference(AWindowGroup windowGroup, ref int WindowPrefsUsed, ref int GrillePrefsUsed, Boolean setPreferenceForStacking)
        {
            lock (m_sLocker)
            {
                DataAccessStatic.ApplyWindowAndGrillePreference(this.preferences,
                                                                windowGroup,
                                                                ref WindowPrefsUsed,
                                                                ref GrillePrefsUsed,
                                                                this.UserType,
                                                                this.GetGrilleQuestionGroupOrder(),
                                                                true,
                                                                setPreferenceForStacking);
            }
        }

        /// <summary>
        /// Applies validated preferences to the window
        /// </summary>
        /// <param name="windowOrWindowGroup"></param>
        public void ApplyPreferences(object windowOrWindowGroup)
        {
            // The helper's count is kept in a local variable and discarded; callers who need it
            // use the overload with a ref parameter.
            int noLongerInEffect = 0;
            lock (m_sLocker)
            {
                DataAccessStatic.ApplyPreferencesHelper(this.preferences, windowOrWindowGroup, ref noLongerInEffect, int.MinValue, int.MaxValue, false);
            }
        }

        /// <summary>
        /// Applies validated preferences to the window and count how many preferences are in use at window level
        /// </summary>
        /// <param name="windowOrWindowGroup"></param>
        /// <param name="WindowPrefsUsed"></param>
        public void ApplyPreferences(object windowOrWindowGroup, ref int WindowPrefsUsed)
        {
            lock (m_sLocker)
            {
                // The count comes back through the ref parameter, so the caller's starting value,
                // which the helper receives by ref, is what it updates.
                DataAccessStatic.ApplyPreferencesHelper(this.preferences, windowOrWindowGroup, ref WindowPrefsUsed, int.MinValue, int.MaxValue, false);
            }
        }

        /// <summary>
        /// Applies validated preferences to the mull window group
        /// </summary>
        /// <param name="Wrap"></param>
        public void ApplyWrapPreferences(object Wrap)
        {
            // Starts the count at 0 and discards it after delegating to the counting overload.
            int WrapPrefsUsed = 0;
            this.ApplyWrapPreferences(Wrap, ref WrapPrefsUsed);
        }

        /// <summary>
        /// Applies validated preferences to the mull window group and count how many preferences are in use at mull window group level
        /// </summary>
        /// <param name="Wrap"></param>
        /// <param name="WrapPrefsUsed"></param>
        public void ApplyWrapPreferences(object Wrap, ref int WrapPrefsUsed)
        {
          
            lock (m_sLocker)
            {
                // Wrap is cast to AMullWindowGroup inside the lock, so any other non-null type
                // throws InvalidCastException before the helper runs.
                DataAccessStatic.ApplyWrapPreferences(preferences, (AMullWindowGroup)Wrap, ref WrapPrefsUsed);
            }
        }

        public clsPreferencesList GetPreferences(List<int> Brands)
        {
            // Selects the preferences for the given brand IDs from the list this instance
            // currently holds.
            return preferences.GetByBrandID(Brands, true);
        }

        public void UpdatePreference(int BrandID, string GroupBackendName, string GroupName, string HeaderName, string QuestionName, string AnswerName, string AnswerValue)
        {
            // Works on the list this instance holds at the time of the call; a later
            // SetPreferences replaces that list.
            DataAccessStatic.UpdatePreference(this.preferences, BrandID, GroupBackendName, GroupName, HeaderName, QuestionName, AnswerName, AnswerValue);
        }

        public void GetPreferenceLookupDictionary(out IDictionary<string, clsPreferences> DimensionPreferences, out IDictionary<string, clsPreferences> NonDimensionPreferences)
        {
            AttributeDisplayData.GetPreferenceLookupDictionary(preferences, out DimensionPreferences, out NonDimensionPreferences, null);
        }

        public void SetPreferences(clsPreferencesList NewPreferences)
        {
            // Replaces the reference only. Reference-brand children already created keep the
            // preferences they got from their init entries.
            this.preferences = NewPreferences;
        }

        public PreferenceGroup GetAttributesForPKTesting()
        {
            // The delegate receives its connection from m_Retry and passes this instance along to
            // the static helper.
            return m_Retry.ExecuteWithRetry<PreferenceGroup>((SqlConnection DBConnection_Param) =>
            {
                return DataAccessStatic.GetAttributesForPKTesting(DBConnection_Param, this);
            });
        }

        public string GetWindowsetStandardGroupName(Guid GroupID)
        {
            // Stays an empty string when the query returns no row.
            string GroupName = "";
            SqlCommand sqlCommand;
            object command_result;

            SqlConnection sqlConn = GetSQLConnection();
            try
            {
                if(this.m_eCurrentSchemaVersion >= DBSchemaVersions.WebConfiguratorSP)
                {
                    sqlCommand = new SqlCommand("GetWindowsetStandardGroupName", sqlConn);
                    sqlCommand.CommandType = CommandType.StoredProcedure;
                    SqlParameter pGroupID = new SqlParameter("@GroupID", SqlDbType.UniqueIdentifier);
                    pGroupID.Value = GroupID;
                    sqlCommand.Parameters.Add(pGroupID);
                }
                else
                {
                    // Older schemas query the table directly, with the Guid written in its default
                    // hyphenated ToString form.
                    sqlCommand = new SqlCommand("select groupname from WindowSetStandardGroup where GroupID = '" + GroupID.ToString() + "'", sqlConn);
                    sqlCommand.CommandType = CommandType.Text;
                }

                command_result = sqlCommand.ExecuteScalar();
                if(command_result != null)
                {
                    // A non-null result is cast straight to string, so the column must be a
                    // character type.
                    GroupName = (string)command_result;
                }
            }
            finally
            {
                // The connection is disposed in finally, so it is released even when the command
                // throws, and the exception still reaches the caller.
                if(sqlConn != null) sqlConn.Dispose();
            }

            return GroupName;
        }

        public int GetPKLibraryID(string Name)
        {
            SqlCommand oCmd;
            // Stays 0 when no row matches the name.
            int iResult = 0;
            SqlConnection oConn = GetSQLConnection();
            try
            {
                if (this.m_eCurrentSchemaVersion >= DBSchemaVersions.WebConfiguratorSP)
                {
                    oCmd = new SqlCommand("GetPKLibraryID", oConn);
                    oCmd.CommandType = System.Data.CommandType.StoredProcedure;
                    SqlParameter oPKLibraryName = new SqlParameter("@GroupName", SqlDbType.NVarChar, 64);
                    oPKLibraryName.Value = Name;
                    oCmd.Parameters.Add(oPKLibraryName);
                }
                else
                {
                    oCmd = new SqlCommand("select ID from PKlibrary where name = @Name", oConn);
                    oCmd.CommandType = System.Data.CommandType.Text;
                    SqlParameter oPKLibraryName = new SqlParameter("@Name", SqlDbType.NVarChar, 64);
                    // Only this inline branch maps a null Name to an empty string; the
                    // stored-procedure branch sends Name as given, under the parameter name
                    // @GroupName.
                    oPKLibraryName.Value = Name ?? "";
                    oCmd.Parameters.Add(oPKLibraryName);
                }
                var result = oCmd.ExecuteScalar();
                if (result != null)
                {
                    // Unboxing with (int) needs the column to be an int, not a bigint or decimal.
                    iResult = (int)result;
                }
            }
            finally
            {
                if (oConn != null)
                {
                    oConn.Dispose();
                }
            }
            return iResult;
        }

        public object GetWindowSetStandardGroup(Guid gGroupID)
        {
            // The lock is held for the whole query. The result object always comes back with
            // GroupID set, whatever the query does.
            lock (m_sLocker)
            {
                SqlCommand sqlCommand;
                SqlDataReader sqlReader;

                StandardGroupQuestions result = new StandardGroupQuestions();
                result.GroupID = gGroupID;

                SqlConnection sqlConn = GetSQLConnection();
                try
                {
                    if (this.m_eCurrentSchemaVersion >= DBSchemaVersions.WebConfiguratorSP)
                    {
                        sqlCommand = new SqlCommand("GetWindowSetStandardGroup", sqlConn);
                        sqlCommand.CommandType = CommandType.StoredProcedure;
                        SqlParameter pGroupID = new SqlParameter("@GroupID", SqlDbType.UniqueIdentifier);
                        pGroupID.Value = gGroupID;
                        sqlCommand.Parameters.Add(pGroupID);
                    }
                    else
                    {
                        sqlCommand = new SqlCommand("select DimensionID from WindowSetStandardGroupToDimension where groupid = '" + gGroupID.ToString() + "'", sqlConn);
                        sqlCommand.CommandType = CommandType.Text;
                    }

                    // CloseConnection closes the connection when the reader is disposed; the
                    // finally block still disposes it afterwards.
                    using (sqlReader = sqlCommand.ExecuteReader(CommandBehavior.CloseConnection))
                    {
                        while (sqlReader.Read())
                        {
                            // Both branches must return a column named DimensionID, and each value
                            // is added as the object the reader returns.
                            result.Dimensions.Add(sqlReader["DimensionID"]);
                        }
                    }
                }
                catch { }
                finally
                {
                    if (sqlConn != null) sqlConn.Dispose();
                }

                return result;
            }
        }
    }
}
