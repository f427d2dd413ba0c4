using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Media.Imaging;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CustomUIFramework;
using WeltaRia;
using WeltaRia.BusinessLogic;
using WeltaRia.Data;
using Button = System.Windows.Controls.Button;
using Grid = System.Windows.Controls.Grid;
using Image = System.Windows.Controls.Image;
using TextBox = System.Windows.Controls.TextBox;

namespace WeltaRia.DECGraphic
{
    /// <summary>
    /// Provides a default UI for handling window T&Q.
    /// </summary>
    public partial class UXConfiguratorControl : System.Windows.Controls.UserControl, IUnitIsCompleteDisplayHost
    {
        #region Constants
        #region Sizing
        /// <summary>
        /// The minimum height of the question area when both the unit render and the questions are visible at the same time.
        /// </summary>
        private const int DRAWING_MINIMUM_HEIGHT = 35;

        /// <summary>
        /// The minimum height of the 'Tabs' area before it is collapsed and minimized.
        /// </summary>
        private const int TABS_MINIMUM_HEIGHT = 35;

        /// <summary>
        /// The height of the 'Tabs' area when minimized.
        /// </summary>
        private const int TABS_HEIGHT_MINIMIZED = 25;
        #endregion

        #region Images
        /// <summary>
        /// Folder name combined with a base path to form the image directory; it is a relative name
        /// with no separator, so the base path supplies the root.
        /// </summary>
        private const string CENTERPOINT_IMAGES_FOLDER = "Images";
        /// <summary>
        /// Relative folder name for localization resources, kept with the image folders so all
        /// resource lookups share one base path.
        /// </summary>
        private const string LOCALIZATION_FOLDER = "Localizations";
        /// <summary>
        /// Relative path with two nested folders below the base path; the verbatim string keeps the
        /// backslashes literal, so the separators are Windows-style.
        /// </summary>
        private const string CONFIGURATOR_IMAGES_FOLDER = @"Configurators\PP\Images";
        #endregion

        #region Feature Search
        /// <summary>
        /// Backend name passed when feature search is used, so changing it changes which backend
        /// answers the search.
        /// </summary>
        private const string FEATURE_SEARCH_BACKEND_NAME = "FeatureSearch_StdPK";
        #endregion

        #endregion

        #region Variables

        #region Connectors
        /// <summary>
        /// The hosting form that owns this control; it is a private property, so it can only be set
        /// from inside this class.
        /// </summary>
        private CombinedProductSelectionAndDEC ParentForm { get; set; }
        /// <summary>
        /// Internal so that other types in the same assembly can read and change the configuration
        /// of the combined selection and configurator screen.
        /// </summary>
        internal CombinedProductSelectionAndDECConfiguration Configuration { get; set; }
        #endregion

        #region Configurator State
        /// <summary>
        /// The state of the configurator now, kept next to the previous state so the two can be
        /// compared after a change.
        /// </summary>
        private WeltaRia.BusinessLogic.CurrentConfiguratorState CurrentConfiguratorState { get; set; }
        /// <summary>
        /// Holds the state from before the latest change; it is meaningful only after at least one
        /// transition has taken place.
        /// </summary>
        private WeltaRia.BusinessLogic.CurrentConfiguratorState PreviousConfiguratorState { get; set; }
        /// <summary>
        /// The initial configuration method that has actually been completed, as opposed to the
        /// tentative method below.
        /// </summary>
        private ZALDETIA.CommonLibrary.Quotation.InitialConfigurationMethods CompletedInitialConfigurationMethod { get; set; }
        /// <summary>
        /// Public so that the host can set the intended initial configuration method before it is
        /// carried out and recorded as completed.
        /// </summary>
        public ZALDETIA.CommonLibrary.Quotation.InitialConfigurationMethods TentativeInitialConfigurationMethod { get; set; }
        #endregion

