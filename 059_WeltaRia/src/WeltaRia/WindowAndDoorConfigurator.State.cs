// The window and door configurator's own state, constructor and the IConfigurator, IConfiguratorNoDomain and A/B test
// members (the interfaces of 176 and 005), held in the way the other configurators (021, 138) hold theirs.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using ApplicationQuery.Broker;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.ABTesting;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.CommonLibrary.PerformanceData;
using ZALDETIA.CommonLibrary.Preferences;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.StockUnits;
using ZALDETIA.StockUnitDataAccess;
using ZALDETIA.User;
using WeltaRia.BusinessLogic;
using WeltaRia.Data;
using WeltaRia.Log;
using WeltaRia.ProgrammingPoints;

namespace WeltaRia
{
    /// <summary>The window and door configurator's own face (its sun room variant derives from it).</summary>
    public interface IWindowAndDoorConfigurator
    {
    }

    public partial class WindowAndDoorConfigurator
    {
        #region Fields

        /// <summary>
        /// Dispose sets this to null together with windowgroup and m_dctDataAccess, so any code
        /// that reads it after Dispose finds null.
        /// </summary>
        protected IAppDataAccess oDA;
        private MultiBrandDataAccess m_dctDataAccess;
        /// <summary>
        /// Built together with the instance, so it already exists before any setter or method of
        /// this class runs.
        /// </summary>
        protected ConfiguratorAppObject m_ConfigAppObject = new ConfiguratorAppObject();
        /// <summary>
        /// The unit in hand: the BillOfMaterials property generates its output from it, the stock
        /// unit methods compute hash codes from it, and Dispose sets it to null.
        /// </summary>
        private AWindowGroup windowgroup;
        private ConfiguratorFilePaths FilePaths;
        private TelvoTia moClassFactory;
        protected clsApplicationConfiguration m_oAppConfigCP;
        /// <summary>
        /// Raw text from the AppConfig setter, which also nulls m_oAppConfigCP; AppConfigNoDomain
        /// takes the other route and sets that parsed object directly, leaving this string
        /// unchanged.
        /// </summary>
        private string m_sAppConfigCP;
        protected clsQuotation m_oQuote;
        private clsQuotation m_oPKVendorQuote;
        private clsUser m_oUser;
        private ClientInfo oClientInfo;
        protected Icon iconAppIcon;
        private clsPreferencesList m_lPreferences;
        private Hashtable m_ahPropertyBag;
        private BrandList m_lBrands;
        private List<int> m_lBrandIdsAllowed;
        /// <summary>
        /// EditLineItemMaster and NewStockUnitLineItemMaster rebuild this as a one-item list
        /// holding m_iCurrentBrandID; EditLineItemMaster passes it to oDA.GetPreferences at its
        /// end.
        /// </summary>
        private List<int> m_lsBrandIDsUsed;
        private Dictionary<int, int> m_brandPKversions;
        private Dictionary<int, Guid> m_brandConfiguratorVersions;
        private Dictionary<int, string> m_oBrandIDToFilterReason;
        /// <summary>
        /// SetPKVendorConfiguratorDataNoDomain creates this on its first call and keys it by the
        /// upper-cased vendor backend name; until that call it is null.
        /// </summary>
        private Dictionary<string, ConfiguratorInfoByPKVendor> m_oConfiguratorInfoByPKVendor;
        private PKDLLInfoByVersionList m_alPKDLLList;
        /// <summary>
        /// The PKDataCache setter and RunFirstLoadInitialization both fill it, and each simply
        /// stores the reference it is given.
        /// </summary>
        private object m_oPKDataCache;
        private CompiledPKDLLTypes m_eCompiledPKDLLTypes;
        private PKDataMethods ePKDataMethod;
        private LocalDataAccessTypes eLocalDataAccessType;
        private IStockUnitDataAccess m_oSKUDA;
        private ParadigmPerformanceList ppl;
        private UserConfigurationChangeManager m_oUserConfigurationChanges;
        private NomenclaturePKTestResultData m_oNomenclaturePKTestData;
        private IAppDataAccess m_oTargetDataAccess;
        private Dictionary<AWindowset, TransformationMapping> m_dctFinalMappings;
        private DiscountInfoList m_AvailableDiscounts;
        private PromotionList m_AvailablePromotions;
        private AppliedPromotionList m_AppliedPromotions;
        private WarrantyList m_lWarrantiesAvailable;
        private QuoteSpecialOrderApprovalChanges m_oForceQuoteSpecialOrderApproval;
        private PricingVersions m_ePricingVersion;
        private LogUtility m_oCallerVerboseDebugLog;
        private byte[] m_btPKDatKey;
        protected ConfiguratorReturnCode m_iReturnCode;
        protected string m_sReturnCodeSupplement;
        protected string m_sToken;
        protected int m_iToken;
        private string sUserXML;
        protected int pkversionnum;
        protected int m_iCurrentBrandID;
        private int m_iPrevBrandID;
        private int m_iPrevTreeID;
        private TreeNodeDataTypes m_ePrevTreeType;
        protected int m_iNextMinorLineNumber;
        private DateTime dtEffectiveDate;
        private DateTime m_dtMarkupDate;
        private DateTime m_dtLastModifiedDate;
        protected bool bDebug;
        protected bool bReadOnly;
        protected bool bScreensRequired;
        private bool bSpecialOrderUnit;
        private bool bKeepOverRidePricing;
        private bool bCalculateDPRatings;
        private bool bLockMullType;
        private bool m_bKeepOverriddenCustomerPricing;
        private bool m_bKeepLineNumbersOnCopy;
        private bool m_bIsDealerQuoteLine;
        private bool m_bRunNomenclaturePKTesting;
        private bool m_bEnableTranslator;
        private bool m_bTestMode;
        private bool m_AllowMultiSelect;
        /// <summary>
        /// UpdateStockUnitProductKnowledge, NewStockUnitLineItemMaster and
        /// EditStockUnitLineItemMaster set this to true before they run the shared new, edit or
        /// update path.
        /// </summary>
        private bool m_NoClientStockUnits;
        private Guid configuratorID;
        /// <summary>
        /// Either SetEvaluatedABTestCodes overload replaces this whole. InitializeABTestFramework
        /// creates it empty when definitions exist but no codes were given.
        /// </summary>
        private ABTestCodeCollection m_oABTestCodes;
        private ABTestDefinitionCollection m_oABTestDefinitions;
        /// <summary>
        /// Wrapped by ConfiguratorDataBroker during A/B setup; it is null when SetBroker(Guid) was
        /// the last broker setter called.
        /// </summary>
        private IQueryBroker m_oABTestBroker;

