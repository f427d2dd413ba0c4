using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.PerformanceData;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia.Data;
using WeltaRia.ProgrammingPoints;
using ZALDETIA.PartsConfigurator;
using PartsConfigurator = ZALDETIA.PartsConfigurator;
using ZALDETIA.User;
using System;

namespace WeltaRia.BusinessLogic
{
    /// <summary>
    /// Class for sending parameters to ConfigurationSession prior to initialization
    /// </summary>
    public class ConfigurationSessionParameters
    {
        private ProductListSelections _initialProductListSelections;

        /// <summary>
        /// constructor
        /// </summary>
        public ConfigurationSessionParameters(clsLineItemMaster BaseLIM,
                                              clsLineItemMaster EditedLIM,
                                              ConfiguratorAppObject ConfiguratorAppObject,
                                              clsQuotation Quote,
                                              bool AllowMultiselect,
                                              bool ScreensRequired,
                                              IAppDataAccess MainDataAccess,
                                              MultiBrandDataAccess AllDataAccess,
                                              string Token,
                                              ManufacturerMeasurementTypes DisplayMeasurementType,
                                              float FractionTolerance,
                                              bool KeepOverrideDealerPricing,
                                              bool KeepOverrideCustomerPricing,
                                              ConfiguratorVersionInfo versionInfo,
                                              bool IsDealerQuoteLine,
                                              int NextMinorLineNumber,
                                              bool NoClientStockUnits,
                                              bool AddingStandard,
                                              bool AddingWindowSetStandard,
                                              bool ReadOnly,
                                              clsApplicationObject CenterpointApplicationObject,
                                              AProgrammingPoints ProgrammingPoints,
                                              PreferenceGroupList PreferenceGroupsConfiguration,
                                              string PreferenceGroupsConfigurationXML,
                                              clsApplicationConfiguration CenterpointAppConfig,
                                              AWindowGroup WindowGroup,
                                              ConfigurationSessionPerformanceInfo configurationSessionPerformanceInfo,
                                              ClientInfo oClientInfo, bool SpecialOrderUnitByDefault,
                                              TouchQuoteParameters touchQuoteParams,
                                              UserConfigurationChangeManager userConfigurationChanges,
                                              ProdNodeImageOverlayRepository overlayImageRepository,
                                              bool usingProductList,
                                              GlobalChangeList preferences,
                                              PresetDimensionParameters presetDimensionParams,
                                              bool skipTryAnswerProductSelectionWhenNoChoice)
        {
            this.BaseLIM = BaseLIM;
            this.EditedLIM = EditedLIM;
            this.ConfiguratorAppObject = ConfiguratorAppObject;
            this.Quote = Quote;
            // The output list always starts empty and non-null, so callers can add results without
            // a null check.
            this.OutputLineItemMasters = new LineItemMasterList();
            this.AllowMultiselect = AllowMultiselect;
            this.ScreensRequired = ScreensRequired;
            this.MainDataAccess = MainDataAccess;
            this.AllDataAccess = AllDataAccess;
            // A null AllDataAccess falls back to a wrapper over MainDataAccess, so AllDataAccess
            // is never null after construction; MainDataAccess is read at this point, so it must
            // be assigned first.
            if (this.AllDataAccess == null)
            {
                this.AllDataAccess = new MultiBrandDataAccess(this.MainDataAccess);
            }
            this.Token = Token;
            this.DisplayMeasurementType = DisplayMeasurementType;
            this.FractionTolerance = FractionTolerance;
            this.KeepOverrideDealerPricing = KeepOverrideDealerPricing;
            this.KeepOverrideCustomerPricing = KeepOverrideCustomerPricing;
            this.VersionInfo = versionInfo;
            this.IsDealerQuoteLine = IsDealerQuoteLine;
            this.NextMinorLineNumber = NextMinorLineNumber;
            this.NoClientStockUnits = NoClientStockUnits;
            this.AddingStandard = AddingStandard;
            this.AddingWindowSetStandard = AddingWindowSetStandard;
            this.ReadOnly = ReadOnly;
            this.CenterpointApplicationObject = CenterpointApplicationObject;
            this.ProgrammingPoints = ProgrammingPoints;
            this.PreferenceGroupsConfiguration = PreferenceGroupsConfiguration;
            this.PreferenceGroupsConfigurationXML = PreferenceGroupsConfigurationXML;
            this.CenterpointAppConfig = CenterpointAppConfig;
            this.WindowGroup = WindowGroup;
            this.ConfigurationSessionPerformanceInfo = configurationSessionPerformanceInfo;
            this.SpecialOrderUnitByDefault = SpecialOrderUnitByDefault;
            // Return code and supplement start at Normal and empty so a session that exits
            // without setting them still reports a defined result.
            this.ReturnCode = ConfiguratorReturnCode.Normal;
            // Starts empty rather than null so readers of the supplement need no null check.
            this.ReturnCodeSupplement = String.Empty;
            this.ClientInfo = oClientInfo;
            this.TouchQuoteParameters = touchQuoteParams;
            this.UserConfigurationChanges = userConfigurationChanges;
            this.ProdNodeImageOverlayRepository = overlayImageRepository;
            this.UsingProductList = usingProductList;
            this.Preferences = preferences;
            this.PresetDimensions = presetDimensionParams;
            this.SkipTryAnswerProductSelectionWhenNoChoice = skipTryAnswerProductSelectionWhenNoChoice;
        }