        #region Business Logic
        /// <summary>
        /// Business logic objects are held as properties for the life of the control, so every
        /// handler works against the same instances.
        /// </summary>
        private WeltaRia.BusinessLogic.AddFormBusinessLogic AddFormBusinessLogic { get; set; }
        private WeltaRia.BusinessLogic.ItemBusinessLogic ItemBusinessLogic { get; set; }
        private WeltaRia.BusinessLogic.BusinessLogicLayoutQuestions BusinessLogicLayoutQuestions { get; set; }
        private WeltaRia.BusinessLogic.BusinessLogicDEC BusinessLogicDEC { get; set; }
        private WeltaRia.BusinessLogic.BusinessLogicWrapping BusinessLogicWrapping { get; set; }
        /// <summary>
        /// Display parameters for numeric answers, kept apart from the business logic objects that
        /// produce the values.
        /// </summary>
        private WeltaRia.BusinessLogic.NumericDisplayParameters NumericDisplayParameters { get; set; }
        #endregion

        #region Unit Configurator Sub-Controls
        /// <summary>
        /// A nested control of this same type, used for a sub-configuration session; it carries its
        /// own context in UnitConfiguratorContext.
        /// </summary>
        private UXConfiguratorControl UnitConfiguratorControl { get; set; }
        /// <summary>
        /// The session context given to the nested unit configurator, kept separate from this
        /// control's own Context field.
        /// </summary>
        private WeltaRia.BusinessLogic.ConfigurationSessionContexts UnitConfiguratorContext { get; set; }
        /// <summary>
        /// Title of the main configurator, kept so it can be shown while a nested session is
        /// active.
        /// </summary>
        private string MainConfiguratorTitle { get; set; }
        #endregion

        #region Product Tree
        /// <summary>
        /// The product tree for the current form
        /// </summary>
        private WeltaRia.BusinessLogic.ProductTreeInfo ChangeWorkflowProductTree { get; set; }
        /// <summary>
        /// The tree specifying the currently selected product
        /// </summary>
        private WeltaRia.BusinessLogic.ProductTreeInfo CurrentProductTree { get; set; }
        /// <summary>
        /// When true, the product selection in progress belongs to the change workflow and not to a
        /// first selection.
        /// </summary>
        private bool ProductSelectionIsForChangeWorkflow { get; set; }
        /// <summary>
        /// Only meaningful while ProductSelectionIsForChangeWorkflow is true; it marks that the
        /// change workflow was started to clear answers.
        /// </summary>
        private bool ChangeWorkflowIsForClearAnswers { get; set; }
        #endregion

        #region System Variables
        /// <summary>
        /// This is the counter storing the number of answer clicks.
        /// </summary>
        private int m_numAnswerClicks = 0;

        /// <summary>
        /// This is the counter storing the number of answer keystrokes.
        /// </summary>
        private int m_numAnswerKeyStrokes = 0;

        /// <summary>
        /// This is the counter storing the number of navigation clicks.
        /// </summary>
        private int m_numNavClicks = 0;

        /// <summary>
        /// This is the counter storing the number of navigation keystrokes.
        /// </summary>
        private int m_numNavKeyStrokes = 0;

        /// <summary>
        /// This is the selected/current Standard Size Recommendation
        /// </summary>
        private IStandardSizeRecommendation m_selectedRec;

        /// <summary>
        /// This is the style used for tiles of Size Recommendation
        /// </summary>
        private Style m_sizeRecommendationTileStyle;

        /// <summary>
        /// This is the style used for bullets of Size Recommendation
        /// </summary>
        private Style m_sizeRecommendationBulletStyle;

        /// <summary>
        /// This represents all the recommendations that were generated by the system
        /// </summary>
        private IStandardSizeRecommendationCollection m_recommendations;

        /// <summary>
        /// Represents if the net quote line is complete.
        /// </summary>
        private bool IsUnitComplete { get; set; }
        /// <summary>
        /// A visual display that indicates whether the unit is complete or incomplete.
        /// </summary>
        private UnitIsCompleteDisplay UnitIsCompleteDisplayControl { get; set; }

        #endregion //System Variables

        #region Configuration Context
        /// <summary>
        /// Storage variable for the configuration context property; this
        /// stores the current configuration context information.
        /// </summary>
        private WeltaRia.BusinessLogic.ConfigurationSessionContexts Context;

