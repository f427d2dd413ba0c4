using System;
using System.Collections.Generic;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.StockUnits;
using WeltaRia.ProgrammingPoints;
using WeltaRia;
using CallParadigmResources;
using ZALDETIA.CommonLibrary.PerformanceData;
using WeltaRia.WebCommon;
using System.Linq;

namespace ZALDETIA.CallOldParadigm
{
    /// <summary>
    /// Parms for createNewLine()
    /// </summary>
    public class CallConfiguratorNewParams
    {
        public LineItemMasterList LineItemMasterList
        {
            get;
            set;
        }

        /// <summary>
        /// Use for the options line with manual line items.
        /// </summary>
        public clsLineItemMaster LineItemMaster
        {
            get;
            set;
        }

        public bool SpecialOrder
        {
            get;
            set;
        }

        /// <summary>
        /// Used in createNewLine only for dealer quote lines (non purchase view) to skip some configurator launch steps.
        /// </summary>
        public bool IsDealerQuoteLine
        {
            get;
            set;
        }

        /// <summary>
        /// Allow user to multiselect lines to configure from bulk load... used to configure manual line items together.
        /// </summary>
        public bool AllowMultiSelect
        {
            get;
            set;
        }

        public string QuickCode
        {
            get;
            set;
        }

        /// <summary>
        /// Carries the user specific message
        /// which should be displayed when configure using AddProduct button failed
        /// </summary>
        public string ErrorMessage
        {
            get;
            set;
        }

        /// <summary>
        /// Update user preferences in createNewLine.
        /// </summary>
        public bool UpdatePreferences
        {
            get;
            set;
        }

        /// <summary>
        /// Pass user preference configuration which was already loaded for more performance
        /// </summary>
        public PreferenceGroupList PreferenceConfiguration
        {
            get;
            set;
        }

        public Preferences.clsPreferencesList UpdatedPreferences
        {
            get;
            set;
        }

        /// <summary>
        /// Specifies whether configurator was called from Dealer Purchase View (Touch purchase) or not.  Used for performance logging.
        /// </summary>
        public bool ConfiguratorCalledFromPurchaseView
        {
            get;
            set;
        }

        /// <summary>
        /// Captures the performance data for the most recent configurator session.
        /// </summary>
        public ConfigurationSessionPerformanceInfo ConfigurationSessionPerformanceData
        {
            get;
            set;
        }

        /// <summary>
        /// Whether this line can have a part line under it in CallModel. Set by TQ programmatically if
        /// parts are not allowed for the line in TQ assessment due to Additional Boom Arm settings in some cases.
        /// </summary>
        public bool CanAddParts
        {
            get;
            set;
        }

        /// <summary>
        /// Perf-ish info about configurator launching from in TQ assmt. Primarily used to get access to
        /// parent configurator type.
        /// </summary>
        public ConfiguratorTypes? ParentConfiguratorType
        {
            get;
            set;
        }

        /// <summary>
        /// Not cleared by Reset and not copied by either sync method.
        /// </summary>
        public bool ReadOnly
        {
            get;
            set;
        }

        public bool RunNomenclaturePKTest
        {
            get;
            set;
        }

        public NomenclaturePKTestResultData NomenclaturePKTestData
        {
            get;
            set;
        }

        /// <summary>
        /// Mechanism used to pass a progress dialog into the configurator.
        /// </summary>
        public IASIProgressCallback4 QuoteOpenProgressDialog
        {
            get;
            set;
        }

        /// <summary>
        /// Serialized TouchQuoteParameters object containing additional options for a TQ assessment.
        /// </summary>
        public string TouchQuoteParametersSerialized
        {
            get;
            set;
        }

        /// <summary>
        /// Flag indicating  whether we are in assessment simple mode regard less of type, (take off, manual, or FTA)
        /// </summary>
        public AssessmentModes InAssessmentMode
        {
            get;
            set;
        }

        /// <summary>
        /// Flag indicating if the TQ assessment should use the standard catalog or not.
        /// </summary>
        public bool TQUsesStandardCatalog
        {
            get;
            set;
        }

        /// <summary>
        /// Indicates the user want to change the assessment nomenclature. This one gets
        /// disregarded if sessionResetType is TQ_ASSMT_DEFAULT_BRAND.
        /// </summary>
        public int AssessmentNomenclatureID { get; set; }

        /// <summary>
        /// Indicate whether start off with the existing configuration instead of choosing a new default one.
        /// </summary>
        public bool StartWithExistingConfiguration { get; set; }

