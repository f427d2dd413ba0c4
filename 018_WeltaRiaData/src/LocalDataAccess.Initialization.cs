// The members of LocalDataAccess that its interfaces and callers name and no piece held: its constructor, Initialize and
// Dispose, and the data calls, built from RemoteDataAccess's versions over the local connection (DataAccessStatic with
// RemoteMode false, the plain queries of the older schemas where the server uses stored procedures).
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Globalization;
using System.Linq;
using FENMERO.ParadigmSqlRetry;
using WeltaRia;
using WeltaRia.Data.Cache;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Preferences;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.ProductGroups;
using ZALDETIA.CommonLibrary.CentralizedProductFiltering;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.LocalDataAccess;

namespace WeltaRia.Data
{
    public partial class LocalDataAccess
    {
        private ZALDETIACacheGeneric<NFRCQuestionSet, Tuple<NFRCCacheResults, List<NFRCAnswerValues>>> NFRC_Cache = null;
        /// <summary>
        /// Holds the DBPassword given to Initialize, which is the same value put into the local
        /// connection string there.
        /// </summary>
        private string m_sDBPassword;
        /// <summary>
        /// Null until IsPKVendorDatabase is first read; it then keeps that answer, and Initialize
        /// does not clear it.
        /// </summary>
        private bool? m_IsPKVendorDB;
        // The names of the machine-wide locks around the NFRC disk caches, and the key of the database password file.
        private const string NFRC_VALUES_MUTEX = @"Global\NFRCValuesCache";
        private const string NFRC_GROUPS_MUTEX = @"Global\NFRCGroupsCache";
        private byte[] m_btPKDatKey = System.Text.Encoding.UTF8.GetBytes("<PK_DAT_KEY>");

        /// <summary>
        /// Set by Initialize to the same location string as sDataBaseLocation, and kept separately
        /// from it.
        /// </summary>
        private string DatabasePath { get; set; }

        public PKDLLInfoByVersionList DLLList
        {
            get { return m_oPKDLLList; }
            set { m_oPKDLLList = value; }
        }

        /// <summary>
        /// Builds every cache and lookup dictionary up front, so members that use them do not meet
        /// null even before Initialize runs. It defaults the user type to Imperial and reports to
        /// the invariant culture. Initialize later replaces the brand list made here.
        /// </summary>
        public LocalDataAccess()
        {
            //Always initialize the caches right away.
            oCache = new ZALDETIACache();
            oParametricCache = new ZALDETIACache();
            NFRC_Cache = new ZALDETIACacheGeneric<NFRCQuestionSet, Tuple<NFRCCacheResults, List<NFRCAnswerValues>>>(20);

            UserType = ManufacturerMeasurementTypes.Imperial;
            m_TemplatedWindowCache = new ZALDETIACacheGeneric<string, AWindow>();
            m_LimValCache = new ZALDETIACacheGeneric<string, LimitationValueList>();
            m_CallSizeCache = new ZALDETIACacheGeneric<string, CallWidthToCallHeightList>();
            m_WindowsetCallSizeCache = new ZALDETIACacheGeneric<string, CallWidthToCallHeightList>();
            m_ExtraCallSizeCache = new ZALDETIACacheGeneric<string, DimensionAnswerTargetValueList>();
            m_OffsetCache = new ZALDETIACacheGeneric<string, DrawingOffsetList>();
            m_VMullCache = new ZALDETIACacheGeneric<int, Mull>();
            m_HMullCache = new ZALDETIACacheGeneric<int, Mull>();

            m_lBrands = new ZALDETIA.CommonLibrary.Brands.BrandList();
            ReportsCulture = CultureInfo.InvariantCulture;

            _NFRCValueLookupCache = new Dictionary<NFRCWindow, Dictionary<int, NFRCValue2>>();
            _NFRCGroupCache = new Dictionary<NFRCWindow, List<NFRCGroup2>>();
            m_oDimAttrBestFitCache = new Dictionary<string, string>();
            m_oDimAttrSingleCache = new Dictionary<string, string>();
            m_oDimAttrSingleIDCache = new Dictionary<string, Guid>();
        }

        /// <summary>
        /// Passes true to the Dispose(bool) overload, which holds the actual release work.
        /// </summary>
        public void Dispose()
        {
            Dispose(true);
        }