        /// <summary>
        /// When this is null, the control is treated as the main session and Context alone decides
        /// ForEdit; when it is set, its MainConfiguratorContext takes precedence.
        /// </summary>
        private SubconfiguratorContextInformation SubconfiguratorContextInformation;

        /// <summary>
        /// Represents whether the configuration session (or the main session of a subconfigurator) edits an existing item.
        /// </summary>
        public bool ForEdit
        {
            // This getter is computed on every read and caches nothing, so it reflects the current
            // Context and SubconfiguratorContextInformation at the moment of the call.
            get
            {
                // When this control runs as a subconfigurator, the edit decision follows the main
                // session's context rather than this control's own context, so a sub-session
                // opened from an edit of an existing item also reports ForEdit as true.
                WeltaRia.BusinessLogic.ConfigurationSessionContexts eMainContext = SubconfiguratorContextInformation == null
                    ? Context
                    : SubconfiguratorContextInformation.MainConfiguratorContext;
                // Only the three change contexts listed below count as editing; every other
                // context value, including any added to the enumeration later, falls through to
                // the default branch and reports false.
                switch (eMainContext)
                {
                    // These three cases share one return, so adding another change context means
                    // adding a case label here or ForEdit will treat it as a new item.
                    case WeltaRia.BusinessLogic.ConfigurationSessionContexts.ConfigurationChange:
                    case WeltaRia.BusinessLogic.ConfigurationSessionContexts.QuoteChangeConfiguration:
                    case WeltaRia.BusinessLogic.ConfigurationSessionContexts.OrderChangeConfiguration:
                        return true;
                    default:
                        return false;
                }
            }
        }
        #endregion

        #region Order State
        /// <summary>
        /// The next line item master that follows the current one.
        /// </summary>
        private ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster NextLIM { get; set; }
        /// <summary>
        /// Public flag that the host can read to learn whether the line was booked.
        /// </summary>
        public bool WasBooked { get; set; }
        /// <summary>
        /// Public so that the host can read and set the special order status for the line being
        /// configured.
        /// </summary>
        public ZALDETIA.CommonLibrary.Quotation.SpecialOrderStatus SpecialOrderStatus { get; set; }
        #endregion

        #region Message Indicators
        /// <summary>
        /// This represents the visual indicators that are placed upon the mullions.
        /// </summary>
        private Dictionary<Guid, WeltaRia.BusinessLogic.VisualIndicator> m_oMullVisualIndicators;
        /// <summary>
        /// This represents the visual indicators that are placed upon the windows.
        /// </summary>
        private Dictionary<AWindow, WeltaRia.BusinessLogic.VisualIndicator> m_oWindowVisualIndicators;
        /// <summary>
        /// This represents the visual indicators that are placed upon the windowsets.
        /// </summary>
        private Dictionary<AWindowset, WeltaRia.BusinessLogic.VisualIndicator> m_oWindowsetVisualIndicators;
        #endregion

        #region Preferred Product Category
        /// <summary>
        /// This stores the preferred product category
        /// </summary>
        private int m_iPreferredProductCategoryID;
        #endregion

        #region Curently Selected Cube/Answer Variables
        /// <summary>
        /// This stores the fully loaded product tree.
        /// </summary>
        private WeltaRia.BusinessLogic.ProductTreeInfo FullProductTree;

        /// <summary>
        /// This stores the windowset that the custom T&Q uses navigate through the T&Q.
        /// </summary>
        private AWindowset _selectedWindowset;

        /// <summary>
        /// Index kept next to _selectedWindowset; the two have to be updated together or they will
        /// point at different windowsets.
        /// </summary>
        private int _selectedWindowsetIndex;

        /// <summary>
        /// This stores the answer that is selected for the question.
        /// </summary>
        private ISelectedAnswerWPF m_oMouseDownImage;
        /// <summary>
        /// This stores the answer image that current has key-board focus.
        /// </summary>
        private BaseAnswerControlWPF m_oCurrentlyFocusedImage;
        /// <summary>
        /// This stores the mouse position at the time of the mouse down.
        /// </summary>
        private System.Windows.Point m_oMousePosition;

