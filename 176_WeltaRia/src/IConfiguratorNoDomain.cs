/*
 * Declares the typed form of the configurator contract: where IConfigurator passes strings, these
 * members take objects such as clsLineItemMaster, BrandList, GlobalChangesParameters and
 * clsQuotation. It adds brand-keyed lookup queries that return NameGuidValueList, NameIDList or
 * InTreeList results. It also has members that hand out and accept an untyped PK data cache, and
 * initialization entry points that take parameter objects. The file also declares the
 * LocalDataAccessTypes enum used by both configurator interfaces. It declares
 * IConfiguratorNoDomainExtentions as well, which repeats two setters and adds a Quote setter.
 */
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.CommonLibrary.CentralizedProductFiltering;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.PerformanceData;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.StockUnits;
using WeltaRia.Log;
using WeltaRia.ProgrammingPoints;
using ZALDETIA.User;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Xml.Linq;

namespace WeltaRia
{
    public interface IConfiguratorNoDomain
    {
        #region Properties
        bool UseRaptorDBForTestPK { get; set; }

        void AddBrandPKVersion(int brandID, int version);

        bool RunNomenclaturePKTest { get; set; }
        NomenclaturePKTestResultData NomenclaturePKTestData { get; }

        bool CanAddParts { get; set; }

        //method to return brand info does not depend on domain configurator
        BrandList GetBrands(BrandList lBrands, bool AllowPKModifications);

        List<int> BrandsAllowed { get; set; }
        int CurrentBrandID { get; set; }

        /// <summary>
        /// Takes brand IDs as a List&lt;int&gt;, where the string-based interface takes an int
        /// array and returns the grid configuration serialized.
        /// </summary>
        List<AssessmentTQGridConfiguration> GetAssessmentGridConfiguration(List<int> brands);

        /// <summary>
        /// Returns Guid?, so a caller must check HasValue before using the result;
        /// GetQuestionGroupForWrappingQuestion has the same shape.
        /// </summary>
        Guid? GetQuestionGroupForWindowQuestion(Guid QuestionID, Int32 BrandID);

        /// <summary>
        /// Int32 and int are the same type, so the brand queries below accept the same brand ID
        /// whichever spelling they use. The window and wrapping answer queries take a Guid, while
        /// GetMullExtensibleAnswersForBrand takes an Int32 question ID.
        /// </summary>
        NameGuidValueList GetWindowQuestionGroupsForBrand(Int32 BrandID);

        NameGuidValueList GetWindowQuestionsForBrand(Guid GroupID, Int32 BrandID);

        NameGuidValueList GetWindowAnswersForBrand(Guid QuestionID, Int32 BrandID);

        SeriesWindowSetInfoList GetSeriesForBrand(Int32 BrandID);

        NameGuidValueList GetWrappingQuestionGroupsForBrand(Int32 BrandID);

        NameGuidValueList GetWrappingQuestionsForBrand(Guid GroupID, Int32 BrandID);

        InTreeList GetProductCategoriesForBrand(int brandID);

        InTreeList GetSeriesFamiliesForBrand(int brandID);

        NameGuidValueList GetWrappingAnswersForBrand(Guid WrappingQuestionID, Int32 BrandID);

        Guid? GetQuestionGroupForWrappingQuestion(Guid QuestionID, Int32 BrandID);

        NameGuidValueList GetWindowsetQuestionsForBrand(Int32 BrandID);

        NameGuidValueList GetWindowsetAnswersForBrand(Guid QuestionID, Int32 BrandID);
        NameGuidValueList GetGrilleAppQuestionsForBrand(Int32 BrandID);

        NameGuidValueList GetGrilleAppAnswersForBrand(Guid QuestionID, Int32 BrandID);

        /// <summary>
        /// Grille apps and patterns come back as NameIDList, while grille app questions and answers
        /// use NameGuidValueList.
        /// </summary>
        NameIDList GetGrilleAppsForBrand(Int32 BrandID);

        NameIDList GetGrillePatternsForBrand(Int32 BrandID);