        /// <summary>
        /// Opens the local product database (its provider is told by the file's extension) and reads its settings, as
        /// RemoteDataAccess.Initialize does on the server.
        /// </summary>
        public void Initialize(string DataBaseLocation, clsPreferencesList preferences, string CenterPointDB, string SecurityXML, IASIClassFactory oClassFactory, User.clsUser UserObject, ClientInfo clientinfo, ParadigmPerformanceList paradigmPerformanceList, PKDataMethods PKDataMethod, ParadigmPlusAppConfig AppConfig, int PKVersion, Hashtable PropertyBag, DateTime EffectiveDate, DateTime MarkupDate, bool EnableTranslator, clsQuotation Quote, ZALDETIA.CommonLibrary.Brands.BrandList AvailableBrands, int CurrentBrandID, ManufacturerMeasurementTypes UserType, ManufacturerMeasurementTypes BackendType, string PKCustomSetupChargeName, ZALDETIA.StockUnitDataAccess.IStockUnitDataAccess StockUnitDA, DBSchemaVersions? SchemaVersion, DiscountInfoList discounts, PromotionList promotions, AppliedPromotionList appliedPromotions, WarrantyList warranties, DateTime productGroupDate, List<BrandDataAccessInitialization> referenceBrandSetupList, string DBPassword, CentralizedProductFilterRuleSet centralizedProdFilterRules, WebConfiguratorContext webContext)
        {
            // Holds the same lock as ReadTable and the other locked calls, so no query can use
            // pplusConn while it is being replaced and opened here.
            lock (m_oLocker)
            {
                DatabasePath = DataBaseLocation;
                sDataBaseLocation = DataBaseLocation;
                m_sDBPassword = DBPassword;
                m_iCurrentBrandID = CurrentBrandID;
                // A null brand list becomes an empty one, so brand lookups later need no null
                // check.
                m_lBrands = AvailableBrands ?? new ZALDETIA.CommonLibrary.Brands.BrandList();
                m_oBrandInitList = referenceBrandSetupList;
                m_oProductGroupHelper = new clsProductGroupsHelper(productGroupDate);
                CentralizedProductFilterRules = centralizedProdFilterRules;
                m_dtMarkupDate = MarkupDate;
                this.StockUnitDataAccess = StockUnitDA;
                m_oQuote = Quote;
                dtEffectiveDate = EffectiveDate;
                ppl = paradigmPerformanceList;
                m_oAppConfig = AppConfig;
                m_oCacheSettings = new DataAccessCacheTimeToLiveSettings(m_oAppConfig);
                // This object cache is built for the given PK version and brand, and the window
                // set and inclusion queries below use it.
                m_oCache = new FENMEROObjectCache(PKVersion, CurrentBrandID);
                m_eWebContext = webContext;
                m_iPKVersion = PKVersion;
                m_ahPropertyBag = PropertyBag;
                // The default enum value means the caller made no choice, so
                // DeterminePKVersionAccess picks one. It runs after m_iPKVersion and the property
                // bag are set above.
                ePKDataMethod = PKDataMethod == default(PKDataMethods) ? DeterminePKVersionAccess() : PKDataMethod;
                moClassFactory = oClassFactory;
                oClientInfo = clientinfo;
                m_oAvailableDiscounts = discounts;
                m_oAvailablePromotions = promotions;
                m_oAppliedPromotions = appliedPromotions;
                m_oWarrantiesAvailable = warranties;
                this.preferences = preferences;
                sSecurityXML = SecurityXML;
                // Without client info, m_gClientID keeps whatever value it had before.
                if (oClientInfo != null)
                {
                    m_gClientID = oClientInfo.ClientID;
                }
                m_sCenterPointDB = CenterPointDB;
                oUser = UserObject;
                m_eUserType = UserType;
                m_sPKCustomSetupChargeName = PKCustomSetupChargeName;
                // The configurator name-value list is only built when a user object is given;
                // otherwise cnvList is left unchanged.
                if (oUser != null)
                {
                    cnvList = new ConfigNameValue(oUser.ConfiguratorSecurityXML);
                }
                m_iWSID = -1;

                // The provider type is found from the location string alone. The connection built
                // from it, including the password, is opened once and stays open. Every later read
                // in this class shares it.
                m_ProviderType = DBFactory.GetDataProviderType(DataBaseLocation);
                pplusConn = DBFactory.GetConnection(m_ProviderType, DBFactory.GetConnectionString(m_ProviderType, DataBaseLocation, DBPassword));
                pplusConn.Open();

                // A clone takes its settings from the original.
                m_eCurrentSchemaVersion = SchemaVersion ?? GetDBSchema(pplusConn);
                // The BackendType argument is used for a clone, for a schema older than
                // DatabaseBasedMeasurementType, or when LoadMeasurementType returns false. Because
                // of short-circuiting, LoadMeasurementType only runs for a non-clone on a new
                // enough schema, and only then can it write m_eBackendType through ref.
                if (IsClone || m_eCurrentSchemaVersion < DBSchemaVersions.DatabaseBasedMeasurementType || !LoadMeasurementType(ref m_eBackendType))
                {
                    m_eBackendType = BackendType;
                }
                // A clone skips these database reads: the business segment code, the translator
                // setup and the dimension pricing column check.
                if (!IsClone)
                {
                    // There is no lookup without a quote or with a segment of zero or less, and
                    // the code is then empty.
                    m_sBizSegmentCode = (m_oQuote != null && m_oQuote.BusinessSegment > 0) ? GetBusinessSegmentCode(m_oQuote.BusinessSegment) : "";
                    // Both the caller's flag and a schema at or above Translations are needed. For
                    // example, EnableTranslator true on an older schema gives false, and no
                    // Translator is created.
                    m_bEnableTranslator = EnableTranslator && m_eCurrentSchemaVersion >= DBSchemaVersions.Translations;
                    if (m_bEnableTranslator)
                    {
                        m_oTranslator = new Translator(sDataBaseLocation, false, m_sCenterPointDB);
                        m_oTranslator.LoadAllTranslationData(ePKDataMethod, m_eCurrentSchemaVersion);
                    }
                    m_bNewDimPricingTable = DimPricingTotalWidthAndHeightColumnExists();
                }
                // When AppConfig is null, m_bUseRaptorDB keeps its earlier value.
                if (AppConfig != null)
                {
                    m_bUseRaptorDB = AppConfig.UseRaptorDB;
                }
            }
        }