        /// <summary>
        /// Flag to clear all dimensions and location when repeating a line.
        /// </summary>
        public bool ClearDimensionsAndLocation
        {
            get;
            set;
        }

        /// <summary>
        /// Default unit ID of set unit, this is processed after a valid nomenclature is configured
        /// </summary>
        public int WindowSetID
        {
            // Reset sets this back to 0, the value a new instance starts with.
            get;
            set;
        }

        /// <summary>
        /// The constructor runs Reset so every instance starts from the same defaults, for example
        /// AssessmentNomenclatureID -1 and an empty QuickCode.
        /// </summary>
        public CallConfiguratorNewParams()
        {
            this.Reset();
        }

        /// <summary>
        /// Returns the parameters to their defaults so one instance can be reused between calls.
        /// Only ErrorMessage, QuickCode and TouchQuoteParametersSerialized become empty strings
        /// instead of null. The performance data gets a fresh object rather than being cleared.
        /// </summary>
        public void Reset()
        {
            this.AllowMultiSelect = false;
            this.ErrorMessage = string.Empty;
            this.IsDealerQuoteLine = false;
            this.LineItemMaster = null;
            this.LineItemMasterList = null;
            this.PreferenceConfiguration = null;
            this.QuickCode = string.Empty;
            this.SpecialOrder = false;
            this.UpdatePreferences = false;
            this.UpdatedPreferences = null;
            // A new object, so performance data gathered in an earlier session is never carried
            // into the next one.
            this.ConfigurationSessionPerformanceData = new ConfigurationSessionPerformanceInfo();
            this.CanAddParts = false;
            this.ParentConfiguratorType = null;
            this.RunNomenclaturePKTest = false;
            this.NomenclaturePKTestData = null;
            this.QuoteOpenProgressDialog = null;
            this.TouchQuoteParametersSerialized = string.Empty;
            this.InAssessmentMode = AssessmentModes.No; // None means we are not in the simple assessment mode
            this.TQUsesStandardCatalog = false;
            // -1 is the default here for "no nomenclature change requested".
            this.AssessmentNomenclatureID = -1;
            this.StartWithExistingConfiguration = false;
            this.ClearDimensionsAndLocation = false;
            this.WindowSetID = 0;
        }

        /// <summary>
        /// Populate some of the ConfiguratorLineItemMasterParams properties to pass back to the CallStaging.createNewLine() function.
        /// </summary>
        /// <param name="oConfigLIMParams"></param>
        public void SyncToLineItemMasterParams(ConfiguratorLineItemMasterParams oConfigLIMParams)
        {
            oConfigLIMParams.LineItemMaster = this.LineItemMaster;
            oConfigLIMParams.LineItemMasterList = this.LineItemMasterList;
            oConfigLIMParams.PreferenceConfiguration = this.PreferenceConfiguration;
            oConfigLIMParams.QuickCode = this.QuickCode;
            oConfigLIMParams.UpdatedPreferences = this.UpdatedPreferences;
            oConfigLIMParams.UpdatePreferences = this.UpdatePreferences;
            oConfigLIMParams.QuoteOpenProgressDialog = this.QuoteOpenProgressDialog;
            oConfigLIMParams.WindowSetID = this.WindowSetID;
            oConfigLIMParams.InAssessmentMode = this.InAssessmentMode;
            oConfigLIMParams.AssessmentNomenclatureID = this.AssessmentNomenclatureID;
            oConfigLIMParams.StartWithExistingConfiguration = this.StartWithExistingConfiguration;
            oConfigLIMParams.ClearDimensionsAndLocation = this.ClearDimensionsAndLocation;
            oConfigLIMParams.TQUsesStandardCatalog = this.TQUsesStandardCatalog;
        }

        /// <summary>
        /// The mirror of SyncToLineItemMasterParams over the same 13 fields. Any field added to one
        /// method needs adding to the other, or its value is lost on the round trip.
        /// </summary>
        public void SyncFromLineItemMasterParams(ConfiguratorLineItemMasterParams oConfigLIMParams)
        {
            this.LineItemMaster = oConfigLIMParams.LineItemMaster;
            this.LineItemMasterList = oConfigLIMParams.LineItemMasterList;
            this.PreferenceConfiguration = oConfigLIMParams.PreferenceConfiguration;
            this.QuickCode = oConfigLIMParams.QuickCode;
            this.UpdatedPreferences = oConfigLIMParams.UpdatedPreferences;
            this.UpdatePreferences = oConfigLIMParams.UpdatePreferences;
            this.QuoteOpenProgressDialog = oConfigLIMParams.QuoteOpenProgressDialog;
            this.WindowSetID = oConfigLIMParams.WindowSetID;
            this.InAssessmentMode = oConfigLIMParams.InAssessmentMode;
            this.AssessmentNomenclatureID = oConfigLIMParams.AssessmentNomenclatureID;
            this.StartWithExistingConfiguration = oConfigLIMParams.StartWithExistingConfiguration;
            this.ClearDimensionsAndLocation = oConfigLIMParams.ClearDimensionsAndLocation;
            this.TQUsesStandardCatalog = oConfigLIMParams.TQUsesStandardCatalog;
        }
    }