        /// <summary>
        /// The line item master that holds the accumulated configuration while configuring
        /// In SubconfigurationSessions, this may be the subconfiguration linemaster, and does not inherit the character of the linemaster of the main configuration session
        /// Typically, EditedLIM is the same as BaseLIM when creating a new line, and is a config resulted from copying the base lim when editing a line item
        /// </summary>
        public clsLineItemMaster BaseLIM { get; private set; }

        /// <summary>
        /// The new one that was just configured (cumulative)
        /// The ConfiguratorBizLogic uses this to store the new configured product.
        /// This is the base LineItemMaster For most Configuration Session Operations
        /// EditedLIM and BaseLIM are typically very similar as created from the line edit process; differing only by return code
        /// </summary>
        public clsLineItemMaster EditedLIM { get; set; }

        /// <summary>
        /// This object is no longer used as of the multiadd implementation. It previously held all the lines to be added from the starting lineItemMaster
        /// </summary>
        public LineItemMasterList LinesToBuild { get; set; }

        /// <summary>
        /// Set only through the constructor; may be null, and CanRecordPerformanceData allows for
        /// that.
        /// </summary>
        public ConfiguratorAppObject ConfiguratorAppObject { get; private set; }

        /// <summary>
        /// The quotation that holds the line being configured; it can only be set through the
        /// constructor.
        /// </summary>
        public clsQuotation Quote { get; private set; }

        /// <summary>
        /// created from the these lineitem masters. For special order lines, the windowsets may get added too.
        /// These get populated, and returned to the bizlogic
        /// </summary>
        public LineItemMasterList OutputLineItemMasters { get; internal set; }

        /// <summary>
        /// Not set by the constructor, so it starts as false until a caller sets it.
        /// </summary>
        public bool UpdateAssessmentBasedOnConfiguration { get; set; }

        /// <summary>
        /// The multiselect is used by adju to allow the user to select multiple sash from a list
        /// </summary>
        public bool AllowMultiselect { get; private set; }

        /// <summary>
        /// PUt this in so we can pass through the canvas when we are using print for code base
        /// </summary>
        public bool ScreensRequired { get; private set; }

        /// <summary>
        /// Publicly settable, and ConfiguratorAppConfig, User and Debug read through it on every
        /// access, so replacing it changes what they return; a null value makes them throw.
        /// </summary>
        public IAppDataAccess MainDataAccess { get; set; }

        /// <summary>
        /// Allows the configurator to query other brands where needed.
        /// </summary>
        public MultiBrandDataAccess AllDataAccess { get; private set; }

        /// <summary>
        /// SO we can handle either data source implementation
        /// </summary>
        public ParadigmPlusAppConfig ConfiguratorAppConfig { get { return MainDataAccess.ParadigmPlusAppConfig; } }

        /// <summary>
        /// The security token used to connect to the ImageDataAccess
        /// </summary>
        public string Token { get; set; }

        /// <summary>
        /// The token ID of the security token used to connect to the ImageDataAccess.
        /// Each Paradigm++ instance has a unique TokenID
        /// Used to find external base price in Integration Resources.
        /// </summary>
        public int TokenID { get; set; }

        /// <summary>
        /// Units used when showing measurements; fixed for the life of the session.
        /// </summary>
        public ManufacturerMeasurementTypes DisplayMeasurementType { get; private set; }

        /// <summary>
        /// Tolerance used when treating measurements as fractions; fixed at construction.
        /// </summary>
        public float FractionTolerance { get; private set; }

        /// <summary>
        /// Dealer and customer price overrides are kept or dropped separately, through two
        /// independent flags.
        /// </summary>
        public bool KeepOverrideDealerPricing { get; private set; }