        /// <summary>
        /// The interface always sees this class as not remote. This matches the false remote flag
        /// the calls below pass to DataAccessStatic.
        /// </summary>
        bool IInternalDataAccess.RemoteMode
        {
            get { return false; }
        }

        /// <summary>
        /// This property can only be written. A non-null value of any type other than PKDataCache
        /// makes the cast throw InvalidCastException.
        /// </summary>
        public object PKDataCache
        {
            set { m_oPKDataCache = (PKDataCache)value; }
        }

        /// <summary>
        /// Each of the three product group properties first calls EnsureProductGroupsLoaded, so
        /// they always reflect the current date decision.
        /// </summary>
        public Hashtable ProductGroups
        {
            get
            {
                EnsureProductGroupsLoaded();
                return m_ProductGroups;
            }
        }

        public IDictionary<string, clsProductGroup> ProductGroupsByName
        {
            get
            {
                EnsureProductGroupsLoaded();
                return m_ProductGroupsByName;
            }
        }

        public LinkedObjectsForProductGroupsFlags UsedProductGroupObjectFilterTypes
        {
            get
            {
                EnsureProductGroupsLoaded();
                return m_UsedProductGroupObjectFilterTypes;
            }
        }

        /// <summary>
        /// Loads the product groups again when the "use product group dates" decision changed since the last load.
        /// </summary>
        private void EnsureProductGroupsLoaded()
        {
            // Product group dates are used only when all three hold: an app config is present, its
            // UseProductGroupDates flag is on, and client info is present. The client info
            // supplies the ClientID for the query.
            bool shouldUseProductGroupDates = (m_oAppConfig != null && m_oAppConfig.UseProductGroupDates && (oClientInfo != null));
            // The groups are reloaded only on the first call (the field is null) or when the
            // decision has changed since the last load. For example, with the flag on, the first
            // read queries the database and later reads with the same config reuse the result.
            if (m_UsedProductGroupDatesForProductGroupLoading == null || shouldUseProductGroupDates != m_UsedProductGroupDatesForProductGroupLoading.Value)
            {
                if (shouldUseProductGroupDates)
                {
                    // This one call fills all three fields: the table it returns, and the by-name
                    // dictionary and filter flags through its out parameters.
                    m_ProductGroups = m_oProductGroupHelper.GetAllProductGroups(pplusConn, oClientInfo.ClientID, true, out m_ProductGroupsByName, out m_UsedProductGroupObjectFilterTypes, false, m_eCurrentSchemaVersion);
                }
                else
                {
                    // With dates not in use, no query runs and all three fields become empty.
                    m_ProductGroups = new Hashtable();
                    m_ProductGroupsByName = new Dictionary<string, clsProductGroup>();
                    m_UsedProductGroupObjectFilterTypes = LinkedObjectsForProductGroupsFlags.None;
                }
                // Stores the decision, so the next call can tell whether it changed.
                m_UsedProductGroupDatesForProductGroupLoading = shouldUseProductGroupDates;
            }
        }

        public int GetCentralizedProductFilterRuleVersion()
        {
            // Gives 0 when there are no rules, whether the set is null or empty. Otherwise it
            // gives the set's own version; for example, three rules with VersionNumber 5 give 5.
            return (CentralizedProductFilterRules == null || CentralizedProductFilterRules.Count == 0) ? 0 : CentralizedProductFilterRules.VersionNumber;
        }

        [Obsolete("Avoid using brand display names from PK scripts since the brand display name and ID values can differ between environments. If needed, access the brand's display name through the Brands property on the ParadigmPlusAppConfig object instead.")]
        public string GetBrandDisplayName(int BrandID)
        {
            // Returns "Unknown" whatever the BrandID is.
            return "Unknown";
        }