        #endregion

        public WindowAndDoorConfigurator()
        {
            // PKVersionNumber returns -1 until a caller sets it; m_iPrevTreeID likewise starts at
            // -1 rather than the default 0.
            this.pkversionnum = -1;
            this.m_iPrevTreeID = -1;
            // Created here so the session ID that EditLineItemMaster writes into it has an object
            // to land on.
            this.ConfigurationSessionPerformanceData = new ConfigurationSessionPerformanceInfo();
            // This object must exist before the ManufacturerMeasurementType, UserMeasurementType
            // or FractionTolerance setters run, because they write into its members; until then
            // both types are imperial and the tolerance is 0.
            this.NumericDisplayParameters = new NumericDisplayParameters(ManufacturerMeasurementTypes.Imperial, ManufacturerMeasurementTypes.Imperial, 0f);
        }

        #region IConfigurator / IConfiguratorNoDomain

        public bool DebugMode { get { return bDebug; } set { bDebug = value; } }
        /// <summary>
        /// This and several setters below are write-only: the caller pushes a value in, and only
        /// this class reads the backing field.
        /// </summary>
        public bool ScreensRequired { set { bScreensRequired = value; } }
        public bool ReadOnly { set { bReadOnly = value; } }
        public bool LockMullType { set { bLockMullType = value; } }
        public bool CalculateDPRatings { set { bCalculateDPRatings = value; } }
        public bool SpecialOrderUnit { get { return bSpecialOrderUnit; } set { bSpecialOrderUnit = value; } }
        public bool KeepOverRidePricing { get { return bKeepOverRidePricing; } set { bKeepOverRidePricing = value; } }
        public bool KeepOverriddenCustomerPricing { get { return m_bKeepOverriddenCustomerPricing; } set { m_bKeepOverriddenCustomerPricing = value; } }
        public bool RunNomenclaturePKTest { get; set; }
        public NomenclaturePKTestResultData NomenclaturePKTestData { get { return m_oNomenclaturePKTestData; } }
        public bool UseRaptorDBForTestPK { get; set; }
        public bool CanAddParts { get; set; }
        public bool AllowPerformanceDataToBeWritten { get; set; }
        public bool SetPreferencesOnDataAccessObject { get; set; }
        public bool DestoryControlsInDispose { get; set; }
        public bool RunningCacheGeneration { get; set; }
        public ConfigurationSessionPerformanceInfo ConfigurationSessionPerformanceData { get; set; }
        public LogUtility CallerVerboseDebugLog { get { return m_oCallerVerboseDebugLog; } set { m_oCallerVerboseDebugLog = value; } }
        public ConfiguratorDataAccessModes DataAccessMode { get; set; }
        public LocalDataAccessTypes LocalDataAccessType { get { return eLocalDataAccessType; } set { eLocalDataAccessType = value; } }
        public Guid ConfiguratorID { get { return configuratorID; } set { configuratorID = value; } }
        public Guid CurrentVersion { get; set; }
        public int CurrentVersionNumber { get; set; }
        public int LatestVersionNumber { get; set; }
        public int PKVersionNumber { get { return pkversionnum; } set { pkversionnum = value; } }
        /// <summary>
        /// The int is cast straight to CompiledPKDLLTypes; C# keeps a number that names no member
        /// exactly as it is.
        /// </summary>
        public int CompiledPKDLLType { set { m_eCompiledPKDLLTypes = (CompiledPKDLLTypes)value; } }
        public int ConfiguratorType { set { } }
        public ConfiguratorTypes? ParentConfiguratorType { get; set; }
        public string PrivatePath { get; set; }
        public string UserXML { get { return sUserXML; } set { sUserXML = value; } }
        public DateTime LastModified { set { m_dtLastModifiedDate = value; } }
        /// <summary>
        /// Each of these three setters changes one member of NumericDisplayParameters in place, so
        /// they can run in any order and leave the other members as they were.
        /// </summary>
        public int ManufacturerMeasurementType { set { NumericDisplayParameters.BackendMeasurementType = (ManufacturerMeasurementTypes)value; } }
        public int UserMeasurementType { set { NumericDisplayParameters.DisplayMeasurementType = (ManufacturerMeasurementTypes)value; } }
        public int FractionTolerance { set { NumericDisplayParameters.FractionTolerance = value; } }
        public string PKConformanceRulesSerialized { get; set; }
        /// <summary>
        /// Reading gives null when no list is loaded; writing always discards the current list
        /// first.
        /// </summary>
        public string PreferenceGroupsConfigurationXML
        {
            get { return PreferenceGroupsConfiguration == null ? null : PreferenceGroupsConfiguration.GetSerialization(); }
            set
            {
                // Cleared first so that null or an empty string leaves no list rather than the
                // previous one; for example, writing "" and then reading gives null.
                PreferenceGroupsConfiguration = null;
                if (!string.IsNullOrEmpty(value))
                {
                    PreferenceGroupsConfiguration = new PreferenceGroupList();
                    PreferenceGroupsConfiguration.LoadSerialization(value);
                }
            }
        }
        public PreferenceGroupList PreferenceGroupsConfiguration { get; set; }
        public clsApplicationObject ApplicationObject { get; set; }
        public string ApplicationObjectSerialized { get; set; }
        public AProgrammingPoints ProgrammingPoints { get; set; }
        public IAssessmentConfiguratorController AssessmentConfiguratorController { get; set; }
        public object PKDataCache { set { m_oPKDataCache = value; } }