        public bool KeepOverrideCustomerPricing { get; private set; }

        public ConfiguratorVersionInfo VersionInfo { get; private set; }

        /// <summary>
        /// Set only through the constructor.
        /// </summary>
        public bool IsDealerQuoteLine { get; private set; }

        /// <summary>
        /// Publicly settable so the session can advance it as lines are added.
        /// </summary>
        public int NextMinorLineNumber { get; set; }

        /// <summary>
        /// TRUE indicates that no units will be available for selection while configuring; the selection of NOT use client stock in configurator settings overrides this
        /// </summary>
        public bool NoClientStockUnits { get; private set; }

        /// <summary>
        /// AddingStandard and AddingWindowSetStandard are separate flags and both are fixed at
        /// construction.
        /// </summary>
        public bool AddingStandard { get; private set; }

        public bool AddingWindowSetStandard { get; private set; }

        /// <summary>
        /// Fixed at construction; the session cannot change it later.
        /// </summary>
        public bool ReadOnly { get; private set; }

        /// <summary>
        /// Application object and app config are kept separately from ConfiguratorAppObject and
        /// ConfiguratorAppConfig.
        /// </summary>
        public clsApplicationObject CenterpointApplicationObject { get; private set; }

        public AProgrammingPoints ProgrammingPoints { get; private set; }

        public clsApplicationConfiguration CenterpointAppConfig { get; private set; }

        /// <summary>
        /// The parsed preference groups and their XML form are passed in separately; this class
        /// does not keep them in step.
        /// </summary>
        public PreferenceGroupList PreferenceGroupsConfiguration { get; private set; }

        public string PreferenceGroupsConfigurationXML { get; private set; }

        /// <summary>
        /// Passed in as oClientInfo and fixed at construction.
        /// </summary>
        public ClientInfo ClientInfo { get; private set; }

        /// <summary>
        /// This output property is set after the ConfigurationSession exits, and is used to determine 
        /// whether/how to return back to the caller/client
        /// </summary>
        public ConfiguratorReturnCode ReturnCode { get; set; }

        /// <summary>
        /// This is an additional data element that some clients are going to set when the return code is 
        /// shoppingcartpayment request.  This contains the information necessary for the shopping cart app to 
        /// finish the checkout process and setup item info.
        /// </summary>
        public string ReturnCodeSupplement { get; set; }

        /// <summary>
        /// The list of windows configured in the current configurator session
        /// </summary>
        public AWindowGroup WindowGroup { get; set; }

        /// <summary>
        /// This is used as a dealer switch effectively hardcode a special order approval change to the 
        /// configurator pane (opposed to that of the quote).  
        /// </summary>
        public QuoteSpecialOrderApprovalChanges ForceQuoteSpecialOrderApproval { get; set; }

        /// <summary>
        /// When set, show special order form
        /// </summary>
        public Action<clsLineItemMaster> ShowSpecialOrderForm { get; set; }

        /// <summary>
        /// Used to get exceptions and methods for overriding the settings for default warranty data.  
        /// </summary>
        public Action<clsLineItemMaster> DisplayWarrantyInfo { get; set; }

        /// <summary>
        /// Used to record configurator performance data statistics.  
        /// </summary>
        public ConfigurationSessionPerformanceInfo ConfigurationSessionPerformanceInfo { get; private set; }

        /// <summary>
        /// If new configurations act like special orders by default, set this bool here.
        /// </summary>
        public bool SpecialOrderUnitByDefault { get; private set; }

        /// <summary>
        /// Contains integer codes that are sent to the Configuration Session Form telling it to ignore something or alter its behavior in some way.
        /// </summary>
        public TouchQuoteParameters TouchQuoteParameters { get; internal set; }

        /// <summary>
        /// Stores choices made in product lists during the configuration session.
        /// </summary>
        public ProductListSelections ProductListSelections { get; set; }

        /// <summary>
        /// Stores choices made in product lists during the configuration session.
        /// </summary>
        public ProductListSelections InitialProductListSelections
        {
            get
            {
                return _initialProductListSelections;
            }
            // Setting the initial selections also overwrites ProductListSelections with the same
            // reference, so any selections made earlier in the session are replaced.
            set
            {
                // The backing field keeps its value even if ProductListSelections is later
                // cleared, so the initial selections stay available when the user returns to the
                // product list.
                _initialProductListSelections = value;
                //keep this under the InitialProductListSelections so that the behavior of InitialProductListSelections doesn't change.  The issue is that having this in the EmergencyHoldViewWindowsetInformation is trying to scrub
                //the productListSelections after the configuration.  But this create an issue where when you back into the product list, we no longer have the selections adjusting the view because ProductListSelections is nulled
                this.ProductListSelections = value;
            }
        }