        [Obsolete("Avoid using brand details from PK scripts, since the brand ID and other property values can differ between environments. If needed, access the brand's display name through the Brands property on the ParadigmPlusAppConfig object instead.")]
        public ZALDETIA.CommonLibrary.Brands.Brand GetBrand(int BrandID)
        {
            // Returns null whatever the BrandID is.
            return null;
        }

        /// <summary>
        /// Schemas before TemplateSettings are never PK vendor databases; later ones say so in the Published template setting.
        /// </summary>
        public bool IsPKVendorDatabase
        {
            get
            {
                // The result is worked out once. An older schema short-circuits, so no query runs.
                // When there is no row or the value is NULL, ExecuteScalar returns null,
                // Convert.ToString makes that an empty string, and the result is false.
                if (m_IsPKVendorDB == null)
                {
                    m_IsPKVendorDB = m_eCurrentSchemaVersion >= DBSchemaVersions.TemplateSettings
                        && Convert.ToString(ExecuteScalar("select Value from TemplateSettings where Name = @NAME", "@NAME", "Published")) == "1";
                }
                return m_IsPKVendorDB.Value;
            }
        }

        /// <summary>
        /// Runs a query with at most one parameter on the local database and gives its rows.
        /// </summary>
        private DataTable ReadTable(string sql, string parameterName, object value)
        {
            // The table is created outside the lock, but the command and reader on the shared
            // connection only run while the lock is held.
            DataTable table = new DataTable();
            lock (m_oLocker)
            {
                using (DbCommand cmd = DBFactory.GetCommand(m_ProviderType, sql, pplusConn))
                {
                    // A Guid value goes through the provider-specific Guid parameter. Any other
                    // value is added only when a parameter name is given; with no name and no
                    // Guid, the command runs without parameters.
                    if (value is Guid)
                    {
                        DBFactory.AddParameterGuid(cmd, parameterName, (Guid)value, m_ProviderType);
                    }
                    else if (parameterName != null)
                    {
                        DBFactory.AddParameterToCommandWithValue(cmd, parameterName, value);
                    }
                    using (DbDataReader dr = cmd.ExecuteReader())
                    {
                        // Load reads the reader to its end before the reader is disposed, so the
                        // returned table no longer depends on the connection.
                        table.Load(dr);
                    }
                }
            }
            return table;
        }

        private object ExecuteScalar(string sql, string parameterName, object value)
        {
            DataTable table = ReadTable(sql, parameterName, value);
            // Returns null both when there are no rows and when the first cell is DBNull.
            // Otherwise it returns the first column of the first row.
            return table.Rows.Count == 0 || table.Rows[0].IsNull(0) ? null : table.Rows[0][0];
        }

        /// <summary>
        /// The Guids of the first column of a query's rows.
        /// </summary>
        private ArrayList ReadColumn(string sql, string parameterName, object value)
        {
            // Each row's first column is turned into a Guid for the current provider and boxed
            // into the list. No rows give an empty ArrayList.
            return new ArrayList(ReadTable(sql, parameterName, value).Rows.Cast<DataRow>().Select(row => (object)DBFactory.GetGUID(m_ProviderType, row[0])).ToList());
        }

        public int GetLatestPKVersionNumber()
        {
            // A missing version row or a NULL value counts as version 1.
            object version = ExecuteScalar("select currentversion from version", null, null);
            return version == null ? 1 : Convert.ToInt32(version);
        }

        public Guid AddEDIWindowset(Guid ID, string Desc, string Serialization, int WSID, string EDICode, string IntegrationDBConnectionString, string CustomerItemNumber, Guid ConfiguratorVersion)
        {
            // The EDI rows go to the integration database on the server, local mode or not.
            return new RemoteDataAccess().AddEDIWindowset(ID, Desc, Serialization, WSID, EDICode, IntegrationDBConnectionString, CustomerItemNumber, ConfiguratorVersion);
        }

        [Obsolete]
        public Guid AddGroup(Guid GroupID, string Name)
        {
            return Guid.Empty;
        }

        [Obsolete]
        public void DeleteGroup(Guid GroupID)
        {
        }

        [Obsolete]
        public void DeleteStandard(Guid StandardID)
        {
        }

        [Obsolete]
        public Guid AddStandard(Guid StandardID, string Name, float Height, float Width, string StandardSerialization, Guid GroupID)
        {
            return Guid.Empty;
        }

        public KeyValuePair<string, string>[] GetExtraFields(Guid id, QuestionExtraFieldType questionType)
        {
            // Each call wraps the one shared open connection in a new OnDemandConnection for
            // DataAccessStatic.
            return DataAccessStatic.GetExtraFields(this, new OnDemandConnection(pplusConn), id, questionType);
        }

