/*
 * Provides data access against a local SQL CE or SQLite product database, with every query running
 * on the shared connection pplusConn and the provider chosen by m_ProviderType. Reference brands
 * are handled by child LocalDataAccess instances: GetReferenceBrandDA builds each one on first use
 * from its entry in m_oBrandInitList plus this instance's settings, and caches it per brand ID in
 * m_dicBrandToDA. GeneratePKCache and LoadOverrideSettingsForReferenceBrands walk that tree of
 * brands, and Dispose disposes the children in turn. Most query and preference methods hold
 * m_oLocker, because the connection, preferences and caches are shared between threads.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Data.SqlClient;
using System.Data.SqlServerCe;
using System.Data.SQLite;
using System.IO;
using System.Runtime.Caching;
using System.Security.Principal;
using System.Text;
using System.Xml.Serialization;
using Microsoft.Win32;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Preferences;
using ZALDETIA.CommonLibrary.Security;
using WeltaRia;
using WeltaRia.Data;

namespace WeltaRia.Data
{
    /// <summary>
    /// Data access against the local product database (SQL CE or SQLite) used by the
    /// configurator, including the data access of referenced brands.
    /// </summary>
	public partial class LocalDataAccess : IInternalDataAccess, IAppDataAccess, IDataAccess, ICloneable, IDisposable
	{
        /// <summary>
        /// Clean up class variables when disposing. Derived classes should
        /// lock this object when cleaning up so that they can inherit from
        /// us an avoid deadlock.
        /// </summary>
        protected virtual void Dispose(bool disposing)
        {
            // Cleanup only happens when disposing is true; a call with false releases nothing.
            if (disposing)
            {
                // Holding m_oLocker makes disposal wait for any locked query or preference call
                // that is still running on another thread.
                lock (m_oLocker)
                {
                    // disposable things
                    m_oPKDataCache = null;
                    // The PK data cache is only dropped here, not disposed; GetReferenceBrandDA
                    // passes the same reference to each reference brand.
                    m_oQuote = null;
                    // The two attribute tables are disposed, but their fields keep their
                    // references, unlike the translator below.
                    if (m_oAttributeTableThreeAttrKey != null)
                    {
                        m_oAttributeTableThreeAttrKey.Dispose();
                    }

                    if (m_oAttributeTableTwoAttrKey != null)
                    {
                        m_oAttributeTableTwoAttrKey.Dispose();
                    }

                    if (m_oTranslator != null)
                    {
                        m_oTranslator.Dispose();
                        m_oTranslator = null;
                    }

                    // Cleanup ProductGroups (in addition to the ones below)
                    if (this.m_ProductGroups != null)
                    {
                        // Clearing the list before dropping the reference also empties it for any
                        // other holder of the same list instance.
                        this.m_ProductGroups.Clear();
                        this.m_ProductGroups = null;
                        // The by-name lookup is cleared only inside this branch, so it stays set
                        // when m_ProductGroups was already null.
                        this.m_ProductGroupsByName = null;
                    }

                    // The trace opened here is closed by EndDebugTrace at the end of the lock
                    // block, after the reference brands are disposed.
                    DataAccessTraceHelper.AddDebugTrace(m_oAppConfig, m_cTracePrefix, "Dispose");
                    // Both general caches are disposed and their fields cleared.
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

                    // The window, limit, call-size, offset, mull, wrap and window-set caches below
                    // are disposed, but their fields are left set.
                    if (m_TemplatedWindowCache != null)
                    {
                        m_TemplatedWindowCache.Dispose();
                    }

                    if (m_LimValCache != null)
                    {
                        m_LimValCache.Dispose();
                    }

                    if (m_CallSizeCache != null)
                    {
                        m_CallSizeCache.Dispose();
                    }

                    if (m_WindowsetCallSizeCache != null)
                    {
                        m_WindowsetCallSizeCache.Dispose();
                    }

                    if (m_ExtraCallSizeCache != null)
                    {
                        m_ExtraCallSizeCache.Dispose();
                    }

                    if (m_OffsetCache != null)
                    {
                        m_OffsetCache.Dispose();
                    }

                    if (m_VMullCache != null)
                    {
                        m_VMullCache.Dispose();
                    }

                    if (m_HMullCache != null)
                    {
                        m_HMullCache.Dispose();
                    }

                    if (m_WrapQACache != null)
                    {
                        m_WrapQACache.Dispose();
                    }

                    if (m_WindowSetCache != null)
                    {
                        m_WindowSetCache.Dispose();
                    }

                    if (libraryobject != null)
                    {
                        libraryobject.Dispose();
                        libraryobject = null;
                    }

                    // This is the connection that every query method in this class uses, so
                    // Dispose must come after the last query.
                    if (pplusConn != null)
                    {
                        pplusConn.Dispose();
                        pplusConn = null;
                    }

                    // Possibly unmanaged objects
                    if (moClassFactory != null)
                    {
                        // The class factory is only dropped; the same instance was passed to each
                        // reference brand's Initialize.
                        moClassFactory = null;
                    }

                    if (m_dicBrandToDA != null)
                    {
                        // Each child built by GetReferenceBrandDA is a LocalDataAccess, so the
                        // cast holds. Its Dispose runs this same code and disposes its own
                        // reference brands in turn.
                        foreach (IAppDataAccess oReferenceDA in m_dicBrandToDA.Values)
                        {
                            ((IDisposable)oReferenceDA).Dispose();
                        }

                        // With the field cleared, a later GetReferenceBrandDA call would start a
                        // new dictionary.
                        m_dicBrandToDA = null;
                    }
                    DataAccessTraceHelper.EndDebugTrace(m_oAppConfig);
                }
            }
        }

	    /// <summary>
	    /// Get database password for SQL CE OR SQL Lite database.
	    /// </summary>
        /// <param name="dbPath">Database file path.</param>
        /// <returns>Database password for SQL CE OR SQL Lite database</returns>
        private string GetLocalDBPassword(string dbPath)
        {
            // The provider decides where the password comes from. SQL CE gets a fixed constant,
            // and SQLite reads it from a file in the database folder.
            switch (m_ProviderType)
            {
                case DataProviderType.SQLCE:
                    return "SQLCE_PASSWORD_PLACEHOLDER";
                case DataProviderType.SQLite:
                    return GetLocalDBPasswordForSQLLite(dbPath);
            }
            // Any other provider type gets null.
            return null;
        }

        /// <summary>
        /// Get database password for SQL Lite database.
        /// </summary>
        /// <param name="dbPath">Database file path.</param>
        /// <returns>Database password for SQL Lite database.</returns>
        private string GetLocalDBPasswordForSQLLite(string dbPath)
        {
            // When PKInfo.dat is absent, the result is the empty string and not null.
            string dbPassword = String.Empty;

            // dbPath is treated as a folder, and PKInfo.dat is looked up directly inside it.
            if (File.Exists(dbPath + "\\" + "PKInfo.dat"))
            {
                // The stored key bytes are read as UTF-8 text and passed through
                // XOREncryptorDecryptor. The result is the key used to decrypt the file.
                string sConnectionKey = Encoding.UTF8.GetString(m_btPKDatKey);
                sConnectionKey = XOREncryptorDecryptor.EncryptDecrypt(sConnectionKey);
                // Decrypt takes the file path, and its result is the password itself.
                dbPassword = (new Encryption(sConnectionKey)).Decrypt(dbPath + "\\" + "PKInfo.dat");
            }

            return dbPassword;
        }

		/// <summary>
		/// Returns the data access for a reference brand, creating it on first request and caching
		/// it per brand ID. It throws ApplicationException when the brand has no entry in
		/// m_oBrandInitList or is not listed in BrandDependencies. The child takes its database
		/// strings, preferences, PK paths, quote and pricing data from its initialization entry. It
		/// takes the class factory, user, dates, translator flag and application paths from this
		/// instance.
		/// </summary>
		private IAppDataAccess GetReferenceBrandDA(int brandID)
		{
			if (m_dicBrandToDA == null)
			{
				// The dictionary is presized to the number of initialization entries, or 0 when
				// there is no list.
				m_dicBrandToDA = new Dictionary<int, IAppDataAccess>(m_oBrandInitList == null ? 0 : m_oBrandInitList.Count);
			}

			IAppDataAccess oReferenceBrandDA;
			if (!m_dicBrandToDA.TryGetValue(brandID, out oReferenceBrandDA))
			{
				BrandDataAccessInitialization oInitInfo = null;
				if (m_oBrandInitList != null)
				{
					// Find returns the first entry whose BrandID matches; any later duplicate is
					// ignored.
					oInitInfo = m_oBrandInitList.Find(oItem => oItem.BrandID == brandID);
				}

				bool bError = (oInitInfo == null);
				if (!bError)
				{       // Make sure it is in the Brand Dependencies table
					// GetReferencedBrandIDs caches its list after the first call, so this check
					// does not query again on later requests.
					bError = !GetReferencedBrandIDs().Contains(brandID);
				}

				if (bError)
				{
					throw new ApplicationException("The requested brand ID " + brandID + " is not a valid reference brand. Ensure the reference brand is active, has been released, and is listed as a dependency of the current brand ID " + CurrentBrandID + ".");
				}

				// Only the DesignPoint, TabletCenterPoint and WebAPI keys are copied from this
				// instance's property bag. Every other key is left out of the child's bag.
				Hashtable ahPropertyBag = new Hashtable();
				if (m_ahPropertyBag != null)
				{
					if (m_ahPropertyBag.ContainsKey("DesignPoint"))
					{
						ahPropertyBag.Add("DesignPoint", m_ahPropertyBag["DesignPoint"]);
					}
				}
				if (m_ahPropertyBag != null)
				{
					if (m_ahPropertyBag.ContainsKey("TabletCenterPoint"))
					{
						ahPropertyBag.Add("TabletCenterPoint", m_ahPropertyBag["TabletCenterPoint"]);
					}
				}
				// Make sure reference dependencies also have the WebAPI indicator
				if (m_ahPropertyBag != null)
				{
					if (m_ahPropertyBag.ContainsKey("WebAPI"))
					{
						ahPropertyBag.Add("WebAPI", m_ahPropertyBag["WebAPI"]);
					}
				}

				// A separate configuration object is built for the reference brand from this
				// configuration and the brand ID.
				ParadigmPlusAppConfig localAppConfig = new ParadigmPlusAppConfig(m_oAppConfig, brandID);
				LocalDataAccess oReferenceBrandLocalDA = this.ConstructDataAccess();
				oReferenceBrandDA = oReferenceBrandLocalDA;

				// WorkingPath must be set before Initialize, because the password argument below
				// is computed from oReferenceBrandDA.WorkingPath.
				oReferenceBrandDA.WorkingPath = oInitInfo.WorkingPath;

				// Initialize receives the same m_oBrandInitList, so the child can resolve its own
				// reference brands. The password is chosen by this instance's m_ProviderType.
				oReferenceBrandLocalDA.Initialize(oInitInfo.PPDatabaseString,
									oInitInfo.Preferences,
									oInitInfo.CPDatabaseString,
									sSecurityXML,
									this.moClassFactory,
									this.oUser,
									oInitInfo.Client,
									this.ppl,
									oInitInfo.PKDataMethod,
									localAppConfig,
									oInitInfo.PKVersion,
									ahPropertyBag,
									dtEffectiveDate,
									this.m_dtMarkupDate,
									this.m_bEnableTranslator,
									oInitInfo.Quote,
									this.m_lBrands,
									oInitInfo.BrandID,
									this.m_eUserType,
									m_eBackendType,
									m_oAppConfig.PKCustomSetupChargeName,
									null,
									null,
									oInitInfo.Discounts,
									oInitInfo.Promotions,
									oInitInfo.AppliedPromotions,
									oInitInfo.Warranties,
									this.m_oProductGroupHelper.CompareDate,
									this.m_oBrandInitList,
									this.GetLocalDBPassword(oReferenceBrandDA.WorkingPath),
									this.CentralizedProductFilterRules,
									this.m_eWebContext);
				// These settings are assigned after Initialize, so they are not available to the
				// child during its Initialize call.
				oReferenceBrandDA.DebugMode = DebugMode;
				oReferenceBrandDA.OperatingPath = OperatingPath;
				oReferenceBrandDA.AppDomainPrivatePath = AppDomainPrivatePath;
				// The child gets the same PK data cache reference as this instance.
				oReferenceBrandDA.PKDataCache = m_oPKDataCache;
				oReferenceBrandDA.PricingVersion = PricingVersion;

				// The application paths are always the local ones; the PK paths come from this brand's initialization info.
				oReferenceBrandDA.AppPath = AppPath;
				oReferenceBrandDA.AppMDBPath = AppMDBPath;
				oReferenceBrandDA.AppImagesPath = AppImagesPath;
				oReferenceBrandDA.ConfiguratorPath = ConfiguratorPath;
				oReferenceBrandDA.PKPath = oInitInfo.PKPath;
				oReferenceBrandDA.PKMDBPath = oInitInfo.PKMDBPath;
				oReferenceBrandDA.InSunRoomConfigurator = InSunRoomConfigurator;

				// It is very important to specify the DLLList so that PK Data methods like GetSystemConfigAttribForQuickCode()
				// which call against the Reference brand can work effectively. 
				oReferenceBrandLocalDA.DLLList = this.DLLList;

				// The flag is copied only here, so a later change to UseRaptorDB does not reach
				// children that already exist.
				oReferenceBrandLocalDA.UseRaptorDB = this.UseRaptorDB;

				oReferenceBrandDA.ConfiguratorImagesPath = oInitInfo.ConfiguratorImagesPath;
				// The child is cached only after full setup; if Initialize throws, nothing is
				// stored and the next request tries again.
				m_dicBrandToDA.Add(brandID, oReferenceBrandDA);
			}

			return oReferenceBrandDA;
		}

		/// <summary>
		/// Pushes this configuration's override settings down to every reference brand already
		/// created. A child whose loaded brand differs gets the settings through
		/// CopyAndAddReferenceBrand and then repeats this for its own children. Brands not yet in
		/// m_dicBrandToDA are not created here.
		/// </summary>
		private void LoadOverrideSettingsForReferenceBrands()
		{
			if (m_dicBrandToDA == null)
			{
				return;
			}

			// Every value stored by GetReferenceBrandDA is a LocalDataAccess, so this foreach cast
			// holds.
			foreach (LocalDataAccess oReferenceBrandDA in this.m_dicBrandToDA.Values)
			{
				if (oReferenceBrandDA.m_oAppConfig.LoadedBrandID != m_oAppConfig.LoadedBrandID)
				{
					oReferenceBrandDA.m_oAppConfig.CopyAndAddReferenceBrand(m_oAppConfig, oReferenceBrandDA.CurrentBrandID);
					oReferenceBrandDA.LoadOverrideSettingsForReferenceBrands();
				}
			}
		}

		public void LoadBrandConfigurationFile()
		{
			lock (m_oLocker)
			{
				// The configuration file is reloaded only when the loaded brand differs. For
				// example, if brand 5 is loaded and CurrentBrandID is 7, brand 7 is loaded and the
				// overrides are pushed down. A second call then does nothing.
				if (m_oAppConfig.LoadedBrandID != this.CurrentBrandID)
				{
					m_oAppConfig.LoadConfigurationFile(CurrentBrandID);
					this.LoadOverrideSettingsForReferenceBrands();
				}
			}
		}

		/// <summary>
		/// Reads the BrandDependencies table once and keeps the list in m_oReferencedBrandIDs. The
		/// cached list itself is returned, so a caller that changes it changes the cache. This
		/// method takes no lock.
		/// </summary>
		public List<int> GetReferencedBrandIDs()
		{
			if (m_oReferencedBrandIDs == null)
			{
				// Older schema versions are not queried; they end up with an empty list.
				if (m_eCurrentSchemaVersion >= DBSchemaVersions.WrapperPKFramework)
				{
					// This obviously needs to run on version 43 or above.
					// Pass the migration task - if you get the missing BrandDependencies error on a 43+ db version
					// you need to run a migration task and not hope to handle the missing table gracefully.
					string sql = "select ReferencedBrandID from BrandDependencies";
					using (DbCommand cmd = ZALDETIA.LocalDataAccess.DBFactory.GetCommand(m_ProviderType, sql, pplusConn))
					{
						using (DbDataReader dr = cmd.ExecuteReader())
						{
							// The list is created only after the reader opens. If ExecuteReader
							// throws, the field stays null and the next call queries again.
							m_oReferencedBrandIDs = new List<int>();
							while (dr.Read())
							{
								m_oReferencedBrandIDs.Add(dr.GetInt32(0));
							}
						}
					}
				}

				if (m_oReferencedBrandIDs == null)
				{
					// An empty list with capacity 0 stands for no reference brands, so callers can
					// always enumerate the result.
					m_oReferencedBrandIDs = new List<int>(0);
				}
			}
			return m_oReferencedBrandIDs;
		}

    /// <summary>
    /// Fills the PK data cache with the classes of the current brand and then of its referenced brands.
    /// </summary>
    /// <param name="cache"></param>
    /// <param name="exclusions"></param>
    /// <param name="dllList"></param>
    /// <param name="alreadyCached"></param>
	public void GeneratePKCache(WeltaRia.PKDataCache cache, List<PKDLLTypes> exclusions, PKDLLInfoByVersionList dllList, List<int> alreadyCached)
	{
		// While the loop runs, the target cache is assigned to PKDataCache and CreatingPKCache is
		// set; both are reset after the loop.
		this.PKDataCache = cache;
		this.CreatingPKCache = true;

		// Only the PK entries of the current brand are taken here, and entry types listed in
		// exclusions are skipped.
		foreach (PKDLLInfoByVersion oinfo in dllList.GetBrandSpecificPKDLLInfo(this.CurrentBrandID))
		{
			if (exclusions.Contains(oinfo.PKDLLType))
			{
				continue;
			}

			switch (oinfo.PKDLLType)
			{
				case PKDLLTypes.GrilleApp: // GrilleApps
					try
					{
						// With a limit of 0, every grille app is loaded. Otherwise only IDs
						// already keyed in the brand's list are loaded. For example, with
						// GrilleAppLimit 50 and ID 12 not in the list, ID 12 is skipped.
						if (cache.GrilleAppLimit == 0 || ((WeltaRia.GrilleAppCacheInfoList)((WeltaRia.PKCachedData)(cache.BrandCache[oinfo.BrandID])).GrilleAppCacheClass).ContainsKey(oinfo.ID))
						{
							ParadigmPlus.AGrilleApp oGrilleApp = (ParadigmPlus.AGrilleApp)GetGrilleApp(oinfo.ID);
							// IDs already in the list get MRU number -1. A new ID, which is only
							// possible when the limit is 0, takes the current counter from
							// m_oPKDataCache.
							int iMRUNumber = ((WeltaRia.GrilleAppCacheInfoList)((WeltaRia.PKCachedData)(cache.BrandCache[oinfo.BrandID])).GrilleAppCacheClass).ContainsKey(oinfo.ID) ? -1 : m_oPKDataCache.CurrentGrilleAppMRUNumber;
							cache.BrandCache.AddGrilleAppClass(oinfo.BrandID, oinfo.ID, iMRUNumber, oGrilleApp);

							// The logged MRU number is read back from the stored entry, so it
							// shows what AddGrilleAppClass actually stored.
							DataAccessStatic.LogPKCacheClassAdd(oinfo.PKDLLType, oinfo.ID.ToString(), oGrilleApp, m_oAppConfig, m_iCurrentBrandID, ((CachedObjectMRU)((GrilleAppCacheInfoList)((PKCachedData)(cache.BrandCache[oinfo.BrandID])).GrilleAppCacheClass)[oinfo.ID]).MRUNumber);
						}
					}
					catch (Exception oEx)
					{
						// A failing class is logged and skipped, and the loop goes on with the
						// next entry.
						DataAccessStatic.WritePKCacheError(oinfo, oEx, m_oAppConfig);
					}
					break;
				case PKDLLTypes.GrillePattern: // GrilleHash
					try
					{
						// Grille patterns follow the same limit and MRU rule as grille apps.
						if (cache.GrillePatternLimit == 0 || ((GrillePatternCacheInfoList)((PKCachedData)(cache.BrandCache[oinfo.BrandID])).GrillePatternCacheClass).ContainsKey(oinfo.ID))
						{
							AGrillePattern oGrilleHash = (AGrillePattern)GetGrillePattern(oinfo.ID);

							int iMRUNumber = ((GrillePatternCacheInfoList)((PKCachedData)(cache.BrandCache[oinfo.BrandID])).GrillePatternCacheClass).ContainsKey(oinfo.ID) ? -1 : m_oPKDataCache.CurrentGrillePatternMRUNumber;
							cache.BrandCache.AddGrillePatternClass(oinfo.BrandID, oinfo.ID, iMRUNumber, oGrilleHash);
							DataAccessStatic.LogPKCacheClassAdd(oinfo.PKDLLType, oinfo.ID.ToString(), oGrilleHash, m_oAppConfig, m_iCurrentBrandID, ((CachedObjectMRU)((GrillePatternCacheInfoList)((PKCachedData)(cache.BrandCache[oinfo.BrandID])).GrillePatternCacheClass)[oinfo.ID]).MRUNumber);
						}
					}
					catch (Exception oEx)
					{
						DataAccessStatic.WritePKCacheError(oinfo, oEx, m_oAppConfig);
					}
					break;
				case PKDLLTypes.Window: //Windows
					try
					{
						// Windows follow the same limit rule. A clone of the window returned by
						// GetWindow is stored, with MRU -1 for a known ID or the current counter
						// for a new one.
						if (cache.WindowLimit == 0 || ((WindowCacheInfoList)((PKCachedData)(cache.BrandCache[oinfo.BrandID])).WindowCacheClass).ContainsKey(oinfo.ID))
						{
							if (((WindowCacheInfoList)((PKCachedData)(cache.BrandCache[oinfo.BrandID])).WindowCacheClass).ContainsKey(oinfo.ID))
							{
								cache.BrandCache.AddWindowClass(oinfo.BrandID, oinfo.ID, -1, (AWindow)((AWindow)(this.GetWindow(oinfo.ID))).Clone());
							}
							else
							{
								cache.BrandCache.AddWindowClass(oinfo.BrandID, oinfo.ID, m_oPKDataCache.CurrentWindowMRUNumber, (AWindow)((AWindow)(this.GetWindow(oinfo.ID))).Clone());
							}

							DataAccessStatic.LogPKCacheClassAdd(oinfo.PKDLLType, oinfo.ID.ToString(), ((WindowCacheInfoList)((PKCachedData)(cache.BrandCache[oinfo.BrandID])).WindowCacheClass)[oinfo.ID].Window, m_oAppConfig, m_iCurrentBrandID, ((CachedObjectMRU)((WindowCacheInfoList)((PKCachedData)(cache.BrandCache[oinfo.BrandID])).WindowCacheClass)[oinfo.ID]).MRUNumber);
						}
					}
					catch (Exception oEx)
					{
						DataAccessStatic.WritePKCacheError(oinfo, oEx, m_oAppConfig);
					}
					break;
				case PKDLLTypes.Windowset: //Windowsets
					try
					{
						// Window sets have no limit check: every entry is loaded, called with
						// false, and logged with MRU -1.
						cache.BrandCache.AddWindowsetClass(oinfo.BrandID, oinfo.ID, (AWindowset)this.GetWindowSet(oinfo.ID, false));
						DataAccessStatic.LogPKCacheClassAdd(oinfo.PKDLLType, oinfo.ID.ToString(), cache.BrandCache[oinfo.BrandID].WindowSetCacheClass[oinfo.ID], m_oAppConfig, m_iCurrentBrandID, -1);
					}
					catch (Exception oEx)
					{
						DataAccessStatic.WritePKCacheError(oinfo, oEx, m_oAppConfig);
					}
					break;
				case PKDLLTypes.Wrap: //Wrapping
					try
					{
						// Only the WrappingDLL of the mull window group is cached, fetched with -1
						// for both size arguments.
						cache.BrandCache.AddWrappingClass(oinfo.BrandID, oinfo.ID, ((AMullWindowGroup)this.GetMullWindowGroup(oinfo.ID, -1, -1)).WrappingDLL);
						DataAccessStatic.LogPKCacheClassAdd(oinfo.PKDLLType, oinfo.ID.ToString(), ((PKCachedData)(cache.BrandCache[oinfo.BrandID])).WrappingCacheClass[oinfo.ID], m_oAppConfig, m_iCurrentBrandID, -1);
					}
					catch (Exception oEx)
					{
						DataAccessStatic.WritePKCacheError(oinfo, oEx, m_oAppConfig);
					}
					break;
				case PKDLLTypes.PKLibrary: //PKLibraryClasses
					try
					{
						// With a limit of 0 every library is taken; otherwise only IDs already in
						// the list are taken.
						if (cache.PKLibraryLimit == 0 || ((PKLibraryAssemblyCacheInfoList)((PKCachedData)(cache.BrandCache[oinfo.BrandID])).PKLibraryCacheClass).ContainsKey(oinfo.ID))
						{
							int iMRUNumber = -1;
							// Here the current counter is used when the ID is already in the list,
							// and -1 when it is not.
							if (((PKLibraryAssemblyCacheInfoList)((PKCachedData)(cache.BrandCache[oinfo.BrandID])).PKLibraryCacheClass).ContainsKey(oinfo.ID))
							{
								iMRUNumber = m_oPKDataCache.CurrentPKLibraryMRUNumber;
							}

							// One library class is loaded and stored for each class name
							// registered under this library ID.
							foreach (string sClass in ((PKLibraryAssemblyCacheInfoList)((PKCachedData)(cache.BrandCache[oinfo.BrandID])).PKLibraryCacheClass)[oinfo.ID].Keys)
							{
								AVSAPKLibrary oPKLibrary = (AVSAPKLibrary)GetPKLibrary(oinfo.ID, ((CachedObjectMRU)((PKLibraryCacheInfoList)((PKLibraryAssemblyCacheInfoList)((PKCachedData)(cache.BrandCache[oinfo.BrandID])).PKLibraryCacheClass)[oinfo.ID])[sClass]).ClassName);
								cache.BrandCache.AddPKLibraryClass(oinfo.BrandID, oinfo.ID, ((CachedObjectMRU)((PKLibraryCacheInfoList)((PKLibraryAssemblyCacheInfoList)((PKCachedData)(cache.BrandCache[oinfo.BrandID])).PKLibraryCacheClass)[oinfo.ID])[sClass]).ClassName, iMRUNumber, oPKLibrary);
								DataAccessStatic.LogPKCacheClassAdd(oinfo.PKDLLType, oinfo.ID.ToString(), oPKLibrary, m_oAppConfig, m_iCurrentBrandID, ((CachedObjectMRU)((PKLibraryCacheInfoList)((PKLibraryAssemblyCacheInfoList)((PKCachedData)(cache.BrandCache[oinfo.BrandID])).PKLibraryCacheClass)[oinfo.ID])[sClass]).MRUNumber);
							}
						}
					}
					catch (Exception oEx)
					{
						DataAccessStatic.WritePKCacheError(oinfo, oEx, m_oAppConfig);
					}
					break;
			}
		}
		// The PK data cache and the creating flag are reset only after every entry of this brand
		// has been tried.
		this.CreatingPKCache = false;
		this.PKDataCache = null;
		// The brand is marked before recursing, so a cycle ends there. If A references B and B
		// references A, B finds A in alreadyCached and skips it.
		alreadyCached.Add(this.CurrentBrandID);

		foreach (int ibrandid in this.GetReferencedBrandIDs())
		{
			if (!alreadyCached.Contains(ibrandid))
			{
				// An exception from GetReferenceBrandDA is not caught here, and it ends generation
				// for the remaining brands.
				IAppDataAccess oReferenceDA = GetReferenceBrandDA(ibrandid);
				if (oReferenceDA != null)
				{
					// The same cache, exclusions and alreadyCached list are passed on, so each
					// reference brand adds its classes to the shared cache under its own BrandID.
					oReferenceDA.GeneratePKCache(cache, exclusions, dllList, alreadyCached);
				}
			}
		}
	}

	#region Single WorkStation Changes

	/// <summary>
	/// Returns the branch of the work station; the local data access has none.
	/// </summary>
	/// <param name="WorkStationID">WorkstationID</param>
	[Obsolete]
	public virtual Guid GetWorkStationBranch(int WorkStationID)
	{
		// The local data access has no branch, so the result is always Guid.Empty.
		return Guid.Empty;
	}

	public virtual object GetWorkStationBranchV2(int WorkStationID)
	{
		// The value returned is 0, boxed as an int.
		return 0;
	}

	#endregion

	/// <summary>
	/// Returns True or False if RaptorDB should be used (True)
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

	// common static functions are in DataAccessStatic.

	/// <summary>
	/// Public method to access the Class Factory
	/// </summary>
	/// <returns>the current IASIClassFactory used by this data access</returns>
	public IASIClassFactory ClassFactory
	{
		get { return this.moClassFactory; }
	}

	public int GetGrilleQuestionGroupOrder()
	{
		// The value is fetched through the connection on every call; nothing in this class caches
		// it.
		return DataAccessStatic.GetGrilleQuestionGroupOrder(pplusConn, false, m_eCurrentSchemaVersion);
	}

	/// <summary>
	/// Sets the appropriate preferences on the window or windowgroup.
	/// </summary>
	/// <param name="windowOrWindowGroup">Object that implements IWindow or IWindowGroup</param>
	/// <param name="setPreferenceForStacking"></param>
	public void ApplyWindowAndGrillePreference(Object windowOrWindowGroup, ref int WindowPrefsUsed, ref int GrillePrefsUsed, bool setPreferenceForStacking)
	{
		// The preferences and the connection are shared, so lock while applying them
		// to keep other threads (e.g. saving out quotes) from interfering.
        lock (m_oLocker)
        {
            // GetGrilleQuestionGroupOrder runs its query while m_oLocker is held; C# locks are
            // reentrant, so a nested lock on the same thread does not block.
            DataAccessStatic.ApplyWindowAndGrillePreference(preferences, windowOrWindowGroup, ref WindowPrefsUsed, ref GrillePrefsUsed, this.UserType, GetGrilleQuestionGroupOrder(), false, setPreferenceForStacking);
        }
	}

	/// <summary>
	/// Sets the appropriate window preferences on the window.
	/// </summary>
	/// <param name="windowOrWindowGroup">Window</param>
	public void ApplyPreferences(Object windowOrWindowGroup)
	{
		// The count of preferences used is filled in but then discarded.
		int iWindowPrefsUsed = 0;
        
		lock (m_oLocker)
		{
			// These are the same full-int-range bounds as in the overload that returns the count.
			DataAccessStatic.ApplyPreferencesHelper(preferences, windowOrWindowGroup, ref iWindowPrefsUsed, int.MinValue, int.MaxValue, false);
		}
	}

	/// <summary>
	/// Sets the appropriate window preferences on the window.
	/// </summary>
	/// <param name="windowOrWindowGroup">Window</param>
	public void ApplyPreferences(Object windowOrWindowGroup, ref int WindowPrefsUsed)
	{
		lock (m_oLocker)
		{
			DataAccessStatic.ApplyPreferencesHelper(preferences, windowOrWindowGroup, ref WindowPrefsUsed, int.MinValue, int.MaxValue, false);
		}
	}

	/// <summary>
	/// Sets the appropriate window preferences on the Wrap.
	/// </summary>
	/// <param name="Wrap">Wrap</param>
	public void ApplyWrapPreferences(Object Wrap)
	{
		int iWrapPrefsUsed = 0;
		// The count is discarded; the overload with the ref count does the work under the lock.
		ApplyWrapPreferences(Wrap, ref iWrapPrefsUsed);
	}

	/// <summary>
	/// Sets the appropriate window preferences on the Wrap.
	/// </summary>
	/// <param name="Wrap">Wrap</param>
	public void ApplyWrapPreferences(Object Wrap, ref int WrapPrefsUsed)
	{
		lock (m_oLocker)
		{
			DataAccessTraceHelper.AddDebugTrace(m_oAppConfig, m_cTracePrefix, "ApplyWrapPreferences");
			// The cast throws InvalidCastException when Wrap is not an AMullWindowGroup.
			DataAccessStatic.ApplyWrapPreferences(preferences, (AMullWindowGroup)Wrap, ref WrapPrefsUsed);
			DataAccessTraceHelper.EndDebugTrace(m_oAppConfig);
		}
	}

	public void ApplyGrillePreferences(Object oWindow)
	{
		int ignored = 0;
		// The current UserType is passed as an int and turned back into the enum in the final
		// overload.
		ApplyGrillePreferences(oWindow, Convert.ToInt32(UserType), ref ignored);
	}

	public void ApplyGrillePreferences(Object oWindow, ref int GrillePrefsUsed)
	{
		ApplyGrillePreferences(oWindow, Convert.ToInt32(UserType), ref GrillePrefsUsed);
	}

	public void ApplyGrillePreferences(Object oWindow, int measurementType)
	{
		int ignored = 0;
		ApplyGrillePreferences(oWindow, measurementType, ref ignored);
	}

	public void ApplyGrillePreferences(Object oWindow, int measurmentType, ref int GrillePrefsUsed)
	{
		lock (m_oLocker)
		{
			DataAccessTraceHelper.AddDebugTrace(m_oAppConfig, m_cTracePrefix, "ApplyGrillePreferences");
			// As a side effect, UserType is overwritten with the given measurement type. For
			// example, a call with 1 leaves UserType as (ManufacturerMeasurementTypes)1 for later
			// calls.
			this.UserType = (ManufacturerMeasurementTypes)measurmentType;
			DataAccessStatic.ApplyGrillePreferences(preferences, (AWindow)oWindow, ref GrillePrefsUsed, false, this.UserType);
			DataAccessTraceHelper.EndDebugTrace(m_oAppConfig);
		}
	}

	/// <summary>
	/// returns a clsPreferenceslist for the specified brandid and all of it dependecies
	/// </summary>
	/// <param name="Brands"></param>
	/// <returns></returns>
	public clsPreferencesList GetPreferences(List<int> Brands)
	{
		return preferences.GetByBrandID(Brands, true);
	}

	public void UpdatePreference(int BrandID, string GroupBackendName, string GroupName, string HeaderName, string QuestionName, string AnswerName, string AnswerValue)
	{
		// The update is applied to the preferences list this instance holds, without taking
		// m_oLocker.
		DataAccessStatic.UpdatePreference(preferences, BrandID, GroupBackendName, GroupName, HeaderName, QuestionName, AnswerName, AnswerValue);
	}

	public void GetPreferenceLookupDictionary(out IDictionary<string, clsPreferences> DimensionPreferences, out IDictionary<string, clsPreferences> NonDimensionPreferences)
	{
		AttributeDisplayData.GetPreferenceLookupDictionary(this.preferences, out DimensionPreferences, out NonDimensionPreferences, null);
	}

	/// <summary>
	/// Replaces the preferences used by this data access.
	/// </summary>
	/// <param name="NewPreferences">New preferences</param>
	public void SetPreferences(clsPreferencesList NewPreferences)
	{
		// Only this instance's reference is replaced, without taking m_oLocker; reference brands
		// keep the preferences they got at Initialize.
		preferences = NewPreferences;
	}

	public PreferenceGroup GetAttributesForPKTesting()
	{
		return DataAccessStatic.GetAttributesForPKTesting(this.pplusConn, this);
	}

	/// <summary>
	/// Get LeadTime in days from a lead time code.
	/// </summary>
	/// <param name="LeadTimeCode">Lead time code</param>
	/// <returns>LeadTime</returns>
	/// <remarks></remarks>
	public virtual int GetLeadTimeCodeValue(string LeadTimeCode)
	{
		lock (m_oLocker)
		{
			int leadTime = 0;
			// The lead time stays 0 when there is no local CenterPoint database file, when the
			// code is blank, or when the code is not found.
			if (this.HasLocalCenterPointDB() && !string.IsNullOrWhiteSpace(LeadTimeCode))
			{
				LeadTimeCode lTimeCode = CenterPointLocalDataAccess.GetLeadTimeCode(this.m_sCenterPointDB, LeadTimeCode);
				if (lTimeCode != null)
				{
					leadTime = lTimeCode.LeadTime;
				}
			}

			return leadTime;
		}
	}

	private bool HasLocalCenterPointDB()
	{
		// Both a non-empty path and an existing file are required before the CenterPoint database
		// is opened.
		return !string.IsNullOrEmpty(m_sCenterPointDB) && File.Exists(m_sCenterPointDB);
	}

	public ArrayList GetWindowStandardGUIDS(int WID)
	{
		lock (m_oLocker)
		{
			// The lock is taken, and then the call always throws.
			throw new NotImplementedException("GetWindowStandardsGUIDs not implemented in LDA");
		}
	}

	public int GetWindowSetInclusionCount(int WSID)
	{
		lock (m_oLocker)
		{
			DataAccessTraceHelper.AddDebugTrace(m_oAppConfig, m_cTracePrefix, "GetWindowSetInclusionCount");
			int iCount = 0;
			// The window set ID is bound as a parameter, so it is never placed in the SQL text.
			string sel = "select count(windowsetid) from Inclusions where windowsetid = @WindowSetID";

			using (DbCommand cmd = ZALDETIA.LocalDataAccess.DBFactory.GetCommand(m_ProviderType, sel, pplusConn))
			{
				cmd.CommandType = CommandType.Text;
				DbParameter oWindowSetIDParam = cmd.CreateParameter();
				oWindowSetIDParam.ParameterName = "@WindowSetID";
				oWindowSetIDParam.Value = WSID;
				cmd.Parameters.Add(oWindowSetIDParam);

				using (DbDataReader dr = cmd.ExecuteReader())
				{
					while (dr.Read())
					{
						// COUNT yields a single row, so the loop reads one value; with no row, 0
						// is returned.
						iCount = dr.GetInt32(0);
					}
				}
			}
			DataAccessTraceHelper.EndDebugTrace(m_oAppConfig);
			return iCount;
		}
	}


	/// <summary>
	/// Logs an exceptional condition; the local data access does not log it.
	/// </summary>
	/// <param name="Message">The message to log</param>
	public virtual void AddAuditRecord(string Message)
	{
	}

    #region ParadigmPlus

    /// <summary>
    /// Get complete Encoded XML for a quick code
    /// </summary>
    /// <param name="code">input Quickcode</param>
    /// <returns>A string for the quickcode</returns>
    public string GetQuickCodeXML(QuickCode code)
	{
		lock (m_oLocker)
		{
			DataAccessTraceHelper.AddDebugTrace(m_oAppConfig, m_cTracePrefix, "GetQuickCodeXML");
			String xmlString = "";
			// Fully configured quick codes are looked up by ID. Every other type is looked up in
			// WindowsetStandards by its code text.
			if (code.QuickCodeType == QuickCodeTypes.FullyConfigured)
			{
				string msel = "";
				// The compressed XMLComp column is selected only on schema versions that have it.
				if (m_eCurrentSchemaVersion >= DBSchemaVersions.FullyConfiguredQuickCodes)
					msel = "select XML, XMLComp from FullyConfiguredQuickCodes where ID = '" + code.ID.ToString() + "'";
				else
					msel = "select XML from FullyConfiguredQuickCodes where ID = '" + code.ID.ToString() + "'";
				using (DbCommand cmd = ZALDETIA.LocalDataAccess.DBFactory.GetCommand(m_ProviderType, msel, pplusConn))
				{
					cmd.CommandType = CommandType.Text;

					using (DbDataReader dr = cmd.ExecuteReader())
					{
						if (dr.Read())
						{
							// Plain XML wins when both columns are filled. Compressed XML is
							// unzipped only when XML is null, and with no row the result is the
							// empty string.
							if (dr["XML"] != DBNull.Value)
							{
								xmlString = (String)dr["XML"];
							}
							else if (m_eCurrentSchemaVersion >= DBSchemaVersions.FullyConfiguredQuickCodes && dr["XMLComp"] != DBNull.Value)
							{
								xmlString = Zip.UnZipData((byte[])dr["XMLComp"]);
							}
						}
					}
				}
			}
			else
			{
				string sel = "select xml from WindowsetStandards where QuickCode = @QuickCode";
				using (DbCommand cmd = ZALDETIA.LocalDataAccess.DBFactory.GetCommand(m_ProviderType, sel, pplusConn))
				{
					cmd.CommandType = CommandType.Text;
					DbParameter oQuickCodeParam = cmd.CreateParameter();
					oQuickCodeParam.ParameterName = "@QuickCode";
					// A null code is bound as the empty string, because a plain null is not a
					// valid parameter value.
					oQuickCodeParam.Value = code.Code ?? string.Empty;
					cmd.Parameters.Add(oQuickCodeParam);

					using (DbDataReader dr = cmd.ExecuteReader())
					{
						if (dr.Read())
						{
							xmlString = (String)dr["XML"];
						}
					}
				}
			}
			DataAccessTraceHelper.EndDebugTrace(m_oAppConfig);
			return xmlString;
		}
	}

	/// <summary>
	/// Returns a drawing for the quick code.
	/// </summary>
	/// <param name="code">The quick code.</param>
	/// <returns>The drawing for the quick code; null if none found.</returns>
	public Stream GetQuickCodeDrawing(QuickCode code)
	{
		// Null is returned for a null code, for an older schema, when no row is found, or when the
		// drawing is null or empty.
		Stream stream = null;
		DataAccessTraceHelper.AddDebugTrace(m_oAppConfig, m_cTracePrefix, "GetQuickCodeDrawing");
		if (code != null && m_eCurrentSchemaVersion >= DBSchemaVersions.ProductSelectionQuickCodesAndImages)
		{
			// The lock covers only the query, not the trace calls around it.
			lock (m_oLocker)
			{
				string sql = "SELECT Drawing FROM FullyConfiguredQuickCodes WHERE ID = '" + code.ID.ToString() + "'";
				using (DbCommand cmd = ZALDETIA.LocalDataAccess.DBFactory.GetCommand(m_ProviderType, sql, pplusConn))
				{
					cmd.CommandType = CommandType.Text;

					using (DbDataReader dr = cmd.ExecuteReader())
					{
						if (dr.Read() && dr["Drawing"] != DBNull.Value)
						{
							Byte[] bytes = (Byte[])dr["Drawing"];
							if (bytes != null && bytes.Length > 0)
							{
								// The drawing is stored compressed, and the caller gets a new
								// MemoryStream over the unzipped bytes and owns it.
								stream = new MemoryStream(Zip.UnZipDataByte(bytes));
							}
						}
					}
				}
			}
		}

		DataAccessTraceHelper.EndDebugTrace(m_oAppConfig);
		return stream;
	}
    #endregion
}
}