        /// <summary>
        /// Used to allow applying user-made preference changes after the completion of the configurationsession.
        /// </summary>
        public UserConfigurationChangeManager UserConfigurationChanges { get; private set; }

        /// <summary>
        /// Used to hold all image overlay transformations for the configuration session.
        /// </summary>
        public ProdNodeImageOverlayRepository ProdNodeImageOverlayRepository { get; private set; }

        /// <summary>
        /// Used to signify that we are in the Steps Configurator so we can fire new events or make events behave differently from the old config session.
        /// </summary>
        public bool IsStepsConfigurator { get; set; }

        /// <summary>
        /// Determines whether controls like WindowWidth use a list input or not
        /// </summary>
        public bool UsingProductList { get; set; }
        
        /// <summary>
        /// Preferences passed in to be used by the configurator session's DataAccess object and DLL
        /// </summary>
        public GlobalChangeList Preferences { get; set; }

        /// <summary>
        /// The user instance from the main data access.
        /// </summary>
        public clsUser User => MainDataAccess.UserObject;

        /// <summary>
        /// The debug mode for Paradigm++ - provides debug info for configurator developers.
        /// </summary>
        public bool Debug => MainDataAccess.DebugMode;

        /// <summary>
        /// Holds parameters that allow the parent configuration session to pre-set dimensions for the child configurations it launches
        /// </summary>
        public PresetDimensionParameters PresetDimensions { get; set; }

        /// <summary>
        /// Allows parent configurationsessions that create subconfigurations to tell those subconfigs to skip running their productselection limhandlers if there 
        /// are no choices for this level of productselection
        /// </summary>
        public bool SkipTryAnswerProductSelectionWhenNoChoice { get; set; }

        /// <summary>
        /// Determines whether the Configurator Object exists and the user has performance logging enabled.
        /// The Performance Logging component must also exist.
        /// </summary>
        public bool CanRecordPerformanceData
        {
            get
            {
                // All three checks must pass; a null ConfiguratorAppObject yields false instead of
                // throwing, and the static performance data object must also be present.
                return this.ConfiguratorAppObject != null
                    && this.ConfiguratorAppObject.RecordPerformanceData
                    && AddPerformanceDataStatic.AddPerformanceDataObject != null;
            }
        }

        /// <summary>
        /// The ChangeProduct members are not set by the constructor; they start as null or zero
        /// until a caller assigns them.
        /// </summary>
        public AWindowset ChangeProductWindowset { get; set; }
        public NomenclatureSearchResultList ChangeProductSearchResults { get; set; }
        public AWindowGroup ChangeProductNomenclatureWindowGroup { get; set; }
        public AWindowGroup ChangeProductOriginalWindowGroup { get; set; }
        public LimitationList ChangeProductFailureMessages { get; set; }
        public int ChangeProductTargetBrandID { get; set; }

        /// <summary>
        /// Parts support is off until InitializeParts is called; the constructor never sets these
        /// members.
        /// </summary>
        public bool CanAddParts { get; private set; }
        public PartsAppConfig PartsAppConfigObject { get; private set; }
        public PartsConfigurator.Data.IDataAccess PartsDA { get; private set; } //every Paradigm++ instance only reads in a single parts dll.  These dlls only use the mainDataAccess.  So we only need one.
        public string PartsImagesPath { get; private set; }
        public bool PartsShowInstallableFlag { get; private set; }
        /// <summary>
        /// When canAddParts is false, only the flag is stored and the other parts arguments are
        /// ignored, so the parts members keep their earlier values (null or false on a fresh
        /// object).
        /// </summary>
        public void InitializeParts(bool canAddParts, PartsAppConfig partsAppConfigObject, PartsConfigurator.Data.IDataAccess partsDA, string partsImagesPath, bool partsShowInstallableFlag)
        {
            this.CanAddParts = canAddParts;
            // Code reading PartsAppConfigObject, PartsDA or PartsImagesPath should check
            // CanAddParts first, since those members are only filled when it is true.
            if (this.CanAddParts)
            {
                //If our codebase doesn't have the recource files for parts, CanAddParts will be false.
                this.PartsAppConfigObject = partsAppConfigObject;
                this.PartsDA = partsDA;
                this.PartsImagesPath = partsImagesPath;
                this.PartsShowInstallableFlag = partsShowInstallableFlag;
            }
        }
    }

}
