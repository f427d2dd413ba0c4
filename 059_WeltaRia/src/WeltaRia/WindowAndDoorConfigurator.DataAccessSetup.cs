/*
 * Sets up the per-brand data access objects a configurator session reads product data through, and
 * resolves the database connections and cached DLL lists they need. InitializeDataAccess runs the
 * main sequence. It creates the stock-unit data access once, picks the brands with
 * DetermineDataAccessBrands and checks them with ValidateRequiredBrand. CreateDataAccessDictionary
 * then builds each brand's setup with GetBrandDataAccessSetup and turns it into a remote, local or
 * mixed data access object with InitializeSingleDataAccess. A first-time call stores the result as
 * a MultiBrandDataAccess in m_dctDataAccess, and the shared fields m_iCurrentBrandID, m_lBrands
 * and m_oSKUDA carry state between these steps. PK DLL lists are read from disk once per brand and
 * PK version, then kept in a cache guarded by m_oLockObject.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using System.Threading;
using System.Windows;
using System.Windows.Forms;
using System.IO;
using System.Dynamic;
using System.Text;
using System.Security.Cryptography;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.ABTesting;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.CommonLibrary.CentralizedProductFiltering;
using ZALDETIA.CommonLibrary.Preferences;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.Security;
using WeltaRia.BusinessLogic;
using WeltaRia.Data;
using WeltaRia.ProgrammingPoints;
using ZALDETIA.StockUnitDataAccess;
using Timer = System.Timers.Timer;

namespace WeltaRia
{
	public partial class WindowAndDoorConfigurator: IABTestConsumer, IABTestConsumerInAppDomain, IConfigurator, IWindowAndDoorConfigurator, IConfiguratorNoDomain
	{
        /// <summary>
        /// Fills three outputs: the brands that get a data access object, the brands offered for
        /// product selection, and the one brand the caller must end up with. Worked example for the
        /// last branch: current brand 3, with brand 0 top-level and defining nomenclature, brand 3
        /// top-level and brand 7 not top-level. That gives data access [3, 0], product selection
        /// [3] and required brand 3.
        /// </summary>
        private void DetermineDataAccessBrands(
            int? specificBrandID,
            ParadigmPlusAppConfig appConfig,
            out int requiredBrandID,
            out List<int> brandsForDataAccess,
            out List<int> brandsForProductSelection)
        {
            //
            // determine required brand and brand list for data access initialization
            //
            brandsForDataAccess = new List<int>();
            brandsForProductSelection = new List<int>();

            // The branches are exclusive and tried in order. Because && binds tighter than ||, the
            // second condition reads as (current is -1 and all brands go into the product tree) or
            // cache generation or change-brand-on-edit.
            if (specificBrandID.HasValue)
            {
                // specific brand
                brandsForDataAccess.Add(specificBrandID.Value);
                requiredBrandID = specificBrandID.Value;
                brandsForProductSelection.Add(specificBrandID.Value);
            }
            else if (m_iCurrentBrandID == -1 && appConfig.LoadAllBrandsIntoProductTree || RunningCacheGeneration || AllowChangeBrandOnEdit)
            {
                // starting in product tree, make sure we have all physically valid brands
                foreach (var brand in m_lBrands)
                {
                    // Only top-level brands get their own data access here; non-top-level brands
                    // are handled as reference setups in CreateDataAccessDictionary.
                    if (brand.IsTopLevel)
                    {
                        brandsForDataAccess.Add(brand.BrandID);
                    }
                }

                //Any brand which passes the top level fileter above can be version selected
                brandsForProductSelection.AddRange(brandsForDataAccess);

                // A current brand of -1 makes brand 0 the required one. The field itself stays -1
                // here and is only set to 0 later in InitializeDataAccess.
                requiredBrandID = m_iCurrentBrandID >= 0 ? m_iCurrentBrandID : 0;
            }
            else
            {
                // main brand, nomenclature brand, and main if diffent are needed.
                if (m_iCurrentBrandID == -1)
                {
                    // This writes the shared field, so after this branch an unset current brand is
                    // permanently brand 0 for the rest of the session.
                    m_iCurrentBrandID = 0;
                }

                brandsForDataAccess.Add(m_iCurrentBrandID);
                requiredBrandID = m_iCurrentBrandID;
                brandsForProductSelection.Add(m_iCurrentBrandID);

                foreach (var brand in m_lBrands)
                {
                    // Skipping the current brand avoids adding it twice. Nomenclature brands are
                    // loaded for data access only and never join the product-selection list.
                    if (brand.DefinesNomenclature && brand.IsTopLevel && brand.BrandID != m_iCurrentBrandID)
                    {
                        brandsForDataAccess.Add(brand.BrandID);
                    }
                }
            }
        }

        /// <summary>
        /// Throws MissingPKException when the required brand is absent from m_lBrands or was not
        /// picked for data access. A negative required ID skips that check. A second check runs
        /// whenever brand 0 is among the data access brands, and confirms the main PK DLL folder
        /// exists where one is needed.
        /// </summary>
        private void ValidateRequiredBrand(
            int? specificBrandID,
            int requiredBrandID,
            List<int> brandsForDataAccess,
            ParadigmPlusAppConfig appConfig)
        {
            if (requiredBrandID >= 0)
            {
                // fail if required brand has been removed
                if (m_lBrands.Find(requiredBrandID) == null || !brandsForDataAccess.Contains(requiredBrandID))
                {
                    string errorDescr;

                    // A reason recorded when the brand was filtered out takes priority over the
                    // two generic messages. Those generic messages differ only in whether the
                    // caller named a specific brand.
                    if (m_oBrandIDToFilterReason.TryGetValue(requiredBrandID, out errorDescr))
                    {
                        throw new MissingPKException(errorDescr);
                    }

                    if (!specificBrandID.HasValue)
                    {
                        throw new MissingPKException(string.Format(Strings.TheBrandedPKDatabaseForThisConfigurationNoLongerExistsBrandIDIs0, requiredBrandID.ToString()));
                    }
                    else
                    {
                        throw new MissingPKException(string.Format(Strings.TheBrandedPKDatabaseSpecifiedForThisOperationNoLongerExistsBrandIDIs0, requiredBrandID.ToString()));
                    }
                }
            }

            // fail if client is supposed to have a non-branded database, but all we find are branded databases
            if (brandsForDataAccess.Contains(0))
            {
                // The folder is demanded when brands come from SQL Server, or when the main
                // database and DLL folders differ. Either way, a missing main DLL folder fails
                // here instead of later inside data access initialization.
                if ((ShouldLoadBrandsFromSqlServer(appConfig) || FilePaths.MainPKDatabaseFolder != FilePaths.MainPKDllFolder) && !Directory.Exists(FilePaths.MainPKDllFolder))
                {
                    // The null-conditional leaves the display name null in the message if brand 0
                    // is not in m_lBrands.
                    throw new MissingPKException(string.Format(Strings.MissingRequiredPKFolderForBrand, m_lBrands.Find(0)?.DisplayName, FilePaths.MainPKDllFolder));
                }
            }
        }

        /// <summary>
        /// Works in two passes over m_lBrands. The first builds a setup for every non-top-level
        /// brand, and the list stays null when there are none. The second builds a full data access
        /// object, with A/B test initialization, for each brand listed in brandsForDataAccess. The
        /// resulting dictionary is keyed by brand ID, so IDs in m_lBrands must be distinct because
        /// Dictionary.Add throws on a repeated key. Requested IDs that are not in m_lBrands produce
        /// no entry.
        /// </summary>
        private Dictionary<int, IAppDataAccess> CreateDataAccessDictionary(
            List<int> brandsForDataAccess,
            bool alreadyInitialized,
            ParadigmPlusAppConfig appConfig,
            int requiredBrandID,
            DataAccessModes desiredMode,
            bool nonversioned)
        {
            //Data needed to be setup for all brands even if the brands are not gonna be loaded as reference. This is for purge dealer stocking files.
            List<BrandDataAccessInitialization> referenceBrandSetupList = null;
            // Every reference brand setup list is shared by all the data access objects built
            // below.
            foreach (var brand in m_lBrands)
            {
                if (!brand.IsTopLevel)
                {
                    if (referenceBrandSetupList == null)
                    {
                        referenceBrandSetupList = new List<BrandDataAccessInitialization>();
                    }

                    var refBrandSetup = GetBrandDataAccessSetup(brand, desiredMode, appConfig, nonversioned);
                    referenceBrandSetupList.Add(refBrandSetup);
                }
            }

            // Capacity is the full brand count, an upper bound on how many entries are added.
            Dictionary<int, IAppDataAccess> dictResult = new Dictionary<int, IAppDataAccess>(m_lBrands.Count);

            foreach (var brand in m_lBrands)
            {
                if (brandsForDataAccess.Contains(brand.BrandID))
                {
                    ParadigmPlusAppConfig appConfigCopy = null;
                    if (alreadyInitialized)
                    {
                        // Exactly one brand receives the caller's config object. On a repeat call
                        // that is the brand whose config is already loaded; on a first call it is
                        // the required brand. Every other brand gets a new ParadigmPlusAppConfig
                        // built from the original.
                        appConfigCopy = appConfig.LoadedBrandID == brand.BrandID ? appConfig : new ParadigmPlusAppConfig(appConfig);
                    }
                    else
                    {
                        appConfigCopy = requiredBrandID == brand.BrandID ? appConfig : new ParadigmPlusAppConfig(appConfig);
                    }

                    WeltaRia.Data.BrandDataAccessInitialization brandSetup = GetBrandDataAccessSetup(
                        brand,
                        desiredMode,
                        appConfig,
                        nonversioned);

                    // InitializeSingleDataAccess is virtual, so a derived configurator can change
                    // how each brand's object is built.
                    var dataAccess = InitializeSingleDataAccess(desiredMode, brand, brandSetup, referenceBrandSetupList, appConfigCopy);

                    InitializeABTestFramework(dataAccess);

                    if (brandsForDataAccess.Contains(brand.BrandID))
                    {
                        dictResult.Add(brand.BrandID, dataAccess);
                    }
                }
            }

            return dictResult;
        }

        /// <summary>
        /// Two call modes are enforced by the argument checks. A first-time call has no specific
        /// brand and rebuilds m_dctDataAccess for all picked brands. A call with alreadyInitialized
        /// set must name a brand, builds objects only for that brand and leaves m_dctDataAccess
        /// untouched. Any other combination throws ArgumentException.
        /// </summary>
        private IAppDataAccess InitializeDataAccess(
            DataAccessModes desiredMode,
            bool nonversioned,
            bool alreadyInitialized,
            int? specificBrandID,
            ParadigmPlusAppConfig appConfig)
        {
            if (specificBrandID.HasValue && !alreadyInitialized)
            {
                throw new ArgumentException();
            }
            else if (!specificBrandID.HasValue && alreadyInitialized)
            {
                throw new ArgumentException();
            }

            // Stock-unit data access is created at most once, and only when client stock units are
            // allowed, a user exists and client info carries a non-empty client ID.
            // InitializeSKUDataAccess relies on m_oUser being non-null, which this guard ensures.
            if (!m_NoClientStockUnits && null == m_oSKUDA && m_oUser != null && oClientInfo != null && oClientInfo.ClientID != Guid.Empty)
            {
                InitializeSKUDataAccess(FilePaths.AppMDBPath, appConfig);
            }

            // This must run before validation and building, because it can change
            // m_iCurrentBrandID from -1 to 0.
            DetermineDataAccessBrands(specificBrandID, appConfig, out var requiredBrandID, out var brandsForDataAccess, out var brandsForProductSelection);

            ValidateRequiredBrand(specificBrandID, requiredBrandID, brandsForDataAccess, appConfig);

            var dataAccessDictionary = CreateDataAccessDictionary(brandsForDataAccess, alreadyInitialized, appConfig, requiredBrandID, desiredMode, nonversioned);

            //
            //
            //  Create multi-brand structure or finish config creation by creating current data access and loading brand config file
            //
            if (!alreadyInitialized)
            {
                // Replaces any earlier multi-brand structure; the product-selection list decides
                // which brands it exposes for product choice.
                m_dctDataAccess = new MultiBrandDataAccess(dataAccessDictionary, brandsForProductSelection);

                // The brand configuration file is loaded only for a real current brand. In the
                // product-tree case the current brand can still be -1 here, so loading is skipped
                // and the field falls back to 0 just below.
                if (m_iCurrentBrandID >= 0)
                {
                    dataAccessDictionary[m_iCurrentBrandID].LoadBrandConfigurationFile();
                }
                if (m_iCurrentBrandID == -1) // No requested brand ->first one
                {
                    m_iCurrentBrandID = 0;
                }
            }

            if (!specificBrandID.HasValue)
            {
                // The dictionary must contain the current brand; indexing a missing key throws
                // KeyNotFoundException.
                return dataAccessDictionary[m_iCurrentBrandID];
            }
            else
            {
                return dataAccessDictionary[specificBrandID.Value];
            }
        }

        /// <summary>
        /// Opens a SQL Server connection, reads the brand list through BrandsHelper with
        /// BrandStatus.Intransit, and disposes the connection when the using block exits after the
        /// return.
        /// </summary>
        private BrandList GetBrandsFromRemoteDatabase(string sPPDatabaseString)
        {
            using (var oConnPK = new SqlConnection(sPPDatabaseString))
            {
                oConnPK.Open();
                return BrandsHelper.GetBrands(oConnPK, BrandStatus.Intransit, false);
            }

        }

        /// <summary>
        /// The provider is chosen from the given database type. SQLite opens read-only with the
        /// password read from PKInfo.dat, and any other type opens through OleDb. A null type
        /// throws before any connection is made.
        /// </summary>
        private BrandList GetBrandsFromLocalDatabase(string sPPDatabaseString, DataProviderType? eLocalDatabaseType)
        {
            IDbConnection oConnPK;
            if (eLocalDatabaseType.HasValue)
            {
                if (eLocalDatabaseType.Value == DataProviderType.SQLite)
                {
                    string dbPassword = GetLocalDBPasswordForSQLLite(sPPDatabaseString);
                    oConnPK = new System.Data.SQLite.SQLiteConnection(BrandsHelper.GetReadOnlySQLiteConnectionFromDatabaseLocation(sPPDatabaseString, dbPassword), true);

                }
                else
                {
                    oConnPK = new System.Data.OleDb.OleDbConnection(BrandsHelper.GetOledbConnectionFromDatabaseLocation(sPPDatabaseString));
                }
                oConnPK.Open();
                // The connection is closed and disposed whether reading the brands succeeds or
                // throws.
                try
                {
                    return BrandsHelper.GetBrands(oConnPK, BrandStatus.Intransit, false);
                }
                finally
                {
                    oConnPK.Close();
                    oConnPK.Dispose();
                }
            }
            else
            {
                throw new Exception(string.Format(Strings.UnableToDetermineLocalDatabaseTypeFor0, sPPDatabaseString));
            }
        }

        /// <summary>
        /// Returns the DatabaseName from the first row for the brand, or an empty string when there
        /// is no row, the column is NULL, or any exception occurs. The caller treats an empty
        /// result as an error.
        /// </summary>
        private static string GetLatestHotFixDatabase(int BrandID, string CPConnectionString)
        {
            string sHotfixDatabaseName = string.Empty;
            try
            {
                using (SqlConnection oConn = new SqlConnection(CPConnectionString))
                {
                    oConn.Open();
                    // The brand ID is passed as a parameter, not concatenated into the SQL text.
                    using (SqlCommand oCmd = new SqlCommand("SELECT DatabaseName FROM HotFixDatabases WHERE BrandID = @BrandID", oConn))
                    {
                        oCmd.Parameters.AddWithValue("@BrandID", BrandID);
                        using (SqlDataReader oReader = oCmd.ExecuteReader())
                        {
                            if (oReader.Read())
                            {
                                if (!oReader.IsDBNull(0))
                                {
                                    sHotfixDatabaseName = oReader.GetString(0);
                                }
                            }
                        }
                    }
                }
            }
            catch
            {
                //If the following situation happens, may not have hot fix database
                //1.  If there is no global database instance in the initialize
                //2.  If missing table HotFixDatabases in global database
            }
            return sHotfixDatabaseName;
        }


        /// <summary>
        /// Runs only when per-brand PK versions were set through AddBrandPKVersion. The DLL list is
        /// created on first use, and brands already in it keep their entry. Each brand is found by
        /// a linear scan, so the work grows with brands times entries.
        /// </summary>
        private void PopulateBrandVersionInformation()
        {
            if (m_brandPKversions != null)
            {
                if (m_alPKDLLList == null)
                {
                    m_alPKDLLList = new PKDLLInfoByVersionList();
                }

                foreach (var oB in m_lBrands)
                {
                    //
                    //  This case can happen in the QS ( we have a brand list passed in that is not included in the master list)
                    //
                    if (m_alPKDLLList.FirstOrDefault(item => item.BrandID == oB.BrandID) == null)
                    {
                        // Brands whose DLL list file is missing contribute an empty list.
                        m_alPKDLLList.AddBrand(GetPKDLLInfo(oB));
                    }
                }
            }
        }

        /// <summary>
        /// Looks in the brand-and-version cache first. On a miss it reads and deserializes the
        /// brand's DLL list file. When the file does not exist an empty list is returned and
        /// nothing is cached, so the next call checks the disk again.
        /// </summary>
        private PKDLLInfoByVersionList GetPKDLLInfo(Brand br)
        {
            int version = FilePaths.GetBrandPKVersion(br);
            PKDLLInfoByVersionList DLLInfo = GetCachedPKDLLInfo(br.BrandID, version);
            if (DLLInfo == null)
            {
                DLLInfo = new PKDLLInfoByVersionList();

                FileInfo fi = new FileInfo(FilePaths.GetBrandDllListFile(br));

                if (fi.Exists)
                {
                    byte[] data = File.ReadAllBytes(fi.FullName);
                    DLLInfo.LoadBinarySerialization(data);

                    //
                    //  Only add to cache if it exists
                    //
                    AddToCachedDLLInfo(br.BrandID, version, DLLInfo);

                }

            }

            return DLLInfo;
        }

        /// <summary>
        /// The cache key joins brand and version with a bar; brand 12 at version 5 gives "12|5". A
        /// key stored with a null value counts as a miss. The lock is shared with
        /// AddToCachedDLLInfo.
        /// </summary>
        private PKDLLInfoByVersionList GetCachedPKDLLInfo(int brandID, int pKVersion)
        {
            lock (m_oLockObject)
            {
                if (m_alDataCachedByBrandAndPKVersion.ContainsKey(brandID.ToString() + "|" +
                                                                                pKVersion.ToString()) &&
                                                                                m_alDataCachedByBrandAndPKVersion[brandID.ToString() + "|" + pKVersion.ToString()] != null)
                {
                    return m_alDataCachedByBrandAndPKVersion[brandID.ToString() + "|" + pKVersion.ToString()];
                }
                else
                {
                    //
                    //  Must return null to indiate that we need to defer to see if it exists
                    //
                    return null;
                }
            }
        }

        /// <summary>
        /// The first value stored for a key is kept until shutdown. If two threads both miss and
        /// read the same file, only the first insert survives and the second list is dropped.
        /// </summary>
        private void AddToCachedDLLInfo(int brandID, int pKVersion, PKDLLInfoByVersionList DLLInfoCallerWantsToCache)
        {
            lock (m_oLockObject)
            {
                //
                //  We are not going to overwrite the cache ever.
                //  Once we set it we keep it til we shutdown.
                //
                if (!m_alDataCachedByBrandAndPKVersion.ContainsKey(brandID.ToString() + "|" + pKVersion.ToString()))
                {
                    m_alDataCachedByBrandAndPKVersion.Add(brandID.ToString() + "|" + pKVersion.ToString(), DLLInfoCallerWantsToCache);
                }
            }
        }

        /// <summary>
        /// The database type is detected from the directory that holds the file. Access gets a
        /// fixed password, SQLite gets the one read from PKInfo.dat, and any other detected type
        /// returns null.
        /// </summary>
        private string GetLocalDBPassword(string databasePath)
        {
            BrandDatabaseType databaseType = BrandsHelper.Exists_PPlusDBFile(Path.GetDirectoryName(databasePath));
            switch (databaseType)
            {
                case BrandDatabaseType.Access:
                    return "<local-database-password>";
                case BrandDatabaseType.SqlLite:
                    return GetLocalDBPasswordForSQLLite(databasePath);
            }
            return null;
        }

        /// <summary>
        /// Returns an empty string when PKInfo.dat is absent next to the database. Otherwise the
        /// file is decrypted with Encryption, keyed by m_btPKDatKey after passing it through
        /// XOREncryptorDecryptor.
        /// </summary>
        private string GetLocalDBPasswordForSQLLite(string databasePath)
        {
            string dbPassword = string.Empty;
            string pkdatFilePath = Path.Combine(Path.GetDirectoryName(databasePath), "PKInfo.dat");
            if (File.Exists(pkdatFilePath))
            {
                dbPassword = new Encryption(XOREncryptorDecryptor.EncryptDecrypt(System.Text.Encoding.UTF8.GetString(m_btPKDatKey))).Decrypt(pkdatFilePath);
            }
            return dbPassword;
        }

        /// <summary>
        /// Initialize single DataAccess instance for a brand passed in
        /// </summary>
        protected virtual IAppDataAccess InitializeSingleDataAccess(DataAccessModes desiredMode, Brand brand, BrandDataAccessInitialization brandSetup, List<BrandDataAccessInitialization> referenceBrandSetupList, ParadigmPlusAppConfig appConfig)
        {
            // Translation is on if either the configurator flag or the app config flag is set.
            bool bTranslatorEnabled = m_bEnableTranslator || appConfig.EnableTranslator;

            // if readonly, and last modified is set, use it, otherwise try effective date, backstopped with today
            DateTime dModificationEffectiveDate;
            // Worked cases: a read-only session with a last-modified date uses that date.
            // Otherwise a set effective date is used, and failing that today. The date chosen here
            // is passed as the modification date, while dtEffectiveDate itself is still passed
            // separately.
            if ((bReadOnly && (m_dtLastModifiedDate != DateTime.MinValue)))
            {
                dModificationEffectiveDate = m_dtLastModifiedDate;
            }
            else
            {
                if (dtEffectiveDate != DateTime.MinValue)
                {
                    dModificationEffectiveDate = dtEffectiveDate;
                }
                else
                {
                    dModificationEffectiveDate = DateTime.Today;
                }
            }

            // Brands without a vendor backend name share the same stock-unit object. A vendor
            // brand gets a clone limited to its own ID when it is top-level, or to an empty ID
            // list when it is not.
            IStockUnitDataAccess oSKUDAClone = m_oSKUDA;
            if (oSKUDAClone != null && !string.IsNullOrEmpty(brand.PKVendorBackendName))
            {
                //
                //  There is a brand that has a PKVendorBackendName, so the SKUDA is
                //  cloned and limited to this brand (or to no brand if it is not top level).
                //
                List<int> lBrandIDsConsidered = new List<int>();
                if (brand.IsTopLevel)
                {
                    lBrandIDsConsidered.Add(brand.BrandID);
                    oSKUDAClone = oSKUDAClone.Clone(lBrandIDsConsidered);
                }
                else
                {
                    oSKUDAClone = oSKUDAClone.Clone(lBrandIDsConsidered);
                }
            }

            // The rule set is never null. It starts empty, and when filter rules exist the brand's
            // own set is looked up. TryGetValue writes null on a miss, which is why the empty set
            // is restored afterwards.
            var centralizedProductFilterRuleSet = new CentralizedProductFilterRuleSet();
            //
            //  Don't apply filters in certain contexts
            //
            if (CentralizedProductFilterRulesNoDomain != null && CentralizedProductFilterRulesNoDomain.Count != 0)
            {
                CentralizedProductFilterRulesNoDomain.TryGetValue(brand.BrandID, out centralizedProductFilterRuleSet);
                //
                //  Ensure we always have a ruleSet even in the case we don't
                //  have a brand match we still need this object to consume.
                //
                if (centralizedProductFilterRuleSet == null)
                {
                    centralizedProductFilterRuleSet = new CentralizedProductFilterRuleSet();
                }
            }

            IAppDataAccess oDataAccess;

            // Remote mode builds a RemoteDataAccess from the brand setup; every other mode goes to
            // the local branch.
            if (desiredMode == DataAccessModes.Remote)
            {
                RemoteDataAccess oDataAccessSql = new RemoteDataAccess();

                oDataAccessSql.WorkingPath = brandSetup.WorkingPath;
                oDataAccessSql.Initialize(
                    brandSetup.PPDatabaseString,
                    brandSetup.Preferences,
                    brandSetup.CPDatabaseString,
                    sUserXML, moClassFactory,
                    m_oUser,
                    brandSetup.Client,
                    ppl,
                    brandSetup.PKDataMethod,
                    appConfig,
                    brandSetup.PKVersion,
                    m_ahPropertyBag,
                    dtEffectiveDate,
                    m_dtMarkupDate,
                    bTranslatorEnabled,
                    brandSetup.Quote,
                    appConfig.Brands,
                    brandSetup.BrandID,
                    NumericDisplayParameters.DisplayMeasurementType,
                    NumericDisplayParameters.BackendMeasurementType,
                    appConfig.PKCustomSetupChargeName,
                    oSKUDAClone,
                    null,
                    brandSetup.Discounts,
                    brandSetup.Promotions,
                    brandSetup.AppliedPromotions,
                    brandSetup.Warranties,
                    dModificationEffectiveDate,
                    referenceBrandSetupList,
                    centralizedProductFilterRuleSet,
                    WebContext
                );

                // All brands receive the same shared DLL list object.
                oDataAccessSql.DLLList = m_alPKDLLList;

                // A global PK version of -1 is the only case where the test-PK database choice is
                // applied.
                if (pkversionnum == -1)
                {
                    oDataAccessSql.UseRaptorDB = UseRaptorDBForTestPK;
                }
                oDataAccess = oDataAccessSql;
            }
            else
            {
                // Local and mixed modes cannot start without a database location. The message
                // depends on whether the global PK version is negative, and names the brand's
                // database folder.
                if (string.IsNullOrEmpty(brandSetup.PPDatabaseString))
                {
                    throw new MissingTestHarnessLocalDBException(string.Format(pkversionnum < 0 ? Strings.ErrorForMissingLocalTestDatabase : Strings.ErrorForMissingLocalDatabase, brandSetup.PKMDBPath));
                }

                LocalDataAccess oDataAccessAccess;

                // Any mode other than Remote and Local builds a MixedDataAccess, which is
                // assignable to LocalDataAccess and is initialized the same way.
                if (desiredMode == DataAccessModes.Local)
                {
                    oDataAccessAccess = new LocalDataAccess();
                }
                else
                {
                    oDataAccessAccess = new MixedDataAccess();
                }

                oDataAccessAccess.WorkingPath = brandSetup.WorkingPath;
                // The argument list matches the remote one except that the local database password
                // is inserted before the filter rule set.
                oDataAccessAccess.Initialize(
                    brandSetup.PPDatabaseString,
                    brandSetup.Preferences,
                    brandSetup.CPDatabaseString,
                    sUserXML,
                    moClassFactory,
                    m_oUser,
                    brandSetup.Client,
                    ppl,
                    brandSetup.PKDataMethod,
                    appConfig,
                    brandSetup.PKVersion,
                    m_ahPropertyBag,
                    dtEffectiveDate,
                    m_dtMarkupDate,
                    bTranslatorEnabled,
                    brandSetup.Quote,
                    appConfig.Brands,
                    brandSetup.BrandID,
                    NumericDisplayParameters.DisplayMeasurementType,
                    NumericDisplayParameters.BackendMeasurementType,
                    appConfig.PKCustomSetupChargeName,
                    oSKUDAClone,
                    null,
                    brandSetup.Discounts,
                    brandSetup.Promotions,
                    brandSetup.AppliedPromotions,
                    brandSetup.Warranties,
                    dModificationEffectiveDate,
                    referenceBrandSetupList,
                    GetLocalDBPassword(brandSetup.PPDatabaseString),
                    centralizedProductFilterRuleSet,
                    WebContext
                );

                oDataAccessAccess.DLLList = m_alPKDLLList;

                if (pkversionnum == -1)
                {
                    oDataAccessAccess.UseRaptorDB = UseRaptorDBForTestPK;
                }

                oDataAccess = oDataAccessAccess;
            }

            // give the data access access to the programming points
            CustomConfiguratorProductGroupsSettings cpgs = new CustomConfiguratorProductGroupsSettings(ApplicationObject, m_oQuote);
            // Hands the new object's product groups to ProgrammingPoints. Client ID comes from
            // client info, then from the quote, and stays unset if neither exists. This runs once
            // for every brand built.
            cpgs.ProductGroups = oDataAccess.ProductGroups;
            cpgs.ProductGroupsByName = oDataAccess.ProductGroupsByName;
            cpgs.DebugMode = DebugMode;
            if (oClientInfo != null)
            {
                cpgs.ClientID = oClientInfo.ClientID;
            }
            else if (m_oQuote != null)
            {
                cpgs.ClientID = m_oQuote.ClientID;
            }
            ProgrammingPoints.SetCustomConfiguratorProductGroups(cpgs);

            // make sure needed vars (possibly passed in as properties or creation was outside of this class are set correctly.
            oDataAccess.DebugMode = bDebug;
            // These paths and settings are applied after Initialize, overwriting whatever values
            // the object holds. The images relative path is the vendor backend name and may be
            // empty.
            oDataAccess.OperatingPath = FilePaths.OperatingPath;
            oDataAccess.AppDomainPrivatePath = FilePaths.PrivatePath;
            oDataAccess.PKDataCache = m_oPKDataCache;
            oDataAccess.PricingVersion = m_ePricingVersion;
            oDataAccess.AppPath = FilePaths.AppPath;
            oDataAccess.AppMDBPath = FilePaths.AppMDBPath;
            oDataAccess.AppImagesPath = FilePaths.AppImagesPath;
            oDataAccess.ConfiguratorPath = FilePaths.ConfiguratorPath;
            oDataAccess.ConfiguratorImagesPath = brandSetup.ConfiguratorImagesPath;
            oDataAccess.PKPath = brandSetup.PKPath;
            oDataAccess.PKMDBPath = brandSetup.PKMDBPath;
            oDataAccess.ConfiguratorImagesRelativePath = brand.PKVendorBackendName;


            return oDataAccess;
        }

        /// <summary>
        /// Builds the DataAccess initialization settings for a single brand
        /// </summary>
        private Data.BrandDataAccessInitialization GetBrandDataAccessSetup(Brand brand, DataAccessModes desiredMode, ParadigmPlusAppConfig appConfig, bool nonversioned)
        {
            // Local mode uses the local CenterPoint database, while Remote and Mixed use the
            // configured CenterPoint connection. Only Remote reads the brand's SQL connection
            // string; the other modes use its local database location.
            var useConfiguredCenterPoint = desiredMode != DataAccessModes.Local;

            bool wantsRemoteDB = desiredMode == DataAccessModes.Remote;
            string sCenterPointConnectionString = useConfiguredCenterPoint ? appConfig.CenterpointConnectionString : FilePaths.LocalCenterPointDatabase;

            WeltaRia.Data.BrandDataAccessInitialization brandSetup = new WeltaRia.Data.BrandDataAccessInitialization();
            brandSetup.BrandID = brand.BrandID;
            brandSetup.PKDataMethod = ePKDataMethod;
            brandSetup.PKVersion = FilePaths.GetBrandPKVersion(brand);

            // For a nonversioned remote setup the brand is cloned, so the unversioned string never
            // overwrites the shared Brand in m_lBrands.
            if (nonversioned && wantsRemoteDB)
            {
                var brand2 = brand.Clone();
                SetBrandSqlConnectionString(brand2, appConfig, nonversioned);
                brandSetup.PPDatabaseString = brand2.SqlConnectionString;
            }
            else
            {
                brandSetup.PPDatabaseString = wantsRemoteDB ? brand.SqlConnectionString : brand.LocalDatabaseLocation;

                // A missing string is built on the shared Brand itself, as versioned, and stays
                // there for later calls.
                if (string.IsNullOrEmpty(brandSetup.PPDatabaseString))
                {
                    SetBrandConnectionString(brand, wantsRemoteDB, false, appConfig);
                    brandSetup.PPDatabaseString = wantsRemoteDB ? brand.SqlConnectionString : brand.LocalDatabaseLocation;
                }
            }

            // Working path and PK path are both the brand's DLL folder.
            brandSetup.WorkingPath = FilePaths.GetBrandDllFolder(brand);
            brandSetup.PKPath = FilePaths.GetBrandDllFolder(brand);
            brandSetup.PKMDBPath = FilePaths.GetBrandDatabaseFolder(brand);

            // No preferences list gives defaults. With the flag set, the list is filtered to this
            // brand; otherwise an empty list is used.
            if (m_lPreferences == null)
            {
                brandSetup.Preferences = new clsPreferencesList(true);    //Default Preferences
            }
            else if (SetPreferencesOnDataAccessObject)
            {
                brandSetup.Preferences = m_lPreferences.FilterMe(brand.BrandID);    //Preferences for this Brand
            }
            else
            {
                brandSetup.Preferences = new clsPreferencesList();
            }

            clsQuotation oQuote;
            var sCPDatabaseString = sCenterPointConnectionString;
            ClientInfo clientInfo;
            DiscountInfoList Discounts;
            PromotionList Promotions;
            AppliedPromotionList AppliedPromotions;
            WarrantyList lWarrantiesAvailable;

            // Brands without a vendor backend name share the main quote, client, discounts,
            // promotions and warranties.
            if (string.IsNullOrEmpty(brand.PKVendorBackendName))
            {
                oQuote = m_oQuote;
                clientInfo = oClientInfo;
                Discounts = m_AvailableDiscounts;
                Promotions = m_AvailablePromotions;
                AppliedPromotions = m_AppliedPromotions;
                lWarrantiesAvailable = m_lWarrantiesAvailable;
            }
            else
            {
                // Vendor brands require m_oAppConfigCP to be set. They always get the vendor quote
                // and no CenterPoint string. Unless vendor PKs use vendor clients, they share the
                // main client data.
                if (!m_oAppConfigCP.VendorPKUsesVendorClients)
                {
                    clientInfo = oClientInfo;
                    Discounts = m_AvailableDiscounts;
                    Promotions = m_AvailablePromotions;
                    AppliedPromotions = m_AppliedPromotions;
                    lWarrantiesAvailable = m_lWarrantiesAvailable;
                }
                else
                {
                    ConfiguratorInfoByPKVendor oConfInfoByPKVendor = null;
                    // Vendor client data is looked up by the upper-cased backend name. On a miss,
                    // client, discounts and promotions are all null, and warranties are null in
                    // both vendor-client cases.
                    if (m_oConfiguratorInfoByPKVendor != null
                        && m_oConfiguratorInfoByPKVendor.TryGetValue(brand.PKVendorBackendName.ToUpper(), out oConfInfoByPKVendor))
                    {
                        clientInfo = oConfInfoByPKVendor.ClientInfo;
                        Discounts = oConfInfoByPKVendor.Discounts;
                        Promotions = oConfInfoByPKVendor.Promotions;
                        AppliedPromotions = oConfInfoByPKVendor.AppliedPromotions;
                    }
                    else
                    {
                        clientInfo = null;
                        Discounts = null;
                        Promotions = null;
                        AppliedPromotions = null;
                    }
                    lWarrantiesAvailable = null;
                }
                oQuote = GetPKVendorQuote();
                sCPDatabaseString = null;
            }
            brandSetup.Quote = oQuote;
            brandSetup.Client = clientInfo;
            brandSetup.Discounts = Discounts;
            brandSetup.Promotions = Promotions;
            brandSetup.AppliedPromotions = AppliedPromotions;
            brandSetup.Warranties = lWarrantiesAvailable;

            brandSetup.ConfiguratorImagesPath = FilePaths.GetBrandImagePath(brand);

            brandSetup.CPDatabaseString = sCPDatabaseString;
            return brandSetup;
        }

        private CommonLibrary.Quotation.clsQuotation GetPKVendorQuote()
        {
            // Built once, from selected fields of the main quote, and reused for every vendor
            // brand. Later changes to the main quote are not copied over. The result is null while
            // there is no main quote and no copy exists yet.
            if (m_oPKVendorQuote == null && m_oQuote != null)
            {
                m_oPKVendorQuote = new CommonLibrary.Quotation.clsQuotation();
                m_oPKVendorQuote.XMLEDIImport = m_oQuote.XMLEDIImport;
                m_oPKVendorQuote.FirstOrderDate = m_oQuote.FirstOrderDate;
                m_oPKVendorQuote.OrderDate = m_oQuote.OrderDate;
                m_oPKVendorQuote.WasBooked = m_oQuote.WasBooked;
                m_oPKVendorQuote.clientinfo = m_oQuote.clientinfo;
                m_oPKVendorQuote.MarkupType = m_oQuote.MarkupType;
                m_oPKVendorQuote.HashCodeTypeVersion = m_oQuote.HashCodeTypeVersion;
            }
            return m_oPKVendorQuote;
        }

        /// <summary>
        /// This may be for distributors who see multiple brands to specify a version by brand.
        /// This can also be used to specify LTP of a specific PK (like a manufacturer or one of its sub brands)
        /// </summary>
        public void AddBrandPKVersion(int brandID, int version)
        {
            // Created on first use; a later call for the same brand replaces its version.
            // SetBrandSqlConnectionString treats a stored -1 as "use the global PK version".
            if (m_brandPKversions == null)
            {
                m_brandPKversions = new Dictionary<int, int>();
            }

            if (m_brandPKversions.ContainsKey(brandID))
            {
                m_brandPKversions[brandID] = version;
            }
            else
            {
                m_brandPKversions.Add(brandID, version);
            }
        }

        public void AddBrandConfiguraotrVersion(int brandID, Guid version)
        {
            // Same pattern as the PK version map, keyed by brand ID with a Guid version.
            if (m_brandConfiguratorVersions == null)
            {
                m_brandConfiguratorVersions = new Dictionary<int, Guid>();
            }

            if (m_brandConfiguratorVersions.ContainsKey(brandID))
            {
                m_brandConfiguratorVersions[brandID] = version;
            }
            else
            {
                m_brandConfiguratorVersions.Add(brandID, version);
            }
        }

        private void SetBrandSqlConnectionString(Brand brand, ParadigmPlusAppConfig appConfig, bool nonversioned)
        {
            // The main database brand uses the app config connection string as is; every other
            // brand derives its string from it.
            if (brand.IsMainDB)
            {
                brand.SqlConnectionString = appConfig.SqlSeverConnectionString;
            }
            else
            {
                brand.SetSqlConnectionFromParadigmConnection(appConfig.SqlSeverConnectionString);
            }

            // With the global version at 0 or above, a per-brand override wins, and an override of
            // -1 falls back to the global value. Example: global 4 with overrides {7: -1, 9: 6}
            // gives brand 7 version 4 and brand 9 version 6. A global value of exactly -1 leaves
            // the string unversioned.
            if (!nonversioned)
            {
                if (pkversionnum >= 0)
                {
                    int pkVersion;

                    if (m_brandPKversions != null && m_brandPKversions.ContainsKey(brand.BrandID))
                    {
                        pkVersion = m_brandPKversions[brand.BrandID];
                    }
                    else
                    {
                        pkVersion = pkversionnum;
                    }

                    if (pkVersion == -1)
                    {
                        pkVersion = pkversionnum;
                    }

                    brand.SqlConnectionString = Brand.CreateVersionedParadigmPlusConnectionStringFromUnversionedParadigmPlusConnectionString(brand.SqlConnectionString, pkVersion);
                }
                else if (pkversionnum < -1)
                {
                    // A global version below -1 points the brand at the hotfix database listed in
                    // CenterPoint. An empty name from the lookup throws ApplicationException.
                    string sHotFixDatabaseName = GetLatestHotFixDatabase(brand.BrandID, appConfig.CenterpointConnectionString);
                    if (string.IsNullOrEmpty(sHotFixDatabaseName))
                    {
                        throw new ApplicationException(Strings.UnableToReadTheHotfixDatabaseNamesFromTheCenterPointOrFENMERODatabase);
                    }

                    brand.SqlConnectionString = BrandsHelper.GetSqlConnectionFromParadigmConnection(brand.SqlConnectionString, sHotFixDatabaseName);
                }
            }
        }

        /// <summary>
        /// set connection string for brand based on type with sqlserver being paradigm plus
        /// and local db being central db access
        /// </summary>
        private void SetBrandConnectionString(Brand brand, bool remoteParam, bool nonversioned, ParadigmPlusAppConfig appConfig)
        {
            // Remote fills the brand's SQL connection string; local sets its database file
            // location.
            if (remoteParam)    //Sql Server
            {
                SetBrandSqlConnectionString(brand, appConfig, nonversioned);
            }
            else    //Local Database
            {
                brand.LocalDatabaseLocation = FilePaths.GetBrandDatabaseFile(brand);
            }
        }

        private void InitializeSKUDataAccess(string AppMDBPath, ParadigmPlusAppConfig appConfig)
        {
            // Cleared first so that any path which does not assign a new object leaves stock units
            // disabled.
            m_oSKUDA = null;

            if (UseRemoteSkuDataAccess())
            {
                // try to get the main company
                string sSQLServerConnectionString = appConfig.CenterpointConnectionString;
                // An empty CenterPoint string falls back to the prepared CenterPoint app config.
                // If neither yields a string, no remote stock-unit access is created.
                if (string.IsNullOrEmpty(sSQLServerConnectionString))
                {
                    PrepareAppConfigCP();
                    if (m_oAppConfigCP != null)
                    {
                        sSQLServerConnectionString = m_oAppConfigCP.SQLServerConnectionString;
                    }
                }

                if (!string.IsNullOrEmpty(sSQLServerConnectionString))
                {
                    SKURemoteDataAccessSQL oSKUDA = new SKURemoteDataAccessSQL();
                    oSKUDA.Initialize(sSQLServerConnectionString, oClientInfo);
                    this.m_oSKUDA = oSKUDA;
                }
            }
            else
            {
                // The local stock-unit source is used only when this SKU folder exists under the
                // application database path.
                var PPPath = Path.Combine(AppMDBPath, @"Configurators\SKU\SKU2\pk1\");
                if (Directory.Exists(PPPath))
                {
                    // next compare appPath structure for a local database for the main company
                    ZALDETIA.LocalDataAccess.SKULocalDataAccess oSKUDA = new ZALDETIA.LocalDataAccess.SKULocalDataAccess();
                    oSKUDA.Initialize(AppMDBPath, oClientInfo, m_oAppConfigCP);
                    m_oSKUDA = oSKUDA;
                }

            }
        }

        private bool UseRemoteSkuDataAccess()
        {
            // SQL Server permission is enough for remote; otherwise remote is used only for a
            // manufacturer user not in local mode.
            if (MayUseSqlServer())
            {
                return true;
            }
            return m_oUser.Manufacturer == true && !m_oUser.LocalMode;
        }
    }
}