        public KeyValuePair<string, string>[] GetExtraFields(int questionIntID, QuestionExtraFieldType questionType)
        {
            return DataAccessStatic.GetExtraFields(this, new OnDemandConnection(pplusConn), questionIntID, questionType);
        }

        List<QuestionExtraField> IInternalDataAccess.GetExtraFields()
        {
            return DataAccessStatic.GetExtraFields(this, new OnDemandConnection(pplusConn));
        }

        public List<string> GetExtraFieldValues(string fieldName)
        {
            return DataAccessStatic.GetExtraFieldValues(new OnDemandConnection(pplusConn), fieldName, this);
        }

        public Dictionary<int, List<RetailProductCategoryMapping>> GetRetailProductCategoryMappings()
        {
            // The mappings are read once and kept for the life of this object. They are only
            // fetched again if the stored result is null.
            if (m_oRetailProductCategoryCache == null)
            {
                m_oRetailProductCategoryCache = DataAccessStatic.GetRetailProductCategoryMappings(pplusConn, false, m_eCurrentSchemaVersion);
            }
            return m_oRetailProductCategoryCache;
        }

        /// <summary>
        /// Flattens every category's mappings into one node list: window set id in Tag, category in PartTreeNodeID, tree id in ID.
        /// </summary>
        public TreeNodeList GetWindowSetsToRetailProductCategories()
        {
            TreeNodeList nodes = new TreeNodeList();
            // The nodes follow the order of the dictionary's values, with each category's mappings
            // kept together.
            foreach (var list in GetRetailProductCategoryMappings().Values)
            {
                nodes.AddRange(list.Select(x =>
                {
                    NormalTreeNode node = new NormalTreeNode { Tag = x.WindowSetID, PartTreeNodeID = x.CategoryID };
                    ((TreeNode)node).ID = x.TreeID;
                    return node;
                }));
            }
            return nodes;
        }

        public TreeNodeList GetProductCategoryNodes()
        {
            return DataAccessStatic.GetProductCategoryNodes(pplusConn, false, m_eCurrentSchemaVersion, m_bEnableTranslator, m_oTranslator, ConfiguratorImagesPath, CurrentBrandID);
        }

        public byte[] GetWindowSetImage(int WSID)
        {
            return DataAccessStatic.GetWindowSetImage(pplusConn, WSID, false);
        }

        public bool IsWindowSetsQuickcodesAtRoot()
        {
            // The filtered window set cache is passed by ref, so DataAccessStatic can fill or
            // replace the field that GetWindowSetImages later shares.
            return DataAccessStatic.IsWindowSetsQuickcodesAtRoot(pplusConn, false, m_eCurrentSchemaVersion, oClientInfo, oUser, m_eWebContext, ref m_FilteredWindowSetsCache, CentralizedProductFilterRules, m_ProviderType, m_oCache, m_oCacheSettings);
        }

        public ZALDETIAArrayList3 GetAllQuickCodes()
        {
            return DataAccessStatic.GetAllQuickCodes(this, new OnDemandConnection(pplusConn));
        }

        public ArrayList GetAllWindowsets()
        {
            return DataAccessStatic.GetAllWindowsets(this, new OnDemandConnection(pplusConn));
        }

        public ArrayList GetAllowedWISDs(int windowSetID)
        {
            return DataAccessStatic.GetAllowedWISDs(windowSetID, this, pplusConn);
        }

        public ArrayList GetCustomInclusions(int windowSetID, CustomLocation location)
        {
            return DataAccessStatic.GetCustomInclusions(windowSetID, location, this, pplusConn);
        }

        /// <summary>
        /// Gets a list of all the window sets for a particular tree
        /// </summary>
        public ArrayList GetWindowSets(int TreeID)
        {
            // Returns the same window sets as GetWindowSetImages(TreeID), only as an ArrayList.
            return GetWindowSetImages(TreeID).ToArrayList();
        }

        public ArrayList GetWindowSets(int TreeID, int WSID)
        {
            return GetWindowSetImages(TreeID, WSID).ToArrayList();
        }

        public WindowSetImagesList GetWindowSetImages(int TreeID)
        {
            // A null restriction means the tree's window sets are not narrowed by id.
            return GetWindowSetImages(TreeID, (HashSet<int>)null);
        }

        public WindowSetImagesList GetWindowSetImages(int treeID, int wsid)
        {
            // The window sets that the inclusion query returns for this wsid become the
            // restriction set. That query goes through m_oCache with the configured lifetimes.
            return GetWindowSetImages(treeID, DataAccessStatic.RunInclusionsQuery(GetInclusionsQuery(wsid), new OnDemandConnection(pplusConn), m_oCache, m_oCacheSettings));
        }