        /// <summary>
        /// The window group being configured; most of the answer, drawing and pricing state below
        /// refers to it.
        /// </summary>
        private AWindowGroup WindowGroup { get; set; }
        /// <summary>
        /// Windowset used during product selection, kept apart from _selectedWindowset, which
        /// drives question navigation.
        /// </summary>
        private AWindowset ProductSelectionWindowset { get; set; }

        /// <summary>
        /// This property stores the last selected question.
        /// </summary>
        private QuestionControlWPF SelectedQuestion { get; set; }
        /// <summary>
        /// Header controls are kept for the product selection and dimensions sections so they can
        /// be reached directly without searching the accordion.
        /// </summary>
        private QuestionHeaderControlWPF ProductSelectionSection { get; set; }
        private QuestionHeaderControlWPF DimensionsSection { get; set; }
        /// <summary>
        /// Direct reference to the special order question; see OnceSpecialOrderApproved for when it
        /// is left unlocked at start.
        /// </summary>
        private QuestionControlWPF SpecialOrderQuestion { get; set; }
        #endregion

        #region My Favorite MyFavoritePKs
        /// <summary>
        /// This boolean stores the state of the 'UseMyFavoriteToConfigureLine' flag; 
        /// </summary>
        private bool m_bUseMyFavoriteToConfigureLine;

        /// <summary>
        /// Untyped list, so each item must be cast when it is read back.
        /// </summary>
        private ArrayList m_MyFavoritePKUpdateMessage { get; set; }
        /// <summary>
        /// The favourite currently in use; it goes together with m_bUseMyFavoriteToConfigureLine.
        /// </summary>
        private ZALDETIA.CommonLibrary.Favorites m_MyFavorite { get; set; }
        #endregion

        #region Background Workers
        /// <summary>
        /// This background worker is used to load the images in the background.
        /// </summary>
        private BackgroundWorker m_oImageLoadingBackgroundWorker;

        /// <summary>
        /// This background worker is to watch the answers for possible customer pricing display, then
        /// display the customer pricing in a window below the answer if a price change is applicable.
        /// </summary>
        private BackgroundWorker m_oCustomerPriceWorker;
        /// <summary>
        /// This variable stores the quote that was used by the customer pricing worker.
        /// </summary>
        private ZALDETIA.CommonLibrary.Quotation.clsQuotation m_oCustomerPriceWorkerQuote;

        /// <summary>
        /// This variable stores the current window group that the customer price worker is using to priced the restart value.
        /// This value is stored so that we know whether we really need to restart the request for customer pricing, as the
        /// user may have made several iterations of configuration choices but the final configuration is still the same as
        /// the one that is currently being processed.
        /// </summary>
        private AWindowGroup m_oCustomerPricingRestartWG;
        /// <summary>
        /// This variable stores the parameters that the customer price worker uses when it is restarted.
        /// </summary>
        private CustomerPriceWorkerParameters m_oCustomerPricingRestartArgs;

        /// <summary>
        /// Represents the current data from which the customer pricing restart data was derived.
        /// </summary>
        private WindowGroupCloneSnapshot m_oCurrentWindowGroupCloneSnapshot;

        /// <summary>
        /// This variable stores the previously computed customer price.
        /// </summary>
        private WeltaRia.BusinessLogic.CustomerPricingOutput m_oCurrentCustomerPricing;

        /// <summary>
        /// This is the event that is called when the finish button should be clicked;
        /// this allows for button clicks post-customer pricing check.
        /// </summary>
        private System.Windows.RoutedEventHandler m_oDelayedFinishButtonClick;