        /// <summary>
        /// Unlike the other mull queries this also needs an Orientation int, and GetMullTypes takes
        /// no brand at all.
        /// </summary>
        NameIDList GetMullsForBrand(Int32 BrandID, Int32 Orientation);

        NameGuidValueList GetMullValuesForBrand(Int32 BrandID);

        NameIDList GetMullTypes();

        NameIDList GetMullExtensibleQuestionsForBrand(Int32 BrandID);

        NameIDList GetMullExtensibleAnswersForBrand(Int32 QuestionID, Int32 BrandID);

        NameGuidValueList GetWindowDimensionsForBrand(Int32 BrandID);

        NameGuidValueList GetWindowDimensionAnswersForBrand(Guid WindowDimensionID, Int32 BrandID);

        NameGuidValueList GetWindowsetDimensionsForBrand(Int32 BrandID);

        NameGuidValueList GetWindowsetDimensionAnswersForBrand(Guid DimensionID, Int32 BrandID);

        InTreeList GetProductTreeForBrand(Int32 BrandID);


        WarrantyList WarrantiesAvailable { set; }
        WebConfiguratorContext WebContext { get; set; }
        DateTime LastModified { set; }
        /// <summary>
        /// The PK data cache is typed as object throughout: GetPKDataCache returns one, and the
        /// PKDataCache setter and RunFirstLoadInitialization take one. The compiler therefore does
        /// not check that a value passed in is one these getters produced.
        /// </summary>
        object PKDataCache { set; }
        object GetPKDataCache(string pkCacheMRUInformationFilePath);
        /// <summary>
        /// Adds a list of PKDLLTypes to exclude and an allowLimitedCache flag to the MRU file path
        /// that the plain cache getter takes.
        /// </summary>
        object GetPKDataCacheWithSpecifiedCacheExclusions(List<PKDLLTypes> PKCacheExclusions, string pkCacheMRUInformationFilePath, bool allowLimitedCache);
        WeltaRia.Log.LogUtility CallerVerboseDebugLog { get; set; }
        Guid CurrentVersion { get; set; }
        int CurrentVersionNumber { get; set; }
        Guid ConfiguratorID { get; set; }
        string UserXML { get; set; }
        int PKVersionNumber { get; set; }
        int CompiledPKDLLType { set; }
        /// <summary>
        /// These are typed counterparts of IConfigurator's string setters: an Icon instead of
        /// AppIconImage, and then application configuration, discounts and promotions as objects,
        /// all set-only here.
        /// </summary>
        System.Drawing.Icon AppIcon { set; }

        clsApplicationConfiguration AppConfigNoDomain { set; }
        DiscountInfoList AvailableDiscountsNoDomain { set; }
        PromotionList AvailablePromotionsNoDomain { set; }
        void SetPKVendorConfiguratorDataNoDomain(string vendorBackendName, ConfiguratorInfoByPKVendor PKVendorConfiguratorData);

        bool AllowPerformanceDataToBeWritten { get; set; }
        PreferenceGroupList PreferenceGroupsConfiguration { set; }

        string Token { set; }
        #endregion Properties

        #region Methods

        #region Handlers
        #endregion Handlers

        #region Public Methods
        //used to pass data in to the configurator object
        void InitializeNoDomain(InitializeNoDomainParams initializeNoDomainParams);

        #region Path/geography
        string OperatingPath { get; set; }
        string PKPath { get; set; }
        string PrivatePath { get; set; }
        #endregion Path/geography
        ConfiguratorDataAccessModes DataAccessMode { get; set; }

        #region Configuration properties
        bool DebugMode { get; set; }
        bool KeepOverRidePricing { get; set; }
        bool KeepOverriddenCustomerPricing { get; set; }
        #endregion Configuration properties

        bool DestoryControlsInDispose { get; set; }
        int ManufacturerMeasurementType { set; }
        int UserMeasurementType { set; }
        int FractionTolerance { set; }
        bool ShowPKErrorDialog { set; }
        /// <summary>
        /// Takes PK version data as a PKDLLInfoByVersionList, where the string interface's
        /// PKVersionXML setter takes a string.
        /// </summary>
        PKDLLInfoByVersionList PKVersionXMLNoDomain { set; }
        void AddBrandConfiguraotrVersion(int brandID, Guid version);
        /// <summary>
        /// Dispose is declared directly, not inherited from IDisposable, so a using statement on
        /// this interface type does not compile.
        /// </summary>
        void Dispose();