        /// <summary>
        /// Writing always builds a fresh clsUser and loads the text into it, so the getter returns
        /// null only while the setter has never been called.
        /// </summary>
        public string UserObj
        {
            get { return m_oUser == null ? null : m_oUser.GetSerialization(); }
            set
            {
                m_oUser = new clsUser();
                m_oUser.LoadSerialization(value);
            }
        }

        /// <summary>
        /// Same pattern as UserObj. ClientInfoNoDomain reads and writes the same field, so each
        /// route replaces what the other set.
        /// </summary>
        public string ClientInfo
        {
            get { return oClientInfo == null ? null : oClientInfo.GetSerialization(); }
            set
            {
                oClientInfo = new ClientInfo();
                oClientInfo.LoadSerialization(value);
            }
        }

        /// <summary>
        /// Write-only: it stores the text and drops any parsed configuration, including one that
        /// AppConfigNoDomain supplied earlier.
        /// </summary>
        public string AppConfig
        {
            set
            {
                m_sAppConfigCP = value;
                m_oAppConfigCP = null;
            }
        }

        /// <summary>
        /// This setter and AppIconImage both write iconAppIcon, so whichever runs later wins.
        /// </summary>
        public Icon AppIcon { set { iconAppIcon = value; } }

        public string AppIconImage
        {
            // Null or empty text clears the icon. Other text must be valid Base64, or
            // Convert.FromBase64String throws FormatException, and the decoded bytes must form an
            // icon the Icon constructor can read.
            set { iconAppIcon = string.IsNullOrEmpty(value) ? null : new Icon(new System.IO.MemoryStream(Convert.FromBase64String(value))); }
        }