        /// <summary>
        /// This background worker is to watch the answers for possible next question of interest.
        /// </summary>
        private BackgroundWorker m_oAnswerPredictionWorker;
        /// <summary>
        /// Represents the question object that the answer prediction worker 
        /// is using as a restart when the answer predictions need to be 
        /// done on a different question.
        /// </summary>
        private WeltaRia.BusinessLogic.AnswerPredictionParameters m_oAnswerPredictionParamsForSelectedQuestion;
        /// <summary>
        /// Represents whether the Answer Prediction worker background thread needs to be restarted
        /// to represent the currently selected question.
        /// </summary>
        private bool m_bAnswerPredictionsRestart;
        /// <summary>
        /// This variable stores the quote that was used by the answer prediction worker.
        /// </summary>
        private ZALDETIA.CommonLibrary.Quotation.clsQuotation m_oAnswerPredictionQuote;

        /// <summary>
        /// This background worker is created to load Size Recommendations from PartsKeeper.
        /// </summary>
        private BackgroundWorker m_oGenerateRecommendedSizesWorker;

        /// <summary>
        /// This background worker is created to validate Size Recommendations.
        /// </summary>
        private BackgroundWorker m_oValidateRecommendedSizesWorker;

        /// <summary>
        /// This variable holds onto the last ApplySizeRecommendations call which needs to be applied if restart is true.
        /// </summary>
        private ApplySizeRecommendationsParams m_oApplySizeRecThreadParams;

        /// <summary>
        /// This variable holds onto the last GetRecommendedSizes call which needs to be applied if restart is true.
        /// </summary>
        private GetRecommendedSizesParams m_oGetSizeRecThreadParams;

        /// <summary>
        /// This is the flag that checks whether or not we need to restart the ApplySizeRecommendations thread 
        /// for Size Recommendation
        /// </summary>
        private bool m_bRestartApplySize = false;

        /// <summary>
        /// This is the flag that checks whether or not we need to restart the get recommended sizes thread 
        /// for Size Recommendation
        /// </summary>
        private bool m_bRestartGetRecSize = false;

        /// <summary>
        /// Separate worker for product match pricing, so that work does not share a worker with
        /// customer pricing.
        /// </summary>
        private BackgroundWorker m_oProductMatchPricingWorker;

        #endregion

        #region Display State
        /// <summary>
        /// True while the tabs area is collapsed; see TABS_MINIMUM_HEIGHT and TABS_HEIGHT_MINIMIZED
        /// for when collapsing happens and the height it uses.
        /// </summary>
        private bool m_bTabControlCollapsed;
        /// <summary>
        /// Row height of the tab message area, saved so it can be restored after the area has been
        /// collapsed.
        /// </summary>
        private double m_glTabMessageRowlHeight;
        // The height the tab row keeps for its header strip when collapsed, and the least height of the unit drawing row.
        private const double c_dMinTabHeaderHeight = 25;
        private const double c_dMinRowUnitDrawingModeHeight = 100;
        /// <summary>
        /// The relative widths of the left and right sides are saved as a pair, so a splitter
        /// layout can be restored in proportion and not in pixels.
        /// </summary>
        private double m_dLeftSideRelativeWidth;
        private double m_dRightSideRelativeWidth;
        /// <summary>
        /// A Windows Forms image list used inside a WPF control; any image taken from it has to be
        /// converted before WPF can display it.
        /// </summary>
        private System.Windows.Forms.ImageList m_oStaticImages;
        private int m_iGrillePreferencesUsed;
        private int m_iWindowPreferencesUsed;
        private string m_strTopInfo;
        private int m_iPreviousQuoteAssociatedProductGroupCount;
        /// <summary>
        /// The window group as it was when editing began, kept so the edited unit can be compared
        /// with it or restored to it.
        /// </summary>
        private AWindowGroup m_oOriginalEditWindowGroup;
        private bool m_bDataAccessHasPreferences;
        /// <summary>
        /// The answer control whose preview is showing now; it works together with the preview
        /// reset timer below.
        /// </summary>
        private BaseAnswerControlWPF m_oAnswerShowingPreview;
        /// <summary>
        /// When true, the preview reset timer should not clear the preview that is being shown.
        /// </summary>
        private bool m_bIgnorePreviewResetTimer;
        /// <summary>
        /// A Windows Forms timer ticks on the UI thread, so its handler can touch WPF controls
        /// without dispatching.
        /// </summary>
        private WeltaRia.BusinessLogic.AnswerTag _nomenclatureBrandIDFilterAnswer;
        /// <summary>The nomenclature attributes answered for the unit; cleared when its brand changes.</summary>
        private WeltaRia.Data.QAPairList m_oNomenclatureAttributes;
        /// <summary>Whether the unit is a subassembly's (the subconfigurator's comment sync reads it; nothing sets it yet).</summary>
        public bool IsSubAssemblyUnit { get; set; }
        /// <summary>
        /// Snapshots of earlier questions and answers, kept for comparison with the current
        /// answers.
        /// </summary>
        private List<QASnapshot> OldQASnapshots;
        private List<WeltaRia.BusinessLogic.QuestionSectionInformation> oQuestionSectionInformationList;
        private ZALDETIA.CustomUIFramework.Regions.IRegionWrapper m_CustomMullRegion;
        private ZALDETIA.CustomUIFramework.ABootstrapper m_oCustomBootstrapper;
        private int m_iSelectedGuidedProductSelectionNodeID;
        /// <summary>
        /// Records that the tabs and messages area was minimized automatically, so it can be
        /// restored only in that case and not when the user minimized it.
        /// </summary>
        private bool m_bAutoMinimizedTabsMessagesWhenExpandedTQ;
        /// <summary>
        /// Parameters for size recommendation generation and validation, held here so they can be
        /// reused when the matching worker is restarted.
        /// </summary>
        private UXConfiguratorControl.SizeRecommendationParams m_oSizeRecommendationParams;
        private UXConfiguratorControl.SizeRecommendationValidationParams m_oSizeRecommendationValidationParams;

