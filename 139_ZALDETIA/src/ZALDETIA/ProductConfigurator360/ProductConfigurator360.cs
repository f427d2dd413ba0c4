/*
 * Implements the host's IConfigurator contract on a MarshalByRefObject, so a host in another
 * application domain reaches it through a proxy. Many members return fixed values or accept a
 * setting without storing it. The members that keep state hold the serialized quote and its parsed
 * clsQuotation, the client info, the user object, the read-only flag, and the line-number, version
 * and quantity defaults. Line data travels as serialized strings: the methods that edit it
 * deserialize the incoming string, adjust the object, and write a new serialization back through
 * the ref parameter. UserObj has to be set before Initialize, and ClientInfo before it is read,
 * because those members build their objects from values stored earlier.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.PerformanceData;
using WeltaRia;
using Quotation = ZALDETIA.CommonLibrary.Quotation;
using Preferences = ZALDETIA.CommonLibrary.Preferences;
using Log = WeltaRia.Log;

namespace ZALDETIA.ProductConfigurator360
{
    /// <summary>
    /// Deriving from MarshalByRefObject means a caller in another AppDomain gets a proxy, and every
    /// call runs in the domain that created the instance rather than on a copy.
    /// </summary>
    public class ProductConfigurator360 : MarshalByRefObject, IConfigurator
    {
        private string m_sAppConfigCP;
        private string sprivatepath;
        private bool bReadOnly;
        private User.clsUser m_oUser;

        public bool UseRaptorDBForTestPK { get; set; }
        public bool RunNomenclaturePKTest { get; set; }
        public NomenclaturePKTestResultData NomenclaturePKTestData { get { return null; } }
        public bool CanAddParts { get; set; }
        public bool IsBackupMode { get; set; }
        public List<int> BrandsAllowed
        {
            get { return null; }
            set { /* do nothing */ }
        }
        public int CurrentBrandID
        {
            get { return 0; }
            set { /* do nothing */ }
        }
        public Log.LogUtility CallerVerboseDebugLog { get; set; }
        public string WarrantiesAvailableSerialized
        {
            get { return null; }
            set { /* do nothing */ }
        }
        public WebConfiguratorContext WebContext { get; set; }

        /// <summary>
        /// Starting minor line number; it stays 1 until the host writes NextMinorLineNumber.
        /// </summary>
        private int m_iNextMinorLineNumber = 1;

        /// <summary>
        /// Backs both LatestVersionNumber and GetLatestVersionNumberWithoutInitialize, so a fresh
        /// instance reports 1 through either member until the host sets a value.
        /// </summary>
        private int m_iLatestVersionNumber = 1;

        #region Properties

        public DateTime LastModified { set { /* do nothing */ } }

        public Guid CurrentVersion
        {
            get; set;
        }

        public int CurrentVersionNumber
        {
            get; set;
        }

        public Guid ConfiguratorID
        {
            get; set;
        }

        public string UserXML
        {
            get; set;
        }

        public int PKVersionNumber
        {
            get; set;
        }

        public int CompiledPKDLLType
        {
            set { /* do nothing */ }
        }

        public System.Drawing.Icon AppIcon
        {
            set { /* do nothing */ }
        }
        public string AppIconImage
        {
            set { /* do nothing */ }
        }
        public string AppConfig
        {
            // This setter is the only writer of m_sAppConfigCP; there is no getter, so the host
            // cannot read the value back through this property.
            set
            {
                m_sAppConfigCP = value;
            }
        }

        public string ApplicationObjectSerialized
        {
            get; set;
        }
        public string AvailableDiscounts
        {
            get { return null; }
            set { /* do nothing */ }
        }
        public string AvailablePromotions
        {
            get { return null; }
            set { /* do nothing */ }
        }

        public string Token
        {
            set { /* do nothing */ }
        }

        /// <summary>
        /// Path the host uses internally.  Not required in this implementation.
        /// </summary>
        public string OperatingPath
        {
            get; set;
        }
        /// <summary>
        /// Set by the host to determine their config file path.
        /// </summary>
        public string PKPath
        {
            get; set;
        }
        /// <summary>
        /// This sets the path for PK because on the host it is prepended to the PK directory.
        /// </summary>
        public string PrivatePath
        {
            get { return sprivatepath; }
            // Every assignment stores the path and then calls
            // PrivateBinPathManager.AddPrivateBinPath, once per assignment, but the getter returns
            // only the most recent value.
            set
            {
                sprivatepath = value;

                PrivateBinPathManager.AddPrivateBinPath(sprivatepath);
            }
        }

        public ConfiguratorDataAccessModes DataAccessMode
        {
            get; set;
        }
        public bool DebugMode
        {
            get; set;
        }
        public bool KeepOverRidePricing
        {
            get; set;
        }
        public bool KeepOverriddenCustomerPricing
        {
            get; set;
        }
        public bool DestoryControlsInDispose
        {
            get; set;
        }


        public int ManufacturerMeasurementType { set { /* do nothing */ } }
        public int UserMeasurementType { set { /* do nothing */ } }
        public int FractionTolerance { set { /* do nothing */ } }
        public bool ShowPKErrorDialog { set { /* do nothing */ } }
        public string PKVersionXML { set { /* do nothing */ } }
        public bool ScreensRequired { set { /* do nothing */ } }
        public bool CalculateDPRatings { set { /* do nothing */ } }

        /// <summary>
        /// The flag is kept in bReadOnly; the property has no getter.
        /// </summary>
        public bool ReadOnly { set { bReadOnly = value; } }

        public bool LockMullType { set { /* do nothing */ } }
        public bool KeepLineNumbersOnCopy
        {
            get; set;
        }
        public string UserObj { get; set; }

        public string CentralizedProductFilterRules { get; set; }

        public string ClientInfo
        {
            get
            {
                // Serializes the object the setter built, so the host must assign ClientInfo
                // before reading it.
                return m_oClientInfo.GetSerialization();
            }
            set
            {
                // Each write replaces the previous ClientInfo with a new object loaded from the
                // new serialization instead of merging into the old one.
                m_oClientInfo = new ClientInfo();
                m_oClientInfo.LoadSerialization(value);
            }
        }
        public bool SpecialOrderUnit
        {
            get { return false; }
            set
            {
                // do nothing
            }
        }
        public string EmailMessages
        {
            // Every read serializes a newly created EmailMessageGroup, so the result carries no
            // state from earlier reads or calls.
            get { return new EmailMessageGroup().GetSerialization(); }
        }

        public LocalDataAccessTypes LocalDataAccessType
        {
            get; set;
        }
        public string PerformanceInfo
        {
            get { return string.Empty; }
        }
        public ConfiguratorReturnCode ReturnCode
        {
            // The reported code is Normal on every call, whatever any other member did before.
            get { return ConfiguratorReturnCode.Normal; }
        }
        public string ReturnCodeSupplement
        {
            get { return null; }
        }
        public DateTime EffectiveDate
        {
            set
            {
                // do nothing
            }
        }
        public bool IsDealerQuoteLine
        {
            set
            {
                m_bIsDealerQuoteLine = value;
            }
        }
        public DateTime MarkupDate
        {
            get; set;
        }
        public int NextMinorLineNumber
        {
            set
            {
                // if no line exists, we will use this number to create the first one.
                m_iNextMinorLineNumber = value;
            }
        }
        public int ConfiguratorType
        {
            get; set;
        }
        public ConfiguratorTypes? ParentConfiguratorType
        {
            get; set;
        }
        public int LatestVersionNumber
        {
            // A plain stored value; nothing else in the class changes it, so it reads back exactly
            // what the host last wrote, or 1.
            get { return m_iLatestVersionNumber; }
            set { m_iLatestVersionNumber = value; }
        }
        private string m_sQuote;
        private Quotation.clsQuotation m_oQuote;
        public string QuoteSerialized
        {
            get
            {
                return m_sQuote;
            }
            // The raw string is kept as given, and the getter returns that same string rather than
            // re-serializing m_oQuote. The parsed clsQuotation is rebuilt from scratch on every
            // assignment.
            set 
            { m_sQuote = value;
                m_oQuote = new Quotation.clsQuotation();
                m_oQuote.LoadSerialization(m_sQuote);
            }
        }
        /// <summary>
        /// Backs MaximumLineQuantity, so a fresh instance reports a limit of 1 until the host
        /// assigns one.
        /// </summary>
        private double m_dQuantityLimit = 1;

        public bool AllowMultiSelect { set { /* do nothing */ } }

        public bool AllowChangeBrandOnEdit { get; set; }
        public bool UpdateAssessmentBasedOnConfiguration { get; set; }

        public bool TestMode { set { /* do nothing */ } }

        public PricingVersions PricingVersion { set { /* do nothing */ } }

        public QuoteSpecialOrderApprovalChanges ForceQuoteSpecialOrderApproval { get { return 0;  } set { /* do nothing */ } }

        public double MaximumLineQuantity
        {
            get { return m_dQuantityLimit; }
            set { m_dQuantityLimit = value; }
        }

        public bool AllowPerformanceDataToBeWritten { get; set; }

        public string PreferenceGroupsConfigurationXML { get; set; }

        public bool EnableTranslator { get; set; }

        public ConfigurationSessionPerformanceInfo ConfigurationSessionPerformanceData { get; set; }

        public IntPtr ParentWindowHandle { get; set; }

        public string PKConformanceRulesSerialized { get { return null; }  set { /* do nothing */ } }

        public void AddBrandConfiguraotrVersion(int brandID, Guid version)
        {
        }
        public void AddBrandPKVersion(int brandID, int version)
        {
        }

        public bool SetPreferencesOnDataAccessObject { get; set; }
        public string UserConfigurationChangesSerialized { get; set; }

        public string ProdNodeImageOverlayRepositorySerialized { get; set; }

        /// <summary>
        /// Assigned only in the ClientInfo setter, and null until that setter first runs.
        /// </summary>
        ClientInfo m_oClientInfo;
        bool m_bIsDealerQuoteLine;

        #endregion Properties

        public bool ApplyGlobalChanges(ref string Params)
        {
            return false;
        }

        public bool ApplyGlobalChangesSeries(ref string Params)
        {

            return false;
        }

        public bool ApplyQuantityChange(ref string lom, float NewQuantity, ref string ErrorMessage)
        {
            // Returns success with lom and ErrorMessage left as the caller passed them, so
            // NewQuantity is not written into the line serialization here.
            return true;

        }

        public string BuildLineItemMastersFromAssessment(string linesToBuild, bool configuratorCalledFromPurchaseView)
        {
            throw new NotImplementedException();
        }

        public bool CalculateNumberOfStandardFrameSizeAvailable(int windowsetID, ref int numberOfFrameSizeAvailable)
        {
            throw new NotImplementedException();
        }

        public int CallAddFormForWindowsetID(ref Image WindowsetDisplayImage, ref string WindowsetDisplayName)
        {
            // Returns -1 and leaves both ref arguments as the caller passed them.
            return -1;
        }
        public void Dispose()
        {
        }

        public bool DoStockUnitReverseLookup(ref string lineItemMasterSerialized, bool generateAllHashCodes, out string hashCodesSerialized)
        {
            throw new NotImplementedException();
        }

        public bool EditLineItemMaster(ref string Params)
        {
            throw new NotImplementedException();
        }

        public bool NewLineItemMasterFromNameValuePairs(ConfiguratorLineItemMasterFromNameValuesParams oParams)
        {
            return false;
        }

        public bool NewLineItemMasterFromNameValuePairs(ref string param)
        {
            return false;

        }

        public bool EditStockUnitLineItemMaster(ref string lom, out string HashCodes)
        {
            throw new NotImplementedException();
        }


        public bool GenerateBOM(ref string lom)
        {
            // Reports success with lom unchanged, so the caller's serialization passes through as
            // is.
            return true;
        }

        public bool GenerateBOMForUnitConfig(ref string lom)
        {
            throw new NotImplementedException();
        }

        public string GenerateBoneyardMatchingHashCode(string sUnitConfig, int iPKVersion, bool IncludeInactive)
        {
            return string.Empty;
        }

        public string GetAssessmentGridConfigurationSerialized(int[] brands)
        {
            return string.Empty;
        }

        public bool GetAttributeListForPKTesting(ref string attributes)
        {
            throw new NotImplementedException();
        }

        public ManufacturerMeasurementTypes GetBackendMeasurementType()
        {
            // The measurement type is fixed at Exact, independent of anything written to
            // ManufacturerMeasurementType or UserMeasurementType.
            return ManufacturerMeasurementTypes.Exact;
        }

        public string GetBOMXml(string lom)
        {
            return string.Empty;
        }

        public string GetBrandsSerialized(string sBrandListSerialized, bool AllowPKModifications)
        {
            // Echoes the caller's brand list back unchanged; AllowPKModifications has no effect on
            // the result.
            return sBrandListSerialized;
        }

        public int GetLatestVersionNumberWithoutInitialize()
        {
            // Reads the stored LatestVersionNumber directly, and Initialize does not touch it, so
            // the result is the same before and after initialization.
            return LatestVersionNumber;
        }

        public string GetLeadTime(string lom)
        {
            return null;
        }

        public bool GetLineItemMaster(ref string lom)
        {
            return true;
        }

        public string[] GetBomItemNames(ConfiguratorBomItemTypes itemType)
        {
            return null;
        }

        public bool GetPKData(string lom, ref string Data)
        {
            return false;
        }

        public ArrayList GetPrimeContainers(string lom)
        {
            // Each call returns a new empty list, never null, so callers can enumerate it without
            // a null check; the two overloads below do the same.
            return new ArrayList();
        }

        public ArrayList GetPrimeContainers(string olomm, int DrawSection)
        {
            return new ArrayList();
        }

        public ArrayList GetPrimeContainersFromUnitConfig(string UnitConfiguration, int DrawSection)
        {
            return new ArrayList();
        }

        public string GetWindowGroupReportingXML(string sLIMSerialization)
        {
            return String.Empty;
        }

        public bool GetWindowsetsForPKTesting(ref string windowsets)
        {
            throw new NotImplementedException();
        }

        public void Initialize(string preferences)
        {
            // Delegates with a null override path, so both overloads run the same code.
            Initialize(preferences, null);
        }

        public void Initialize(string preferences, string configFileOverridePath)
        {
            var prefs = new Preferences.clsPreferencesList();
            // Deserialization is skipped when preferences is null or empty, and the list stays as
            // its constructor left it.
            if (preferences != null && preferences.Length > 0)
            {
                prefs.LoadSerialization(preferences);
            }
            // Every call replaces any earlier user with a new clsUser, which is filled from
            // UserObj only when the host has already assigned a non-empty UserObj; set it after
            // Initialize and it is not loaded.
            m_oUser = new User.clsUser();
            if (UserObj != null && UserObj.Length > 0)
            {
                m_oUser.LoadSerialization(UserObj);
            }

        }

        public bool LoadLineItemMaster(string lom)
        {
            var c = new Quotation.clsLineItemMaster();
            // Any exception thrown while parsing reaches the caller; once parsing returns, the
            // method reports true.
            c.LoadSerialization(lom);

            return true;
        }

        public bool LoadNewLineItemMasterFromUnitConfig(ref string lom)
        {
            throw new NotImplementedException();
        }

        public bool ModifyBom(ref string BomXML, Guid LineItemID)
        {
            return false;
        }

        public bool NewEDILineItemMaster(ref string lom, string EdiData, ref string ErrorMessage)
        {
            return false;
        }

        public bool NewLineItemMasterFromQuickCode(ref string Params)
        {
            return false;
        }

        public bool NewLineItemMasterFromStandardSize(int windowsetID, string attributes, ref string lim, ref string widthDisplayName, ref string heightDisplayName, ref string nextWidthDisplayName, ref string nextHeightDisplayName, out string Results)
        {
            throw new NotImplementedException();
        }

        public bool NewLineItemMasterFromStockUnit(ref string lom)
        {
            throw new NotImplementedException();
        }

        public bool NewLineItemMasterFromWindowSetID(ref string Params)
        {
            throw new NotImplementedException();
        }

        public bool NewLineItemMasterFromXML(ref string Params)
        {
            return false;
        }

        public bool NewLineItemMasterMulti(ref string Params)
        {
            throw new NotImplementedException();
        }

        public bool NewLineItemMasterSingle(ref string Params)
        {
            throw new NotImplementedException();
        }

        public bool NewQuickProject(string multiParamsSerialized)
        {
            return false;
        }

        public bool NewStockUnitLineItemMaster(ref string lom, out string HashCodes)
        {
            throw new NotImplementedException();
        }

        public bool NewWindowGroupFromWSIDAndLayout(int WSID)
        {
            throw new NotImplementedException();
        }


        public PKTestingReconstructConfigurationOutput ReconstructConfiguration(string inputParamSerialized)
        {
            throw new NotImplementedException();
        }


        public List<int> RemoveValueAddBranchList(ref string lineItemMaster)
        {
            return null;
        }

        public bool SetPKData(ref string lom, string Data)
        {
            return false;
        }

        public void SetPKVendorConfiguratorData(string vendorBackendName, string configuratordata)
        {
        }

        public TranslatorReturnCodes TranslateLineItemDescription(ref string paramsSerialization)
        {
            return 0;
        }

        public bool UpdateLineItem(ref string olim, bool UpdatePrice)
        {
            throw new NotSupportedException();
        }

        public bool UpdateLineItemMasterForCopy(ref string paramsSerialization)
        {
            // The copy parameters make a round trip: parsed from the incoming string, then
            // serialized into the same ref argument, so the caller reads back this class's
            // serialization of what it sent.
            var param = new CallConfiguratorCopyParams();
            param.LoadSerialization(paramsSerialization);

            var lim = param.LineItemMaster;
            param.LineItemMaster = lim;
            paramsSerialization = param.GetSerialization();
            //return true to keep the results in the serialization
            return true;
        }

        public bool UpdateProductKnowledge(ref string sUpdatePKParams)
        {
            // Unserialize params (called LineItemMaster)
            var curParams = new UpdateProductKnowledgeParams();
            curParams.LoadSerialization(sUpdatePKParams);
            // Conformance rule results are cleared before re-serializing, so results carried in by
            // the incoming parameters are not handed back to the caller.
            curParams.SerializedConformanceRuleResults = null;
            var lim = new Quotation.clsLineItemMaster();
            // The line item master makes a round trip through clsLineItemMaster, so the
            // SerializedLineItemMaster returned inside the parameters has the form produced by
            // clsLineItemMaster.GetSerialization, not the caller's original text.
            lim.LoadSerialization(curParams.SerializedLineItemMaster);
            curParams.SerializedLineItemMaster = lim.GetSerialization();
            sUpdatePKParams = curParams.GetSerialization();
            // leave return as true.
            return true;
        }

        public bool UpdateStockUnitProductKnowledge(ref string lom, ref string Changes, bool IgnoreChangedPKData, out string HashCodes, out string[] OverridePriceModsPerLine)
        {
            throw new NotImplementedException();
        }

        public bool ValidItemCode(string Code)
        {
            return false;
        }
    }
}