        #region Specialized wrapper methods
        /// <summary>
        /// A ref on a class-typed parameter lets the implementation replace the caller's
        /// clsLineItemMaster with a different instance, not only change the one passed in; this
        /// applies to every ref clsLineItemMaster below.
        /// </summary>
        bool GenerateBOM(ref clsLineItemMaster lom);
        /// <summary>
        /// The creation methods below take a parameter object by value and return only a bool, so
        /// anything else they produce must reach the caller through that object or through other
        /// members of the configurator.
        /// </summary>
        bool NewLineItemMasterFromNameValuePairs(ConfiguratorLineItemMasterFromNameValuesParams Params);

        bool NewLineItemMasterSingle(ConfiguratorLineItemMasterParams Params);

        bool NewLineItemMasterMulti(ConfiguratorLineItemMasterParams Params);

        bool NewLineItemMasterFromWindowSetID(ConfiguratorLineItemMasterParams parameters);



        bool NewLineItemMasterFromQuickCode(ConfiguratorLineItemMasterParams Params);



        /// <summary>
        /// EdiData is a typed EDIConfiguratorData here but a string in IConfigurator; ErrorMessage
        /// stays a ref string in both.
        /// </summary>
        bool NewEDILineItemMaster(ref clsLineItemMaster lom, EDIConfiguratorData EdiData, ref string ErrorMessage);
        string[] GetBomItemNames(ConfiguratorBomItemTypes itemType);
        bool GetWindowsetsForPKTesting(ref NameIDList windowsets);
         bool GetAttributeListForPKTesting(ref PreferenceGroup attributes);
        /// <summary>
        /// Results is out, so the implementation must assign it on every return path, even when
        /// returning false; the four display names are ref strings it may rewrite.
        /// </summary>
        bool NewLineItemMasterFromStandardSize(int windowsetID, GlobalChangeList attributes,
            ref clsLineItemMaster lim, ref string widthDisplayName, ref string heightDisplayName, ref string nextWidthDisplayName, ref string nextHeightDisplayName, out GlobalChangesResultInfoList Results);
        bool CalculateNumberOfStandardFrameSizeAvailable(int windowsetID, ref int numberOfFrameSizeAvailable);
        
        bool NewLineItemMasterFromFrameSize(int windowsetID, GlobalChangeList attributes,
            ref clsLineItemMaster lim, ref float frameWidth, ref float frameHeight, out GlobalChangesResultInfoList results);

        /// <summary>
        /// Custom dimensions arrive as a Dictionary&lt;string, string&gt;, so each key can appear
        /// only once.
        /// </summary>
        bool NewLineItemMasterFromCustomDimension(int windowsetID, GlobalChangeList attributes,
            ref clsLineItemMaster lim, Dictionary<string, string> customDimensionsAndAnswers, out GlobalChangesResultInfoList results);

        IDictionary<string, string> GetLimitationsListForWindowset(int windowsetId);
        IEnumerable<string> GetValidWindowCallSizesForWindowset(int windowsetId,
            FrameMeasurementType measurementType, clsLineItemMaster lim);

        /// <summary>
        /// Takes an XElement and returns a clsLineItemMaster; the out dictionary maps strings to
        /// PKConversionErrorLevels and must be assigned on every return path.
        /// </summary>
        clsLineItemMaster GetLineItemMasterFromXML(XElement lineElem,
            out Dictionary<string, PKConversionErrorLevels> errors);

        #endregion Specialized Wrapper Methods

        CustomDimension GetPKTestingCustomDimensions(int windowsetId);
        bool EditLineItemMaster(ConfiguratorLineItemMasterParams Params);
        LineItemMasterList BuildLineItemMastersFromAssessment(LineItemMasterList linesToBuild,
            bool configuratorCalledFromPurchaseView);