        /// <summary>
        /// Brand identifier of the current configuration; image and style lookups that depend on
        /// brand use it.
        /// </summary>
        private int CurrentConfigurationBrandID { get; set; }
        /// <summary>
        /// When true, the customer price difference is shown on the answers, as produced by the
        /// customer price worker.
        /// </summary>
        private bool ShowCustomerPriceDifferenceOnAnswers { get; set; }
        private PartsSelectionControlWPF PartsSelectionControl { get; set; }
        private UXConfiguratorTabsAndMessages TabsAndMessagesControl { get; set; }
        private ArrayList AllMessages { get; set; }
        /// <summary>
        /// Set while a modal question is being processed, so other handlers can hold back work that
        /// would conflict with it.
        /// </summary>
        private bool ModalQuestionInProcess { get; set; }
        /// <summary>
        /// Set while the code itself is changing the UI, so change handlers can tell those changes
        /// apart from user input.
        /// </summary>
        private bool SystemSettingUI { get; set; }
        private ComputedSizeInformation ComputedSizeInformation { get; set; }
        /// <summary>
        /// Tracks whether control-click mode is active for selecting several windows or mullions in
        /// the drawing.
        /// </summary>
        private bool InControlClickMode { get; set; }
        private List<Guid> CurrentImageItems { get; set; }
        private WeltaRia.UI.QuickCodeUILogic QuickCodeUILogic { get; set; }
        /// <summary>
        /// Scroll behaviour to use the next time a question is selected; it is read when the next
        /// question selection happens.
        /// </summary>
        private QuestionSelectedScrollBehavior NextQuestionSelectionScrollBehavior { get; set; }
        #endregion

