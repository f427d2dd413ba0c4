/*
 * Declares a configurator contract whose data often crosses the interface as strings, ints and
 * bools. Line item masters, parameters and results are passed as strings, and many operations take
 * a ref string and return a bool. IConfiguratorNoDomain declares many of the same member names
 * with typed objects such as clsLineItemMaster in place of those strings, or has differently named
 * typed counterparts. Set-only properties let a caller push in paths, measurement types, flags and
 * serialized data that cannot be read back through this type. Get-only members such as ReturnCode,
 * EmailMessages and PerformanceInfo can be read but not assigned.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.CommonLibrary.CentralizedProductFiltering;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.PerformanceData;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.StockUnits;
using WeltaRia;
using WeltaRia.Log;
using WeltaRia.ProgrammingPoints;
using ZALDETIA.User;
using System.Drawing;

namespace WeltaRia
{
    public interface IConfigurator
    {
        #region Properties
        /// <summary>
        /// UseRaptorDBForTestPK and RunNomenclaturePKTest can be set and read back, but
        /// NomenclaturePKTestData is get-only, so callers can read it and never assign it.
        /// </summary>
        bool UseRaptorDBForTestPK {get;set;}
        bool RunNomenclaturePKTest {get;set;}
        NomenclaturePKTestResultData NomenclaturePKTestData {get;}
        bool CanAddParts {get;set;}
        List<int> BrandsAllowed{get;set;}
        int CurrentBrandID{get;set;}
        string UserObj {get;set;}
        string CentralizedProductFilterRules {get;set;}
        string ClientInfo {get;set;}
        WeltaRia.Log.LogUtility CallerVerboseDebugLog {get;set;}
        /// <summary>
        /// Takes a brand list as a string and returns a string; IConfiguratorNoDomain's GetBrands
        /// makes the same exchange with BrandList objects.
        /// </summary>
        string GetBrandsSerialized(string sBrandListSerialized, bool AllowPKModifications);
        /// <summary>
        /// Brand IDs arrive here as an int array, but as a List&lt;int&gt; in
        /// IConfiguratorNoDomain's GetAssessmentGridConfiguration.
        /// </summary>
        string GetAssessmentGridConfigurationSerialized(int[] brands);
        /// <summary>
        /// Brand versions are recorded in two ways: this method pairs a brand ID with an int, while
        /// AddBrandConfiguraotrVersion pairs it with a Guid.
        /// </summary>
        void AddBrandPKVersion(int brandID, int version);
        /// <summary>
        /// Set-only, so the warranty string can be passed in but not read back through this
        /// interface; the same holds for LastModified, AppIconImage, AppConfig and the other
        /// setters without getters.
        /// </summary>
        string WarrantiesAvailableSerialized {set;}
        CommonLibrary.WebConfiguratorContext WebContext {get;set;}
        DateTime LastModified {set;}
        Guid CurrentVersion {get;set;}
        int CurrentVersionNumber {get;set;}
        Guid ConfiguratorID {get;set;}
        string UserXML {get;set;}
        int PKVersionNumber {get;set;}
        int CompiledPKDLLType {set;}
        string AppIconImage {set;}
        string AppConfig {set;}
        string ApplicationObjectSerialized {set;}
        bool SpecialOrderUnit {get;set;}
        string AvailableDiscounts {get;set;}
        string AvailablePromotions {get;set;}
        /// <summary>
        /// Both arguments are strings keyed by a vendor backend name; the typed counterpart takes a
        /// ConfiguratorInfoByPKVendor object instead.
        /// </summary>
        void SetPKVendorConfiguratorData(string vendorBackendName, string configuratordata);
        string EmailMessages {get;}
        string Token {set;}
        LocalDataAccessTypes LocalDataAccessType {get;set;}
        string PerformanceInfo {get;}
        /// <summary>
        /// The bool results of the operations below carry only true or false. ReturnCode, a
        /// ConfiguratorReturnCode, and its string supplement are get-only members that a caller can
        /// read afterwards.
        /// </summary>
        ConfiguratorReturnCode ReturnCode {get;}
        string ReturnCodeSupplement {get;}
        DateTime EffectiveDate{set;}
        bool IsDealerQuoteLine{set;}
        DateTime MarkupDate{set;}
        int NextMinorLineNumber{set;}
        int ConfiguratorType{set;}
        /// <summary>
        /// Nullable, so null is a valid value here, unlike the set-only int ConfiguratorType.
        /// </summary>
        ConfiguratorTypes? ParentConfiguratorType{get;set;}
        int LatestVersionNumber{get;set;}
        string QuoteSerialized{get;set;}
        double MaximumLineQuantity{get;set;}
        bool AllowMultiSelect{set;}
        bool AllowChangeBrandOnEdit{set;}
        bool UpdateAssessmentBasedOnConfiguration{get;set;}
        bool TestMode{set;}
        PricingVersions PricingVersion {set;}
        QuoteSpecialOrderApprovalChanges ForceQuoteSpecialOrderApproval {get;set;}
        bool AllowPerformanceDataToBeWritten {get;set;}
        string PreferenceGroupsConfigurationXML {get;set;}
        bool EnableTranslator {get;set;}
        ConfigurationSessionPerformanceInfo ConfigurationSessionPerformanceData {get;set; }
        #endregion Properties
        /// <summary>
        /// Returns a ManufacturerMeasurementTypes value, whereas ManufacturerMeasurementType is
        /// written as a plain int and cannot be read back.
        /// </summary>
        ManufacturerMeasurementTypes GetBackendMeasurementType();
        #region Methods

        #region Handlers
        #endregion Handlers

        #region Public Methods
        IntPtr ParentWindowHandle { get; set; }
        string PKConformanceRulesSerialized { get; set; }
        bool SetPreferencesOnDataAccessObject { get; set; }
        string UserConfigurationChangesSerialized { get; set; }

        string ProdNodeImageOverlayRepositorySerialized  {set;}


        PKTestingReconstructConfigurationOutput ReconstructConfiguration(string inputParamSerialized);

        #region initialization
        void Initialize(string preferences);
        void Initialize(string preferences, string configFileOverridePath);
        int GetLatestVersionNumberWithoutInitialize();
        #endregion
        #region Path/geography
        string OperatingPath { get; set;}
        string PKPath { get; set;}
        string PrivatePath { get; set;}
        #endregion Path/geography
        ConfiguratorDataAccessModes DataAccessMode { get; set; }
        #region Configuration properties
        bool DebugMode { get; set; }
        bool KeepOverRidePricing { get; set; }
        bool KeepOverriddenCustomerPricing { get; set; }
        bool KeepLineNumbersOnCopy { get; set; }

        #endregion Configuration properties

        bool DestoryControlsInDispose { get; set; }
        string GetBOMXml(string lom);
        int ManufacturerMeasurementType { set; }
        int UserMeasurementType { set; }
        int FractionTolerance { set; }
        bool ShowPKErrorDialog { set; }
        string PKVersionXML { set; }
        void AddBrandConfiguraotrVersion(int brandID, Guid version);
        /// <summary>
        /// The interface does not derive from IDisposable, so a using statement on an
        /// IConfigurator-typed variable does not compile, and callers must call Dispose themselves.
        /// </summary>
        void Dispose();


        #region Specialized wrapper methods
        /// <summary>
        /// In these wrapper methods a ref string is both input and output: the implementation may
        /// assign a new string that the caller sees after the call, and the bool is the only return
        /// value.
        /// </summary>
        bool GenerateBOM(ref string lom);
        bool EditLineItemMaster(ref string Params);
        /// <summary>
        /// Unlike its neighbours, this returns a string instead of writing through a ref argument.
        /// </summary>
        string BuildLineItemMastersFromAssessment(string linesToBuild, bool configuratorCalledFromPurchaseView);
        bool NewLineItemMasterFromNameValuePairs(ref string param);
        bool NewLineItemMasterFromXML(ref string Params);
        bool NewLineItemMasterSingle(ref string Params);
        bool NewLineItemMasterMulti(ref string Params);
        bool NewLineItemMasterFromWindowSetID(ref string Params);
        bool NewLineItemMasterFromQuickCode(ref string Params);
        /// <summary>
        /// lom and ErrorMessage are both ref strings that the implementation may replace, while
        /// EdiData is passed by value.
        /// </summary>
        bool NewEDILineItemMaster(ref string lom, string EdiData, ref string ErrorMessage);
        string[] GetBomItemNames(ConfiguratorBomItemTypes itemType);
        /// <summary>
        /// Results is an out string, so the implementation must assign it on every return path,
        /// including a false return; the four display names are ref strings it may rewrite.
        /// </summary>
        bool NewLineItemMasterFromStandardSize(int windowsetID, string attributes, ref string lim, ref string widthDisplayName, ref string heightDisplayName, ref string nextWidthDisplayName, ref string nextHeightDisplayName, out string Results);
        bool CalculateNumberOfStandardFrameSizeAvailable(int windowsetID, ref int numberOfFrameSizeAvailable);
        bool GetWindowsetsForPKTesting(ref string windowsets);
        bool GetAttributeListForPKTesting(ref string attributes);
        #endregion Specialized Wrapper Methods


        bool ModifyBom(ref string BomXML, Guid LineItemID);

        #region Basic Methods Maintaining Old Way
        bool NewWindowGroupFromWSIDAndLayout(int WSID);
        bool LoadLineItemMaster(string lom);
        bool GetLineItemMaster(ref string lom);
        bool GetPKData(string lom, ref string Data);
        bool SetPKData(ref string lom, string Data);
        /// <summary>
        /// These overloads return a non-generic ArrayList, so elements come out as object and must
        /// be cast; the second overload adds a DrawSection int.
        /// </summary>
        ArrayList GetPrimeContainers(string lom);
        ArrayList GetPrimeContainers(string olomm, int DrawSection);

        ArrayList GetPrimeContainersFromUnitConfig(string UnitConfiguration, int DrawSection);

        string GetWindowGroupReportingXML(string sLIMSerialization);
        
        bool ScreensRequired { set; }
        bool CalculateDPRatings { set; }
        bool ReadOnly { set; }
        bool LockMullType { set; }
        #endregion Old Way

        #region Private Accessor Functions

        bool UpdateProductKnowledge(ref string sUpdateProductKnowledgeParams);
        string GetLeadTime(string lom);

        bool NewQuickProject(string multiParamsSerialized);
        bool ValidItemCode(string Code);

        bool UpdateLineItemMasterForCopy(ref string paramsSerialization);

        #region Edit Operations (Global Charges)
        bool ApplyGlobalChanges(ref string Params);
        bool ApplyGlobalChangesSeries(ref string Params);

        bool ApplyQuantityChange(ref string lom, float NewQuantity, ref string ErrorMessage);

        bool UpdateLineItem(ref string olim, bool UpdatePrice);
        /// <summary>
        /// Returns a List&lt;int&gt; and may also replace the ref line item master string.
        /// </summary>
        List<int> RemoveValueAddBranchList(ref string lineItemMaster);
        #endregion Edit Operations (Global Charges)

        bool NewLineItemMasterFromStockUnit(ref string lom);

        bool LoadNewLineItemMasterFromUnitConfig(ref string lom);
        /// <summary>
        /// HashCodes and OverridePriceModsPerLine are both out, so each must be assigned before any
        /// return; the IConfiguratorNoDomain version adds a ForceSaveSKUs flag.
        /// </summary>
        bool UpdateStockUnitProductKnowledge(ref string lom, ref string Changes, bool IgnoreChangedPKData, out string HashCodes, out string[] OverridePriceModsPerLine);

        bool NewStockUnitLineItemMaster(ref string lom, out string HashCodes);

        bool EditStockUnitLineItemMaster(ref string lom, out string HashCodes);

        bool GenerateBOMForUnitConfig(ref string lom);


        int CallAddFormForWindowsetID(ref System.Drawing.Image WindowsetDisplayImage, ref string WindowsetDisplayName);
        TranslatorReturnCodes TranslateLineItemDescription(ref string paramsSerialization);
        /// <summary>
        /// hashCodesSerialized is out and must be assigned on every return path, including a false
        /// result.
        /// </summary>
        bool DoStockUnitReverseLookup(ref string lineItemMasterSerialized, bool generateAllHashCodes, out string hashCodesSerialized);        
        #endregion Private Accessor Functions

        #endregion Public Methods
        
        #endregion Methods
    }
}