        /// <summary>
        /// As with UserObj, the setter always builds a new list. AvailableDiscountsNoDomain shares
        /// m_AvailableDiscounts, so the text route and the object route see each other's writes.
        /// </summary>
        public string AvailableDiscounts
        {
            get { return m_AvailableDiscounts == null ? null : m_AvailableDiscounts.GetSerialization(); }
            set
            {
                m_AvailableDiscounts = new DiscountInfoList();
                m_AvailableDiscounts.LoadSerialization(value);
            }
        }

        /// <summary>
        /// Same as AvailableDiscounts, but over m_AvailablePromotions and
        /// AvailablePromotionsNoDomain.
        /// </summary>
        public string AvailablePromotions
        {
            get { return m_AvailablePromotions == null ? null : m_AvailablePromotions.GetSerialization(); }
            set
            {
                m_AvailablePromotions = new PromotionList();
                m_AvailablePromotions.LoadSerialization(value);
            }
        }

        /// <summary>
        /// This setter and WarrantiesAvailableSerialized both replace m_lWarrantiesAvailable;
        /// neither of them offers a getter.
        /// </summary>
        public WarrantyList WarrantiesAvailable { set { m_lWarrantiesAvailable = value; } }

        public string WarrantiesAvailableSerialized
        {
            set
            {
                m_lWarrantiesAvailable = new WarrantyList();
                m_lWarrantiesAvailable.LoadSerialization(value);
            }
        }

        /// <summary>
        /// Text entry point: it deserializes the vendor data and hands it to the object overload,
        /// so both routes store into the same dictionary.
        /// </summary>
        public void SetPKVendorConfiguratorData(string vendorBackendName, string configuratordata)
        {
            ConfiguratorInfoByPKVendor data = new ConfiguratorInfoByPKVendor();
            data.LoadSerialization(configuratordata);
            SetPKVendorConfiguratorDataNoDomain(vendorBackendName, data);
        }

        public void SetPKVendorConfiguratorDataNoDomain(string vendorBackendName, ConfiguratorInfoByPKVendor PKVendorConfiguratorData)
        {
            if (m_oConfiguratorInfoByPKVendor == null)
            {
                m_oConfiguratorInfoByPKVendor = new Dictionary<string, ConfiguratorInfoByPKVendor>();
            }
            // Keys are upper-cased, so names that differ only in case share one entry and the
            // later call replaces the earlier one. A null name fails at ToUpper with
            // NullReferenceException.
            m_oConfiguratorInfoByPKVendor[vendorBackendName.ToUpper()] = PKVendorConfiguratorData;
        }

        public void Initialize(string preferences)
        {
            // Delegates to the two-argument overload, passing null as the second argument.
            this.Initialize(preferences, null);
        }

        public int GetLatestVersionNumberWithoutInitialize()
        {
            // Returns whatever was last assigned to LatestVersionNumber, or 0 if nothing was; no
            // loading happens here.
            return this.LatestVersionNumber;
        }

        public object GetPKDataCache(string pkCacheMRUInformationFilePath)
        {
            // Both cache getters go through GeneratePKCache; this one passes no exclusions and
            // does not allow a limited cache.
            return GeneratePKCache(null, pkCacheMRUInformationFilePath, false);
        }

        public object GetPKDataCacheWithSpecifiedCacheExclusions(List<PKDLLTypes> PKCacheExclusions, string pkCacheMRUInformationFilePath, bool allowLimitedCache)
        {
            return GeneratePKCache(PKCacheExclusions, pkCacheMRUInformationFilePath, allowLimitedCache);
        }