        #region Nomenclature and Advanced Answers
        /// <summary>
        /// The current sort mode for advanced answers, chosen through cboAdvancedAnswerSort.
        /// </summary>
        private AdvancedAnswerSortType m_eAdvancedAnswerSortMode;
        /// <summary>
        /// A separate window group used for nomenclature searches, so searching does not change the
        /// unit being configured.
        /// </summary>
        private AWindowGroup _nomenclatureWindowGroup;
        private AdvancedAnswerControlWPF m_oMouseDownImageAdv;
        private AdvancedAnswerControlWPF m_oCurrentlyFocusedImageAdv;
        private ZALDETIA.CommonLibrary.Quotation.clsQuotation m_oPMPTQuote;
        /// <summary>
        /// Cloned data access objects keyed by brand ID, so each brand's search uses its own copy.
        /// </summary>
        private Dictionary<int, WeltaRia.Data.IAppDataAccess> m_oPMPTBrandToClonedDA;
        /// <summary>
        /// Set when an answer change makes the nomenclature results out of date, so they are
        /// rebuilt before being shown again.
        /// </summary>
        private bool m_bNomenclatureResultsAreStale;
        /// <summary>
        /// Image caches keyed by brand, by windowset within brand, and by series name, so images
        /// are not loaded again on each refresh.
        /// </summary>
        private Dictionary<int, BitmapImage> m_oBrandImages;
        private Dictionary<int, Dictionary<int, BitmapImage>> m_oWindowsetImages;
        private Dictionary<string, BitmapImage> m_oSeriesImages;
        /// <summary>
        /// Windowset ID the windowset image cache was built for; when it differs, that cache no
        /// longer applies.
        /// </summary>
        private int m_iWSIDForWindowsetImageCache;
        private GetNomenclatureSearchSettingsParams m_oNomenclatureSearchSettings;

        private bool NomenclatureSectionExpanded { get; set; }
        /// <summary>
        /// Nullable: null means no nomenclature windowset has been chosen.
        /// </summary>
        private int? NomenclatureWindowSetID { get; set; }
        #endregion

        #region Workflows

        /// <summary>
        /// This variable stores whether the special order line is about to be added via special order + text only; if
        /// this is true, then the question is not locked upon T&Q start.
        /// </summary>
        private bool OnceSpecialOrderApproved { get; set; }

        #endregion

        #region Caches
        /// <summary>
        /// Caches that map IDs to question or property GUIDs. They become stale when the window
        /// group's structure changes and have to be cleared then.
        /// </summary>
        private Dictionary<int, Guid> WindowGroupTipToTipDimensionIDs { get; set; }
        private Dictionary<Guid, Dictionary<int, Guid>> WindowSetStaticPropIDs { get; set; }
        private Dictionary<Guid, Dictionary<Guid, Guid>> WindowSetDimensionCache { get; set; }
        private Dictionary<Guid, Dictionary<Guid, Guid>> WrappingQuestionCache { get; set; }
        private Dictionary<Guid, Dictionary<Guid, Guid>> WrappingCategoryCache { get; set; }
        private Dictionary<int, Guid> HorizontalMullExtensibleQuestionsCache { get; set; }
        private Dictionary<int, Guid> VerticalMullExtensibleQuestionsCache { get; set; }
        #endregion

        #region Section Expansion
        /// <summary>
        /// Expansion state is kept per section type, wrapping, dimension subsection and question
        /// section, so a refresh can rebuild the accordion the way the user left it.
        /// </summary>
        private Dictionary<WeltaRia.BusinessLogic.QuestionSectionType, bool> SectionTypeExpanded { get; set; }
        private Dictionary<Guid, bool> WrappingSectionExpanded { get; set; }
        private Dictionary<Guid, bool> DimensionsSubsectionExpanded { get; set; }
        private Dictionary<string, bool> QuestionsSectionExpanded { get; set; }
        #endregion

        #region Styles
        /// <summary>
        /// The style dictionary in effect now; the named styles below are taken from it.
        /// </summary>
        private ResourceDictionary CurrentStyles { get; set; }
        private Style QuestionImageStyle { get; set; }
        private Style QuestionImageAboveAnswerStyle { get; set; }
        private Style QuestionGroupImageStyle { get; set; }
        private Style LegendImageStyle { get; set; }
        private Style DimensionAnswerGridStyle { get; set; }
        private Style DimensionAnswerGridCellBorderStyle { get; set; }
        private Style DimensionAnswerGridHeaderTextBlockStyle { get; set; }
        private Style DimensionAnswerGridCellTextBlockStyle { get; set; }
        private Style DimensionAnswerGridOriginTextBlockStyle { get; set; }
        /// <summary>
        /// Name of the backend the current styles were loaded for, used to tell whether the styles
        /// need reloading.
        /// </summary>
        private string CurrentStylesBackendName { get; set; }
        /// <summary>
        /// Static, so the dictionary type is shared by every instance of this control and not kept
        /// per screen.
        /// </summary>
        private static ZALDETIA.CommonLibrary.LineItemControlDictionaryTypes CurrentStylesDictionaryType { get; set; }
        /// <summary>
        /// Static cache of style dictionaries keyed by name, shared across instances so each
        /// dictionary is loaded only once per process.
        /// </summary>
        private static Dictionary<string, ResourceDictionary> AllAvailableStyles { get; set; }
        #endregion