    /// <summary>
    /// Input and output bag for editing an existing line. On return, AdditionalLines receives the
    /// LineItemMasterList from the shared params.
    /// </summary>
    public class CallConfiguratorEditParams
    {
        /// <summary>
        /// Options passed to and from configurator on Edit commands
        /// </summary>
        public clsLineItemMaster LineItemMaster
        {
            get;
            set;
        }

        /// <summary>
        /// Used to determine whether price overrides are kept
        /// </summary>
        public bool KeepPrices { get; set; }

        public bool LockMullType { get; set; }

        /// <summary>
        /// Determines if configurator was launched from ReadOnly or not
        /// </summary>
        public bool ReadOnly { get; set; }

        /// <summary>
        /// Used to determine whether customer price overrides are kept
        /// </summary>
        public bool KeepCustomerPrices { get; set; }

        /// <summary>
        /// Update user preferences in createNewLine.
        /// </summary>
        public bool UpdatePreferences { get; set; }

        /// <summary>
        /// Pass user preference configuration which was already loaded for more performance
        /// </summary>
        public PreferenceGroupList PreferenceConfiguration
        {
            get;
            set;
        }

        public Preferences.clsPreferencesList UpdatedPreferences
        {
            get;
            set;
        }

        /// <summary>
        /// Specifies whether configurator was called from Dealer Purchase View (Touch purchase) or not.  Used for performance logging.
        /// </summary>
        public bool ConfiguratorCalledFromPurchaseView
        {
            get;
            set;
        }

        /// <summary>
        /// Captures the performance data for the most recent configurator session.
        /// </summary>
        public ConfigurationSessionPerformanceInfo ConfigurationSessionPerformanceData
        {
            get;
            set;
        }

        /// <summary>
        /// Whether to allow multi-select of the CameraController object.
        /// </summary>
        public bool AllowMultiSelect { get; set; }

        /// <summary>
        /// Whether to allow user to change the brand when editing a line.
        /// </summary>
        public bool AllowChangeBrandOnEdit { get; set; }

        /// <summary>
        /// The resulting configured line item
        /// </summary>
        public LineItemMasterList AdditionalLines
        {
            get;
            set;
        }

        /// <summary>
        /// Model of the object performing repeat for bulk load-ish scenarios. This is NOT the line to edit.
        /// </summary>
        public clsLineItemMaster BaseLIMObjectForNewLine
        {
            get;
            set;
        }

        /// <summary>
        /// Perf-ish info about configurator invocation in TQ assmt
        /// </summary>
        public ConfiguratorTypes? ParentConfiguratorType
        {
            get;
            set;
        }

        public bool RunNomenclaturePKTest
        {
            get;
            set;
        }

        public NomenclaturePKTestResultData NomenclaturePKTestData
        {
            get;
            set;
        }

        /// <summary>
        /// The current assessment section ID. When a new line is created, we want to make sure that it is attached to this assessment section.
        /// </summary>
        public Guid SelectedSectionID;

        /// <summary>
        /// The name of the current assessment section.
        /// </summary>
        public string SelectedSectionName;

        /// <summary>
        /// The type of special column that this section's items belong to.
        /// </summary>
        public AssessmentTQSpecialColumnType SelectedSectionSpecialColumnType;

        /// <summary>
        /// Not touched by Reset or by either sync method, so it keeps its value when an instance is
        /// reused.
        /// </summary>
        public ConfiguratorStruct OverrideConfiguratorStruct;

        /// <summary>
        /// Flag indicating  whether we are in assessment simple mode regard less of type, (take off, manual, or FTA)
        /// </summary>
        public AssessmentModes InAssessmentMode;

        public CallConfiguratorEditParams()
        {
            this.Reset();
        }