        /// <summary>
        /// ModifyBom keeps the same signature as in IConfigurator, with a ref BOM XML string and a
        /// line item Guid.
        /// </summary>
        bool ModifyBom(ref string BomXML, Guid LineItemID);

        #region Basic Methods Maintaining Old Way
        bool LoadLineItemMaster(clsLineItemMaster lom);
        bool GetLineItemMaster(ref clsLineItemMaster lom);
        bool GetPKData(clsLineItemMaster lom, ref string Data);
        bool SetPKData(ref clsLineItemMaster lom, string Data);
        ArrayList GetPrimeContainers(clsLineItemMaster lom);

        ArrayList GetPrimeContainers(clsLineItemMaster lom, int DrawSection);

        string GetWindowGroupReportingXML(string sLIMSerialization);

        bool NewWindowGroupFromWSIDAndLayout(int WSID);
        bool ScreensRequired { set; }
        bool CalculateDPRatings { set; }
        bool ReadOnly { set; }
        bool LockMullType { set; }

        bool KeepLineNumbersOnCopy { get; set; }
        #endregion Old Way

        #region Private Accessor Functions

        bool UpdateProductKnowledge(UpdateProductKnowledgeParams oUpdateProductKnowledgeParams);
        string GetLeadTime(clsLineItemMaster lom);
        bool ValidItemCode(string Code);
        bool UpdateLineItemMasterForCopy(CallConfiguratorCopyParams copyParams);

        #region Edit Operations (Global Charges)
        bool ApplyGlobalChanges(GlobalChangesParameters Params);
        bool ApplyGlobalChangesSeries(GlobalChangesSeriesParameters Params);
        bool ApplyQuantityChange(ref clsLineItemMaster lom, float NewQuantity, ref string ErrorMessage);

        bool UpdateLineItem(ref clsLineItem olim, bool UpdatePrice);
        #endregion Edit Operations (Global Charges)

        bool NewLineItemMasterFromStockUnit(ref clsLineItemMaster oLIM);
        bool LoadNewLineItemMasterFromUnitConfig(ref clsLineItemMaster oLIM);

        /// <summary>
        /// Adds ForceSaveSKUs, which the string version lacks; both outs, a StockUnitHashCodeList
        /// and an array of clsNameValueVisibleList, must be assigned before any return.
        /// </summary>
        bool UpdateStockUnitProductKnowledge(ref clsLineItemMaster oLIM, ref string Changes, bool IgnoreChangedPKData,
            bool ForceSaveSKUs, out StockUnitHashCodeList HashCodes, out clsNameValueVisibleList[] OverridePriceModsPerLine);

        bool NewStockUnitLineItemMaster(ref clsLineItemMaster oLIM, out StockUnitHashCodeList HashCodes);

        bool EditStockUnitLineItemMaster(ref clsLineItemMaster oLIM, out StockUnitHashCodeList HashCodes);

        bool GenerateBOMForUnitConfig(ref clsLineItemMaster lom);

        TranslatorReturnCodes TranslateLineItemDescription(CallConfiguratorTranslateLineItemDescriptionParams Params);
        #endregion Private Accessor Functions

        /// <summary>
        /// Both reconstruction versions return the same PKTestingReconstructConfigurationOutput
        /// type; only the input differs, a parameter object here and a string in IConfigurator.
        /// </summary>
        PKTestingReconstructConfigurationOutput ReconstructConfiguration(UpdateProductKnowledgeParams inputParam);
        /// <summary>
        /// The line item master is passed by value here but as a ref string in IConfigurator;
        /// hashCodes is out and must be assigned on every path.
        /// </summary>
        bool DoStockUnitReverseLookup(clsLineItemMaster lineItemMaster, bool generateAllHashCodes, out StockUnitHashCodeList hashCodes);