        public void RunFirstLoadInitialization(object PKCache)
        {
            // Stores the cache reference exactly as the PKDataCache setter does.
            m_oPKDataCache = PKCache;
        }

        public void RunForLoadInitializationForNonPKCacheData(InitializationForNonPKCacheDataParms param)
        {
        }

        public void Dispose()
        {
            // The controls are found by the thread's windows, which only Windows' User32 enumerates.
            if (DestoryControlsInDispose && Environment.OSVersion.Platform == PlatformID.Win32NT)
            {
                WinFormsHelper.Cleanup();
            }
            // Only these three references are released; every other field, including the A/B test
            // state and loaded lists, keeps its value.
            windowgroup = null;
            m_dctDataAccess = null;
            oDA = null;
        }

        #endregion

        #region A/B tests

        /// <summary>
        /// The object overloads store the references as given; the byte[] overloads below build new
        /// collections instead.
        /// </summary>
        public void SetEvaluatedABTestCodes(ABTestCodeCollection evaluatedCodes) { m_oABTestCodes = evaluatedCodes; }
        public void SetABTestDefinitions(ABTestDefinitionCollection definitions) { m_oABTestDefinitions = definitions; }
        public void SetBroker(IQueryBroker broker) { m_oABTestBroker = broker; }
        public ABTestCodeCollection GetEvaluatedTestCodes() { return m_oABTestCodes; }

        public void SetEvaluatedABTestCodes(byte[] evaluatedCodes)
        {
            // A fresh collection is created before the merge, so codes from an earlier call are
            // dropped rather than combined with the new ones.
            m_oABTestCodes = new ABTestCodeCollection();
            m_oABTestCodes.Merge(evaluatedCodes);
        }

        public void SetABTestDefinitions(byte[] definitions)
        {
            // Likewise replaces any earlier definitions with the ones loaded from the bytes.
            m_oABTestDefinitions = new ABTestDefinitionCollection();
            m_oABTestDefinitions.LoadBinarySerialization(definitions);
        }

        // The caller serves its broker under this ID to the other domain; with no client of that server here the tests
        // are evaluated without a broker.
        public void SetBroker(Guid brokerID) { m_oABTestBroker = null; }

        /// <summary>
        /// Null while no codes have been set. Once InitializeABTestFramework has created an empty
        /// collection, this returns that collection's serialization.
        /// </summary>
        public byte[] GetSerializedEvaluatedTestCodes() { return m_oABTestCodes == null ? null : m_oABTestCodes.GetBinarySerialization(); }

        /// <summary>Hands the data access an evaluator of the quote's A/B tests over a broker that knows its current products.</summary>
        private void InitializeABTestFramework(IAppDataAccess dataAccess)
        {
            // With no data access or no definitions there is nothing to hook or evaluate, so no
            // evaluator is installed. Missing codes alone do not stop setup.
            if (dataAccess == null || m_oABTestDefinitions == null)
            {
                return;
            }
            if (m_oABTestCodes == null)
            {
                m_oABTestCodes = new ABTestCodeCollection();
            }
            // m_oABTestBroker may be null here, for example after SetBroker(Guid); it is wrapped
            // either way.
            ConfiguratorDataBroker broker = new ConfiguratorDataBroker(m_oABTestBroker);
            // The same broker goes into both the state and the evaluator, so the context the
            // callbacks set on it is the context the evaluator reads.
            ABTestStateForDataAccess state = new ABTestStateForDataAccess(broker, new ABTestEvaluator(m_oABTestCodes, m_oABTestDefinitions, broker));
            // Each callback gets the state back as an object and sets the broker's context to the
            // given windowset and window before asking about the code. The first callback checks
            // test codes and the second checks action codes.
            dataAccess.SetABTestCodeEvaluator(state,
                (s, windowset, window, code) => { ABTestStateForDataAccess st = (ABTestStateForDataAccess)s; st.Broker.UpdateContext(windowset, window); return st.Evaluator.IsTestCodeActive(code); },
                (s, windowset, window, code) => { ABTestStateForDataAccess st = (ABTestStateForDataAccess)s; st.Broker.UpdateContext(windowset, window); return st.Evaluator.IsActionCodeActive(code); });
        }

        #endregion

        /// <summary>The bill of materials of the unit in hand, generated from its window group (073's unit test run reads it).</summary>
        public string BillOfMaterials { get { return GetConvertor().GenerateBOMXml(windowgroup); } }
    }
}