        /// <summary>
        /// Resets to defaults, with prices not kept and no selected section (Guid.Empty, empty
        /// name, NotASpecialColumn).
        /// </summary>
        public void Reset()
        {
            this.KeepCustomerPrices = false;
            this.KeepPrices = false;
            this.LineItemMaster = null;
            this.LockMullType = false;
            this.PreferenceConfiguration = null;
            this.ReadOnly = false;
            this.UpdatePreferences = false;
            this.UpdatedPreferences = null;
            this.ConfigurationSessionPerformanceData = new ConfigurationSessionPerformanceInfo();
            this.AllowMultiSelect = false;
            this.AdditionalLines = null;
            this.BaseLIMObjectForNewLine = null;
            this.AllowChangeBrandOnEdit = false;
            this.ParentConfiguratorType = null;
            this.RunNomenclaturePKTest = false;
            this.NomenclaturePKTestData = null;
            this.SelectedSectionID = Guid.Empty;
            this.SelectedSectionName = string.Empty;
            this.SelectedSectionSpecialColumnType = AssessmentTQSpecialColumnType.None;
            this.InAssessmentMode = AssessmentModes.No; // None means we are not in the simple assessment mode
        }

        /// <summary>
        /// Populate some of the ConfiguratorLineItemMasterParams properties to pass back to the CallStaging.createNewLine() function.
        /// </summary>
        /// <param name="oConfigLIMParams"></param>
        public void SyncToLineItemMasterParams(ConfiguratorLineItemMasterParams oConfigLIMParams)
        {
            oConfigLIMParams.LineItemMaster = this.LineItemMaster;
            oConfigLIMParams.PreferenceConfiguration = this.PreferenceConfiguration;
            oConfigLIMParams.BaseLIMObjectForNewLine = this.BaseLIMObjectForNewLine;
            oConfigLIMParams.UpdatedPreferences = this.UpdatedPreferences;
            oConfigLIMParams.UpdatePreferences = this.UpdatePreferences;
            oConfigLIMParams.SelectedSectionID = this.SelectedSectionID;
            oConfigLIMParams.SelectedSectionName = this.SelectedSectionName;
            oConfigLIMParams.SelectedSectionSpecialColumnType = this.SelectedSectionSpecialColumnType;
            oConfigLIMParams.InAssessmentMode = this.InAssessmentMode;
            oConfigLIMParams.ReadOnly = this.ReadOnly;
        }

        public void SyncFromLineItemMasterParams(ConfiguratorLineItemMasterParams oConfigLIMParams)
        {
            this.LineItemMaster = oConfigLIMParams.LineItemMaster;
            this.PreferenceConfiguration = oConfigLIMParams.PreferenceConfiguration;
            this.UpdatedPreferences = oConfigLIMParams.UpdatedPreferences;
            this.UpdatePreferences = oConfigLIMParams.UpdatePreferences;
            // The shared params' LineItemMasterList comes back as AdditionalLines, the extra lines
            // the configurator produced.
            this.AdditionalLines = oConfigLIMParams.LineItemMasterList;
            this.SelectedSectionID = oConfigLIMParams.SelectedSectionID;
            this.SelectedSectionName = oConfigLIMParams.SelectedSectionName;
            this.SelectedSectionSpecialColumnType = oConfigLIMParams.SelectedSectionSpecialColumnType;
            this.InAssessmentMode = oConfigLIMParams.InAssessmentMode;
        }
    }

    /// <summary>
    /// Parameters for moving a line item to the latest PK data. Several properties are outputs
    /// filled by the call: ConformanceRuleResults, OutputQASnapshotSerialized, OutputQADifferences
    /// and AvailableBrands.
    /// </summary>
    public class CallConfiguratorUpdatePKToLatestParams
    {
        public clsLineItemMaster LineItemMaster
        {
            get;
            set;
        }
        public bool KeepPrices { get; set; }
        public bool KeepCustomerPrices { get; set; }
        public bool IgnoreChangedPKData { get; set; }
        public string ChangesXml { get; set; }
        public bool IgnoreOtherConfigTypes { get; set; }

        /// <summary>
        /// Tell configurator to use specific line number (for instance when PK in Replay Operation got transformed and needs to be the same line)
        /// </summary>
        public int OverriddenMinorLineNumber { get; set; }

        public Brands.TransformationPKInfoList TransformationPKInfoList
        {
            get;
            set;
        }

        public PKConformanceRules.PKConformanceRuleList ConformanceRulesToRun
        {
            get;
            set;
        }
        /// <summary>
        /// Configurator type of perf-ish info. Currently only TQ assessment
        /// </summary>
        public ConfiguratorTypes? ParentConfiguratorType
        {
            get;
            set;
        }

        public PKConformanceRules.PKConformanceRuleList ConformanceRuleResults
        {
            get; set;
        }