        public WindowSetImagesList GetWindowSetImages(int treeID, int wsid, CustomLocation location, bool opp)
        {
            return GetWindowSetImages(treeID, DataAccessStatic.RunInclusionsQuery(GetInclusionsQuery(wsid, location, opp), new OnDemandConnection(pplusConn), m_oCache, m_oCacheSettings));
        }

        public WindowSetImagesList GetWindowSetImages(int treeID, StackingInclusionFilterList filters)
        {
            return GetWindowSetImages(treeID, DataAccessStatic.RunInclusionsQuery(GetInclusionsQuery(filters), new OnDemandConnection(pplusConn), m_oCache, m_oCacheSettings));
        }

        /// <summary>
        /// The window sets of a tree node, restricted to the given ids when there are any.
        /// </summary>
        private WindowSetImagesList GetWindowSetImages(int treeID, HashSet<int> restrictToWindowSetIDs)
        {
            // The lock covers the shared connection and the ref cache. Reading
            // UsedProductGroupObjectFilterTypes, then ProductGroups, in the argument list may
            // reload product groups while the lock is held.
            lock (m_oLocker)
            {
                return DataAccessStatic.GetWindowSetImages(treeID, restrictToWindowSetIDs, true, sSecurityXML, m_ProviderType, new OnDemandConnection(pplusConn), m_oAppConfig,
                    UsedProductGroupObjectFilterTypes, m_oProductGroupHelper, ProductGroups, oClientInfo, oUser, m_eWebContext, m_sBizSegmentCode, m_iCurrentBrandID,
                    m_bEnableTranslator, m_oTranslator, CurrentSchemaVersion, ref m_FilteredWindowSetsCache, CentralizedProductFilterRules, m_oCache, m_oCacheSettings);
            }
        }

        /// <summary>
        /// NumberHigh * (NumberWide - 1) copies of the window set's vertical mull, one per spacer between adjacent units.
        /// </summary>
        public object GetWindowSetVMulls(int WSID, int NumberWide, int NumberHigh)
        {
            lock (m_oLocker)
            {
                // Example: 3 wide and 2 high give 2 * (3 - 1) = 4 mulls. Math.Max stops a
                // NumberWide of 0 from giving a negative count; for instance 2 * (0 - 1) = -2
                // becomes 0.
                int NumberSpacers = Math.Max(0, NumberHigh * (NumberWide - 1));
                MullList ToReturn = new MullList(NumberWide * NumberHigh);
                for (int counter = 0; counter < NumberSpacers; counter++)
                {
                    // GetWindowSetVMull is called once per spacer. Null results are skipped, so
                    // the list can hold fewer than NumberSpacers mulls.
                    Mull newMull = (Mull)GetWindowSetVMull(WSID);
                    if (newMull != null)
                    {
                        ToReturn.Add(newMull);
                    }
                }
                return ToReturn;
            }
        }

        /// <summary>
        /// Walks the whole tree from root parent 0 and collects every window set in a single flat list.
        /// </summary>
        public NameIDList GetAllWindowsetsInTree()
        {
            // BuildWindowSetList calls ReadTable, which takes this same lock again. That works
            // because a C# lock can be re-entered by the thread that already holds it.
            lock (m_oLocker)
            {
                NameIDList windowsetsInTree = new NameIDList();
                BuildWindowSetList(0, windowsetsInTree);
                return windowsetsInTree;
            }
        }

        /// <summary>
        /// Depth first: the window sets of the children come before the node's own.
        /// </summary>
        private void BuildWindowSetList(int parentID, NameIDList windowsets)
        {
            // Children are visited in TreeOrder and each node's window sets follow in fldOrder.
            // Example: root 0 with child 10, which has child 11, gives the sets of 11, then 10,
            // then tree id 0. The recursion goes as deep as the tree.
            foreach (DataRow child in ReadTable("select ID from tree where Parent = @Parent order by TreeOrder", "@Parent", parentID).Rows)
            {
                BuildWindowSetList(Convert.ToInt32(child[0]), windowsets);
            }
            foreach (DataRow row in ReadTable("select WindowSetID, Name from WindowSets where TreeID = @TreeID order by fldOrder", "@TreeID", parentID).Rows)
            {
                windowsets.Add(new NameID() { ID = Convert.ToInt32(row[0]), Name = Convert.ToString(row[1]) });
            }
        }

        /// <summary>
        /// WindowInfo items for the units allowed inside unit WID, sorted by window id.
        /// </summary>
        public ArrayList GetAllowedWIDs(int WID)
        {
            // Unlike GetAllWindows, these names are not translated.
            return ReadWindowInfos(ReadTable("select CustomUnitInclusions.WindowIncluded, windows.name from CustomUnitInclusions inner join windows on windows.windowid = CustomUnitInclusions.WindowIncluded where CustomUnitInclusions.windowid = @WindowID order by windows.windowid", "@WindowID", WID), false);
        }