        // Non serialized object allowinng true serialization scenarios when remoting
        clsUser UserObjNoDomain { set; }
        CentralizedProductFilterRuleSets CentralizedProductFilterRulesNoDomain { set; }
        ClientInfo ClientInfoNoDomain { set; }
        bool SpecialOrderUnit { get; set; }
        EmailMessageGroup EmailMessagesNoDomain { get; }
        LocalDataAccessTypes LocalDataAccessType { get; set; }
        ParadigmPerformanceList PerformanceInfoNoDomain { get; }
        ConfiguratorReturnCode ReturnCode { get; }
        string ReturnCodeSupplement { get; }
        DateTime EffectiveDate { set; }
        bool IsDealerQuoteLine { set; }
        DateTime MarkupDate { set; }
        int NextMinorLineNumber { set; }
        int ConfiguratorType { set; }
        ConfiguratorTypes? ParentConfiguratorType { get; set; }
        clsQuotation QuoteNoDomain { set; }
        double MaximumLineQuantity{get;set;}
        bool AllowMultiSelect{set;}
        bool AllowChangeBrandOnEdit{set;}
        bool UpdateAssessmentBasedOnConfiguration{get;set;}
        bool TestMode{set;}
        PricingVersions PricingVersion {set;}
        QuoteSpecialOrderApprovalChanges ForceQuoteSpecialOrderApproval {get;set;}
        bool EnableTranslator {get;set;}


        UserConfigurationChangeManager UserConfigurationChanges { get; set; }
        /// <summary>
        /// These are the initialization entry points: a PK cache as object, a parameter object for
        /// non-cache data, and a parameterless translations load. Nothing in their types fixes the
        /// order in which they are called.
        /// </summary>
        void RunFirstLoadInitialization(object PKCache);
        bool RunningCacheGeneration { set; }

        void RunForLoadInitializationForNonPKCacheData(InitializationForNonPKCacheDataParms param);

        void RunForLoadTranslationsData();

        ConfigurationSessionPerformanceInfo ConfigurationSessionPerformanceData { get; set; }
        
        ManufacturerMeasurementTypes GetBackendMeasurementType();

        IntPtr ParentWindowHandle { get; set; }

        string PKConformanceRulesSerialized { get; set; }

        ApplicationObject.clsApplicationObject ApplicationObject { set; }

        AProgrammingPoints ProgrammingPoints { set; }

        bool SetPreferencesOnDataAccessObject { get; set; }

        /// <summary>
        /// Parameters go in as object[] and the result comes back as object, so the compiler does
        /// not check argument counts or types, and value types are boxed.
        /// </summary>
        object RunCustomPKFunction(int libraryId, string functionName, bool createWindowgroupFromFirstParameter,object[] parameters);

        ProdNodeImageOverlayRepository ProdNodeImageOverlayRepository { set; }

      
        /// <summary>
        /// A set-only link to an IAssessmentConfiguratorController host; the configurator can be
        /// given a host, but callers cannot read it back through this interface.
        /// </summary>
        IAssessmentConfiguratorController AssessmentConfiguratorController { set; }

        #endregion Public Methods

        #endregion Methods

        /// <summary>
        /// Takes a ConfiguratorLineItemMasterParams, where IConfigurator's NewQuickProject takes a
        /// string.
        /// </summary>
        bool NewQuickProject(ConfiguratorLineItemMasterParams multiParams);
    }

    /// <summary>
    /// Values run from 0 to 5, with SqlCe at 3. Local_Unknown is an alias of None, so both equal 5,
    /// a switch cannot list both as case labels, and ToString on 5 may return either name.
    /// </summary>
    public enum LocalDataAccessTypes { Access = 0, CodeBase = 1, SQLite = 2,
        // Named by the line configurators (138: SQL CE; 107).
        SqlCe = 3, Data = 4,
        // Named by the parts configurator (099): none set yet.
        None = 5,
        // Named by 073's unit test run: none chosen yet.
        Local_Unknown = None
 }

    /// <summary>
    /// Repeats ProgrammingPoints and ApplicationObject from IConfiguratorNoDomain with identical
    /// signatures, so one public property on a class implementing both satisfies each. It adds a
    /// Quote setter alongside QuoteNoDomain.
    /// </summary>
    public interface IConfiguratorNoDomainExtentions
    {
        AProgrammingPoints ProgrammingPoints { set; }
        ApplicationObject.clsApplicationObject ApplicationObject { set; }

        clsQuotation Quote { set; }
    }
}