        public bool ForCopy { get; set; }

        public bool RunNomenclaturePKTest
        {
            get;
            set;
        }

        public string SerializedNomenclaturePKTestData
        {
            get;
            set;
        }

        /// <summary>
        /// Whether QA PK Update checks need to run.
        /// </summary>
        public bool CalculateQASnapshot
        {
            get;
            set;
        }

        /// <summary>
        /// Output properties: the snapshot of UI state and output selection.
        /// </summary>
        public string OutputQASnapshotSerialized
        {
            get;
            set;
        }

        /// <summary>
        /// Input &amp; output properties: the (output) differences in UI, selection, prices, and parts.
        /// IF NO INPUT SNAPSHOT WAS PROVIDED, NO DIFFERENCES WERE RECORDED FOR THAT SNAPSHOT TYPE.
        /// Also, note that selection differences are only noted (in advance) for conflicts.
        /// </summary>
        public HashSet<PKTestingQAError> OutputQADifferences
        {
            get;
            set;
        }

        /// <summary>
        /// Input-ish trick: rather than regenerate the brand list, we cache the list that's been
        /// built and get it back (as an output). Starts with CURRENT BRAND LIST INCLUDING CURRENT
        /// BRAND, passed in from the PKUpdate code. Will be primarily used for performance-ish.
        /// </summary>
        public CommonLibrary.Brands.CPBrandList AvailableBrands
        {
            get;
            set;
        }

        public ClientInformationPassedToConfigurator ClientInfoPassedToConfigurator
        {
            get;
            set;
        }

        public PKVendorList ActivePKVendors
        {
            get;
            set;
        }

        public Dictionary<int, Guid> PKVendorClientMapping
        {
            get;
            set;
        }

        public bool AnswerUnansweredQuestions
        {
            get;
            set;
        }

        public CallConfiguratorUpdatePKToLatestParams()
        {
            this.Reset();
        }

        public void Reset()
        {
            this.LineItemMaster = null;
            this.KeepCustomerPrices = false;
            this.KeepPrices = false;
            this.ChangesXml = string.Empty;
            this.IgnoreChangedPKData = false;
            this.IgnoreOtherConfigTypes = false;
            // -1 is the default for "no overridden minor line number".
            this.OverriddenMinorLineNumber = -1;
            this.TransformationPKInfoList = null;
            // Both rule lists start empty rather than null, so callers can add to or iterate them
            // without a null check.
            this.ConformanceRulesToRun = new PKConformanceRules.PKConformanceRuleList();
            this.ConformanceRuleResults = new PKConformanceRules.PKConformanceRuleList();
            this.ParentConfiguratorType = null;
            this.RunNomenclaturePKTest = false;
            this.SerializedNomenclaturePKTestData = null;
            this.CalculateQASnapshot = false;
            this.OutputQASnapshotSerialized = string.Empty;
            this.InputQASnapshotSerialized = string.Empty;
            // Stays null unless filled by the call. A null value means no differences were
            // recorded, not that none exist.
            this.OutputQADifferences = null;
            this.AvailableBrands = null;
            this.ClientInfoPassedToConfigurator = null;
            this.ActivePKVendors = null;
            this.AnswerUnansweredQuestions = false;
        }

        public string InputQASnapshotSerialized
        {
            get;
            set;
        }
    }

    public class CallConfiguratorUpdateStockUnitPKParams
    {
        public clsLineItemMaster LineItemMaster
        {
            get; set;
        }

        public string ChangesXml
        {
            get; set;
        }

        /// <summary>
        /// Configurator type of perf-ish info. Currently only TQ assessment
        /// </summary>
        public ConfiguratorTypes? ParentConfiguratorType
        {
            set;
            get;
        }

        public StockUnitHashCodeList HashCodes
        {
            get;
            set;
        }

        /// <summary>
        /// Any overridden prices from before.
        /// </summary>
        public clsNameValueVisibleList[] OverridePriceModsPerLine
        {
            get;
            set;
        }

        public int? PKVendorID
        {
            get;
            set;
        }

        /// <summary>
        /// Parameters for updating a stock unit's PK data. Reset sets every reference to null and
        /// ChangesXml to an empty string.
        /// </summary>
        public CallConfiguratorUpdateStockUnitPKParams()
        {
            this.Reset();
        }

        public void Reset()
        {
            this.LineItemMaster = null;
            this.ChangesXml = string.Empty;
            this.ParentConfiguratorType = null;
            this.HashCodes = null;
            this.OverridePriceModsPerLine = null;
            this.PKVendorID = null;
        }
    }
}