        #region Differs Breakouts
        /// <summary>
        /// Questions listed here always use the differs breakout, whatever their default
        /// presentation.
        /// </summary>
        private List<Guid> ForceDiffersBreakoutsForQuestions { get; set; }
        /// <summary>
        /// Per-dimension flags for using the differs breakout on width and height.
        /// </summary>
        private bool CallWidthDimensionUsesDiffersBreakout { get; set; }
        private bool CallHeightDimensionUsesDiffersBreakout { get; set; }
        #endregion

        #region Feature Search And Auto Complete
        private LegendIcons UsedLegendIcons { get; set; }
        /// <summary>
        /// The last feature search value, kept so a repeated search for the same text can be
        /// recognized.
        /// </summary>
        private string LastFeatureSearchValue { get; set; }
        private bool IsAcceptAndCopyLine { get; set; }
        /// <summary>
        /// The auto-complete buffer and the time it was last updated, so a pause in typing can
        /// start a new buffer.
        /// </summary>
        private string CurrentAnswerAutoCompleteString { get; set; }
        private DateTime LastAnswerAutoCompleteDate { get; set; }
        #endregion

        #region Image Directories
        /// <summary>
        /// Static image directories shared by all instances; setting one from any instance changes
        /// it for every instance.
        /// </summary>
        public static string CurrentImagesDirectory { get; set; }
        public static string CurrentBrandImagesDirectory { get; set; }
        public static string CenterPointImagesDirectory { get; set; }
        #endregion

        #region Selection
        /// <summary>
        /// Current selection in the drawing, kept as GUID lists of windows, horizontal mullions and
        /// vertical mullions.
        /// </summary>
        private List<Guid> SelectedWindowIDs { get; set; }
        private List<Guid> SelectedHorizontalMullIDs { get; set; }
        private List<Guid> SelectedVerticalMullIDs { get; set; }
        #endregion

        #region Form State
        /// <summary>
        /// Becomes true once construction has finished, so handlers raised during initialization
        /// can tell they fired early.
        /// </summary>
        private bool PastConstructor { get; set; }
        /// <summary>
        /// Guards against subscribing to LayoutUpdated more than once.
        /// </summary>
        private bool SubscribedToLayoutUpdatedEvent { get; set; }
        private bool SkipQuestionSelectionOnRefresh { get; set; }
        /// <summary>
        /// Queues of question and header controls that can be used again instead of being created
        /// new on each refresh.
        /// </summary>
        private Queue<QuestionControlWPF> QuestionObjects { get; set; }
        private Queue<QuestionHeaderControlWPF> QuestionHeaderObjects { get; set; }
        /// <summary>
        /// Internal flag set once the form has finished.
        /// </summary>
        internal bool FormIsFinished { get; set; }
        /// <summary>
        /// Null until the form closes; true or false after that. Only code in this assembly can set
        /// it.
        /// </summary>
        public bool? FormWasAccepted { get; internal set; }
        /// <summary>
        /// Preferences are split into dimension and non-dimension groups, keyed by string.
        /// </summary>
        private IDictionary<string, ZALDETIA.CommonLibrary.Preferences.clsPreferences> DimensionPreferences { get; set; }
        private IDictionary<string, ZALDETIA.CommonLibrary.Preferences.clsPreferences> NonDimensionPreferences { get; set; }
        private bool DrawingHidden { get; set; }
        private bool PerformanceHidden { get; set; }
        /// <summary>
        /// Start time of the configuration session, used to measure how long the session lasts.
        /// </summary>
        private DateTime ConfigurationStartTime { get; set; }
        #endregion

        #endregion

    }
}