        public ArrayList GetAllWindows()
        {
            return ReadWindowInfos(ReadTable("select windowid, name from windows order by windowid", null, null), true);
        }

        private ArrayList ReadWindowInfos(DataTable table, bool translate)
        {
            ArrayList windows = new ArrayList();
            foreach (DataRow row in table.Rows)
            {
                WindowInfo windowInfo = new WindowInfo();
                windowInfo.WindowID = Convert.ToInt32(row[0]);
                windowInfo.WindowName = (string)row[1];
                if (translate)
                {
                    // The translation is looked up in the Windows table by the window id as text
                    // and the Name column. It only applies when the translator is enabled.
                    windowInfo.WindowName = DataAccessStatic.Translate(windowInfo.WindowName, TranslationTables.Windows, windowInfo.WindowID.ToString(), "Name", m_bEnableTranslator, m_oTranslator);
                }
                windows.Add(windowInfo);
            }
            return windows;
        }

        /// <summary>
        /// The question sets of one standard group, from its five link tables. A failing query leaves what was read before it.
        /// </summary>
        public object GetStandardGroup(Guid GroupID)
        {
            StandardGroupQuestions oStandardGroupQuestionInfo = new StandardGroupQuestions();
            oStandardGroupQuestionInfo.GroupID = GroupID;
            try
            {
                // The queries run in this order, and each fills its list right away. For example,
                // a failure at the wrap question query leaves Questions and Dimensions filled and
                // the two grille lists empty.
                oStandardGroupQuestionInfo.Questions.AddRange(ReadColumn("select questionid from WindowStandardGroupToQuestion where groupid = @GroupID", "@GroupID", GroupID));
                oStandardGroupQuestionInfo.Dimensions.AddRange(ReadColumn("select DimensionID from WindowStandardGroupToDimension where groupid = @GroupID", "@GroupID", GroupID));
                oStandardGroupQuestionInfo.WrapQuestions.AddRange(ReadColumn("select QuestionID from WindowStandardGroupToWrapQuestion where groupid = @GroupID", "@GroupID", GroupID));
                ReadGrilleQuestions(oStandardGroupQuestionInfo.GrilleAppQuestions, "select QuestionID, GAI from WindowStandardGroupToGAQuestion where groupid = @GroupID order by GAI", GroupID);
                ReadGrilleQuestions(oStandardGroupQuestionInfo.GrillePatternQuestions, "select QuestionID, GPI from WindowStandardGroupToGPQuestion where groupid = @GroupID order by GPI", GroupID);
            }
            catch { }
            return oStandardGroupQuestionInfo;
        }

        /// <summary>
        /// Groups the rows (question, grille index), sorted by index, into one StandardGrilleQuestion per index.
        /// </summary>
        private void ReadGrilleQuestions(ZALDETIAArrayList target, string sql, Guid GroupID)
        {
            // Example rows (q1,1), (q2,1), (q3,2) give two entries: index 1 with q1 and q2, and
            // index 2 with q3. This relies on the SQL sorting by index; unsorted rows would start
            // a new entry each time the index changes.
            StandardGrilleQuestion oGrilleInfo = null;
            foreach (DataRow dr in ReadTable(sql, "@GroupID", GroupID).Rows)
            {
                if (oGrilleInfo == null || oGrilleInfo.ID != Convert.ToInt32(dr[1]))
                {
                    oGrilleInfo = new StandardGrilleQuestion();
                    oGrilleInfo.ID = Convert.ToInt32(dr[1]);
                    target.Add(oGrilleInfo);
                }
                oGrilleInfo.Questions.Add(DBFactory.GetGUID(m_ProviderType, dr[0]));
            }
        }

        public ArrayList GetStandardGroups(int iWindowID)
        {
            try
            {
                // Any failure, such as a failing query, gives an empty list instead of an
                // exception.
                return ReadColumn("select GroupID from WindowStandardGroups where WindowID = @WindowID", "@WindowID", iWindowID);
            }
            catch
            {
                return new ArrayList();
            }
        }

        public ArrayList GetWindowSetStandardGroups(int iWindowSetID)
        {
            // Unlike GetStandardGroups, a failure here is not caught and reaches the caller.
            return ReadColumn("select GroupID from WindowSetStandardGroup where WindowSetID = @WindowSetID", "@WindowSetID", iWindowSetID);
        }

        public object GetWindowSetStandardGroup(Guid gGroupID)
        {
            StandardGroupQuestions result = new StandardGroupQuestions();
            result.GroupID = gGroupID;
            try
            {
                // A failing query is swallowed, and the result then has only its GroupID and no
                // dimensions.
                result.Dimensions.AddRange(ReadColumn("select DimensionID from WindowSetStandardGroupToDimension where groupid = @GroupID", "@GroupID", gGroupID));
            }
            catch { }
            return result;
        }

        public string GetWindowsetStandardGroupName(Guid GroupID)
        {
            // No row or a NULL name gives an empty string.
            return (string)ExecuteScalar("select groupname from WindowSetStandardGroup where GroupID = @GroupID", "@GroupID", GroupID) ?? "";
        }

        public DataSet GetAllNonConfiguredItems()
        {
            DataSet oDS = new DataSet();
            // Takes every column. The table is then named, so callers can find it in the DataSet
            // by name.
            oDS.Tables.Add(ReadTable("select * from NonConfiguredItems", null, null));
            oDS.Tables[0].TableName = "NonConfiguredItems";
            return oDS;
        }

        /// <summary>
        /// Finds a quick code in the window set standards, then the group standards (misc items), then the unconfigured and
        /// the fully configured quick codes; the first source with a row wins. Null when none has it or its window set is filtered.
        /// </summary>
        public QuickCode GetQuickCode(string QuickCode)
        {
            QuickCode qc = null;
            // A null code is searched as an empty string, but the fully configured branch copies
            // the original argument, which may be null.
            string code = QuickCode ?? string.Empty;
            // Each later source is queried only when the one before it returned no rows. The
            // assignment inside each else-if condition both reads the next table and tests it.
            DataTable table = ReadTable("select standardid, quickcode, WSID from WindowsetStandards where quickcode = @QuickCode", "@QuickCode", code);
            if (table.Rows.Count > 0)
            {
                qc = NewQuickCode(table, "QuickCode", "StandardID", "WSID", QuickCodeTypes.WindowsetXML);
            }
            else if ((table = ReadTable("select standardid, quickcode, WSID, Height, Width, numberwide from WindowsetStandards2 where quickcode = @QuickCode", "@QuickCode", code)).Rows.Count > 0)
            {
                qc = NewQuickCode(table, "QuickCode", "StandardID", "WSID", QuickCodeTypes.WindowSetNoXML);
                // Only WindowsetStandards2 rows carry a size and a count across, so only this
                // branch sets Height, Width and NumberWide.
                qc.Height = Convert.ToSingle(table.Rows[0]["Height"]);
                qc.Width = Convert.ToSingle(table.Rows[0]["Width"]);
                qc.NumberWide = Convert.ToInt32(table.Rows[0]["NumberWide"]);
            }
            else if ((table = ReadTable("select id, code, stopatlayout, Windowsetid, numberwide from QuickCode where code = @QuickCode", "@QuickCode", code)).Rows.Count > 0)
            {
                qc = NewQuickCode(table, "Code", "ID", "WindowSetID", QuickCodeTypes.Normal);
                // Only QuickCode rows carry StopAtLayout, so this branch overwrites the false
                // default set in NewQuickCode.
                qc.StopAtLayout = Convert.ToBoolean(table.Rows[0]["StopAtLayout"]);
                qc.NumberWide = Convert.ToInt32(table.Rows[0]["NumberWide"]);
            }
            else if ((table = ReadTable("select id from FullyConfiguredQuickCodes where QuickCode = @QuickCode", "@QuickCode", code)).Rows.Count > 0)
            {
                // Fully configured codes have no code or window set columns here, so null column
                // names are passed and WSID stays at its default.
                qc = NewQuickCode(table, null, "ID", null, QuickCodeTypes.FullyConfigured);
                qc.Code = QuickCode;
            }

            if (qc != null)
            {
                // Every quick code found is tagged with the current brand.
                qc.BrandID = m_iCurrentBrandID;
                // Fully configured codes skip the filter check. Any other code whose window set is
                // among the filtered ids is dropped, and the method returns null.
                if (qc.QuickCodeType != QuickCodeTypes.FullyConfigured && GetFilteredWindowSetIDs().Contains(qc.WSID))
                {
                    qc = null;
                }
            }
            return qc;
        }

        /// <summary>
        /// A quick code from the last row of a lookup (as the server's reader loop leaves it).
        /// </summary>
        private QuickCode NewQuickCode(DataTable table, string codeColumn, string idColumn, string wsidColumn, QuickCodeTypes type)
        {
            // When several rows share the code, the last row wins. For example, two matches give
            // Rows[1].
            DataRow row = table.Rows[table.Rows.Count - 1];
            QuickCode qc = new QuickCode();
            qc.QuickCodeType = type;
            qc.StopAtLayout = false;
            if (codeColumn != null)
            {
                qc.Code = Convert.ToString(row[codeColumn]);
            }
            // A NULL id column leaves ID at its default value.
            if (!row.IsNull(idColumn))
            {
                qc.ID = DBFactory.GetGUID(m_ProviderType, row[idColumn]);
            }
            // WSID is only read when the caller names a column for it.
            if (wsidColumn != null)
            {
                qc.WSID = Convert.ToInt32(row[wsidColumn]);
            }
            return qc;
        }
    }
}
