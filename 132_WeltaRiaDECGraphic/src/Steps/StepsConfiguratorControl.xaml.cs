/*
 * Sets up a WPF user control for step-by-step product configuration and governs its startup. After
 * the constructor, Initialize must be called before anything else: it stores the configuration
 * info, session context, subconfigurator info and parent window, builds the top-info text and
 * window title, and creates the business-logic helpers. It then runs InitializeConfiguration,
 * which gets the line item master, assessment and window group from ConfigurationSessionHelper.
 * Based on the context and the booked-price and transferred-answer flags, it either forces product
 * selection, enters DEC mode, or only refreshes the drawing. Question display state is shared
 * through CurrentSelectedUnits: null means questions common to all units are shown, a list means
 * questions for those units.
 */
using ZALDETIA.CommonLibrary.Constants;
using ZALDETIA.CommonLibrary.Preferences;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia.BusinessLogic;
using WeltaRia.Data;
using WeltaRia.DEC;
using WeltaRia.DECGraphic.Steps.Questions;
using WeltaRia.UI;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Runtime.InteropServices;
using System.Threading;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using WPF = System.Windows.Controls;
using System.Windows.Forms.Integration;
namespace WeltaRia.DECGraphic.Steps
{
    public partial class StepsConfiguratorControl : System.Windows.Controls.UserControl, IDisposable
    {
        #region Constituent Objects

        private ZALDETIA.CommonLibrary.Quotation.clsQuotation _clonedQuote;

        private System.ComponentModel.BackgroundWorker _customerPriceWorker;
        private ZALDETIA.CommonLibrary.Quotation.clsQuotation _customerPriceWorkerQuote;

        private WindowGroupCloneSnapshot _currentWindowGroupCloneSnapshot;

        private IAppDataAccess _dataAccessClone;

        private CustomerPricingOutput _currentCustomerPricing;
        private AWindowGroup _customerPricingRestartWG;

        private CustomerPriceWorkerParameters _customerPricingRestartArgs;
        private SideBySideStackingParams _sideBySideParams;
        private System.Collections.ArrayList m_MyFavoritePKUpdateMessage { get; set; }

        #endregion Constituent Objects

        #region Non Window Specific Functionality

        /// <summary>
        /// Depends on _configInfo, Context, SubconfiguratorContextInformation, ParentWindow and
        /// ItemBusinessLogic, all of which Initialize assigns before calling it. ParentWindow is
        /// read only when this is not a subconfigurator. Steps run in a fixed order: line item,
        /// assessment, window group, buttons and layout, then the mode choice, then button refresh
        /// and quantity.
        /// </summary>
        private void InitializeConfiguration()
        {
            bool bHasBookedPrice = false;
            bool answersWereTransferred = false;
            AWindowGroup originalAssessmentWindowGroup = null;

            //Quote
            bool newQuote;

            // The helper receives the current NextLIM and the top-info text built in Initialize,
            // and returns the replacement line item master. Its newQuote out value is copied as is
            // into WasBooked below.
            NextLIM = WeltaRia.BusinessLogic.ConfigurationSessionHelper.InitializeNextLIM(
                this.SubconfiguratorContextInformation,
                Context,
                _configInfo,
                NextLIM,
                out newQuote,
                out ZALDETIA.CommonLibrary.Quotation.SpecialOrderStatus specialOrderStatusOut,
                m_strTopInfo,
                out string updatedTopInfo
                );

            WasBooked = newQuote;
            SpecialOrderStatus = specialOrderStatusOut;
            // A null or blank updatedTopInfo keeps the text Initialize already put in tbTopInfo.
            // For a subconfigurator that banner's border is already collapsed.
            if (string.IsNullOrWhiteSpace(updatedTopInfo) == false)
            {
                tbTopInfo.Text = updatedTopInfo;
            }

            // The assessment window group must exist before the next call, which takes it as an
            // argument.
            _assessmentWindowGroup = ConfigurationSessionHelper.InitializeAssessment(_configInfo, Context, NextLIM, this.SubconfiguratorContextInformation);

            //Window Group
            var outWindowGroup = ConfigurationSessionHelper.InitializeWindowGroup(Context, _configInfo, NextLIM, _assessmentWindowGroup, out AnswerTag answerTag, out bHasBookedPrice, out answersWereTransferred, out _originalEditWindowGroup, out originalAssessmentWindowGroup);
            // The out values of the call above drive the rest of this method: bHasBookedPrice and
            // answersWereTransferred decide whether product selection is forced and which mode
            // follows. _originalEditWindowGroup is stored on the control.
            SetWindowGroup(outWindowGroup, false);

            // Set the button labels
            butCancel.Content = WeltaRia.DECGraphic.DecGraphicResources.Strings.CancelConfiguratorButtonText;
            butCancel.ToolTip = WeltaRia.DECGraphic.DecGraphicResources.Strings.CancelConfiguratorButtonToolTip;
            // A subconfigurator swaps Finish and Cancel for the mull cancel and accept buttons.
            // Accept starts disabled here.
            if (this.SubconfiguratorContextInformation != null)
            {
                butFinish.Visibility = Visibility.Collapsed;
                butCancel.Visibility = Visibility.Collapsed;
                buttonCancelMull.Visibility = Visibility.Visible;
                buttonAcceptMull.Content = WeltaRia.DECGraphic.DecGraphicResources.Strings.CloseConfiguratorButtonText;
                buttonAcceptMull.Visibility = Visibility.Visible;
                buttonAcceptMull.IsEnabled = false;

                // Hide the breadcrumbs and their associated text block.
                headerBreadCrumb.Visibility = Visibility.Collapsed;
                tbNoBreadCrumbs.Visibility = Visibility.Collapsed;

                // Hides the right sidebar.
                gridMain.ColumnDefinitions[0].MinWidth = 0;
                gridMain.ColumnDefinitions[1].MinWidth = 0;
                gridMain.ColumnDefinitions[3].MinWidth = 0;
                gridMain.ColumnDefinitions[4].MinWidth = 0;
                // MinWidth is zeroed first because WPF keeps a column's actual width at no less
                // than its MinWidth, so a zero Width alone would not collapse it. Column 2 is left
                // untouched and stays the only visible column.
                gridMain.ColumnDefinitions[0].Width = new GridLength(0);
                gridMain.ColumnDefinitions[1].Width = new GridLength(0);
                gridMain.ColumnDefinitions[3].Width = new GridLength(0);
                gridMain.ColumnDefinitions[4].Width = new GridLength(0);
            }
            else if (ParentWindow.ConfiguratorPreferences.DECLayout == ApplicationPrefs.DECFormLayouts.SplitThreeLeft)
            {
                // Only the SplitThreeLeft layout restores the side widths saved in preferences;
                // other layouts keep the widths from the XAML.
                colLeftSide.Width = new GridLength(ParentWindow.ConfiguratorPreferences.CombinedLeftSideWidth);
                colRightSide.Width = new GridLength(ParentWindow.ConfiguratorPreferences.CombinedRightSideWidth);
            }

            // Disable the "Finish" button if we are in read-only mode
            // and this control's parent window is NOT a subconfigurator.
            if (this.SubconfiguratorContextInformation == null && _configInfo.ReadOnly)
            {
                // Applies only to the main configurator; in a subconfigurator Finish was already
                // collapsed above.
                butFinish.IsEnabled = false;
            }

            // The button is set up as not clearing answers; the read-only flag goes separately as _configInfo.ReadOnly.
            ConfigurationHelper.SetupClearAnswersButton(new ClearAnswersButtonSetupParams(
                IsClearingAnswers: false, IsSubconfigurator, isInitializingConfiguration: true,
                Context, _configInfo.ReadOnly, _configInfo.UsingProductList), buttonClearAnswers);
            SetCurrentConfigurationBrandID(this.WindowGroup.DataAccess.CurrentBrandID);

            // .Air Program
            bool useAir = false;
            // When the window group or its app config is missing,
            // ShowCustomerPriceDifferenceOnAnswers keeps its current value, which is false on a
            // freshly built control.
            if (WindowGroup != null && WindowGroup.ParadigmPlusAppConfig != null)
            {
                ShowCustomerPriceDifferenceOnAnswers = CustomerPricingBusinessLogic.IsPredictivePricingEnabled(_configInfo.User, WindowGroup.ParadigmPlusAppConfig);
            }
            //Production/Exception Editing
            ProductTreeInfo productTree = default(ProductTreeInfo);

            // Examples: NewLine without a booked price enters here;
            // EditProductSelectionChangeWorkflowOnly always does; any context with transferred
            // answers does. NewLine with a booked price skips this block and goes to DEC mode
            // further down.
            if ((Context == ConfigurationSessionContexts.NewLine
                && bHasBookedPrice == false)
                || (Context == ConfigurationSessionContexts.EditProductSelectionChangeWorkflowOnly)
                || answersWereTransferred)
            {
                // Force the Product Selection step for editing of translated products, or generic exception, or production.

                brdUnitDrawing.Visibility = Visibility.Hidden;

                // The change workflow gets its own state; every other way into this block starts
                // from default answers.
                CurrentConfiguratorState = (Context == ConfigurationSessionContexts.EditProductSelectionChangeWorkflowOnly) ?
                    CurrentConfiguratorState.ProductSelectionForChange : CurrentConfiguratorState.DefaultAnswers;

                // Finish stays disabled while the user is in the forced product selection.
                butFinish.IsEnabled = false;

                // Display Product Selection sections.
                ConfigurationSessionHelper.InitializeProductSelection(_configInfo, ItemBusinessLogic, Context, _assessmentWindowGroup, useAir, false, this.SubconfiguratorContextInformation, out productTree, out _productSelectionSection);
                // useAir is false on every call from here, since nothing above changes it. The
                // helper also fills _productSelectionSection through its out parameter.
                CurrentProductTree = productTree;
                RefreshQuestionsDuringProductSelection();
                QuestionInformationForReselection questionInformationForReselection = null;
                // The reselection target is the first subquestion of the product selection
                // section, and only when that section has at least one. Otherwise null is passed
                // to AutoAdvanceNextQuestion.
                if (_productSelectionSection != null && _productSelectionSection.SubQuestions != null && _productSelectionSection.SubQuestions.Count > 0)
                {
                    questionInformationForReselection = new QuestionInformationForReselection(_productSelectionSection.SubQuestions[0], _questionSectionInformationListForEndUserDisplay);
                }
                // Controls are cleared before auto-advance so the first product selection question
                // is shown on an empty panel.
                ClearControlsForProductSelection();
                AutoAdvanceNextQuestion(true, questionInformationForReselection);
            }

            // Neither assessment context is accepted here. The exception is not caught in
            // Initialize, so the pricing visibility and post-initialization steps there do not
            // run.
            if (Context == ConfigurationSessionContexts.Assessment)
            {
                throw new InvalidOperationException();
            }

            if (Context == ConfigurationSessionContexts.Create_NonProd_FromAssessment)
            {
                throw new InvalidOperationException();
            }

            // A plain EditLine enters DEC mode with the line's stored configuration method only when
            // no answers were transferred; with transferred answers it stays in the product
            // selection forced above.
            if (Context == ConfigurationSessionContexts.EditProductSelectionWithPostMergeChanges
                || (Context == ConfigurationSessionContexts.EditLine && answersWereTransferred == false))
            {
                // The line's stored configuration method is recorded before SetInDECMode is called
                // with firstTimeForConfiguration set.
                CompletedInitialConfigurationMethod = NextLIM.InitialConfigurationMethod;
                SetInDECMode(false, firstTimeForConfiguration: true, isFinishAndCopy: false, applyingFavorite: false);
            }
            else if (bHasBookedPrice)
            {
                // With a booked price the completed method is reset to 0 before entering DEC mode.
                CompletedInitialConfigurationMethod = 0;
                SetInDECMode(false, firstTimeForConfiguration: true, isFinishAndCopy: false, applyingFavorite: false);
            }
            else
            {
                // Reached when neither DEC branch applies. Example: NewLine with no booked price
                // has just been forced into product selection above, and only the drawing is
                // refreshed here.
                UpdateDrawing();
            }

            // Runs after the mode is chosen, so button state and tooltips reflect product
            // selection or DEC mode.
            SetActionButtonsEnabledAndVisibilityAndTooltip();
            ShowOrHideAdditionalButton();

            brdClickToSelect.Visibility = (this.Context == ConfigurationSessionContexts.Create_NonProd_FromAssessment) ?
                Visibility.Collapsed : Visibility.Visible;
            // Hide the quantity if this control's parent window is a subconfigurator.
            if (this.SubconfiguratorContextInformation == null)
            {
                // For the main configurator, quantity visibility comes from the app config, quote
                // and app object; the label and text box always share one visibility.
                bool isQuantityVisible = ConfigurationSessionHelper.IsQuantityVisible(_configInfo.ConfiguratorAppConfig, _configInfo.Quote, _configInfo.ConfiguratorAppObject);
                var visibility = isQuantityVisible ? Visibility.Visible : Visibility.Collapsed;
                textBlockQuantity.Visibility = visibility;
                textBoxQuantity.Visibility = visibility;
            }
            else
            {
                textBlockQuantity.Visibility = Visibility.Collapsed;
                textBoxQuantity.Visibility = Visibility.Collapsed;
            }

            //Reset Before Showing
            ConfigurationStartTime = DateTime.Now;
        }

        #endregion Non Window Specific Functionality

        private bool ShowCustomerPriceDifferenceOnAnswers { get; set; }
        private bool DrawingHidden { get; set; }
        private WeltaRia.BusinessLogic.ConfigurationSessionContexts UnitConfiguratorContext { get; set; }
        private string MainConfiguratorTitle { get; set; }

        private bool IsAcceptAndCopyLine { get; set; }

        /// <summary>
        /// Both flags are stored in WPF dependency properties, so they can be bound or styled; the
        /// getter casts the stored value to bool.
        /// </summary>
        public bool IsSubconfigurator
        {
            get { return (bool)this.GetValue(IsSubconfiguratorProperty); }
            set { this.SetValue(IsSubconfiguratorProperty, value); }
        }

        public bool BehindSubconfigurator
        {
            get { return (bool)this.GetValue(BehindSubconfiguratorProperty); }
            set { this.SetValue(BehindSubconfiguratorProperty, value); }
        }

        internal bool FormIsFinished { get; set; }
        internal bool? FormWasAccepted { get; set; }
        private DateTime ConfigurationStartTime { get; set; }
        private StepsConfiguratorWindow ParentWindow { get; set; }
        private IDictionary<string, ZALDETIA.CommonLibrary.Preferences.clsPreferences> DimensionPreferences { get; set; }
        private IDictionary<string, ZALDETIA.CommonLibrary.Preferences.clsPreferences> NonDimensionPreferences { get; set; }
        private Dictionary<int, List<ZALDETIA.PartsConfigurator.PartTreeNode>> m_lsAllPartTreeNodesByAdditionalDatabaseID = new Dictionary<int, List<ZALDETIA.PartsConfigurator.PartTreeNode>>();
        public bool WasBooked { get; set; }
        private ProductTreeInfo ChangeWorkflowProductTree { get; set; }
        private List<System.Guid> SelectedHorizontalMullIDs { get; set; }
        private List<System.Guid> SelectedVerticalMullIDs { get; set; }
        private List<System.Guid> SelectedWindowIDs { get; set; }

        private bool IsUnitComplete { get; set; }

        /// <summary>
        /// In a subconfigurator the main configurator's context decides, so a subconfigurator
        /// opened from an EditLine session reports true whatever its own Context is. Only the three
        /// edit contexts listed give true.
        /// </summary>
        public bool ForEdit
        {
            get
            {
                var context = this.SubconfiguratorContextInformation == null ? Context : this.SubconfiguratorContextInformation.MainConfiguratorContext;
                return context == ConfigurationSessionContexts.EditProductSelectionWithPostMergeChanges
                    || context == ConfigurationSessionContexts.EditProductSelectionMergeWorkflowOnly
                    || context == ConfigurationSessionContexts.EditLine;
            }
        }

        #region QandA Associated Properties

        /// <summary>
        /// When processing logic, this property will contain all messages associated with any activity.
        /// For display on the form, <see cref="LimitationMessages"/>, <see cref="ConflictNotificationMessages"/>, and
        /// <see cref="QuestionLimitationList"/> are the relevant properties.
        /// </summary>
        private LimitationList AllMessages { get; set; }
        public LimitationList LimitationMessages { get; set; }
        public LimitationList ConflictNotificationMessages { get; private set; }
        public List<Tuple<WeltaRia.BusinessLogic.QuestionInformation, Limitations>> QuestionLimitationList { get; private set; }

        public ZALDETIA.CommonLibrary.Quotation.SpecialOrderStatus SpecialOrderStatus { get; set; }
        private bool OnceSpecialOrderApproved { get; set; }

        private List<SelectableUnitInformation> SelectableUnits { get; set; }

        /// <summary>
        /// This is set to a collection of unit ids when the user indicates that he wants to display
        /// the questions for those units.
        /// This is nulled out when the questions common to all units are displayed again.
        /// </summary>
        private List<Guid> CurrentSelectedUnits { get; set; }

        private bool DisplayOnlyQAndAWithLimitationsOrHardStopsForNewlyMulledUnits { get; set; }

        /// <summary>
        /// Exactly one of this and DisplayingQandAForCommonOverAllUnits is true at any moment,
        /// since both test CurrentSelectedUnits against null.
        /// </summary>
        private bool DisplayingQandAForSelectedUnits()
        {
            return this.CurrentSelectedUnits != null;
        }

        private bool DisplayingQandAForCommonOverAllUnits()
        {
            return this.CurrentSelectedUnits == null;
        }

        /// <summary>
        /// When the display was limited to newly mulled units, it also forgets those units and
        /// restores the step id and name saved before mulling, then clears the limit.
        /// </summary>
        private void SwitchToDisplayQandAForCommonOverAllUnits()
        {
            this.CurrentSelectedUnits = null;
            if (this.DisplayOnlyQAndAWithLimitationsOrHardStopsForNewlyMulledUnits)
            {
                this.NewlyMulledUnits = null;
                this._currentStepID = this.StepIDPriorToMulling;
                this._selectedStepName = this.StepNamePriorToMulling;
                this.DisplayOnlyQAndAWithLimitationsOrHardStopsForNewlyMulledUnits = false;
            }
        }

        /// <summary>
        /// Needs CurrentSelectedUnits to be non-null, since Count is read directly. An empty list
        /// switches back to common questions and returns true; a non-empty list changes nothing and
        /// returns false.
        /// </summary>
        private bool SwitchToDisplayQandAForCommonOverAllUnitsIfThereAreNoSelectedUnitsRemaining()
        {
            var noSelectedUnitsRemain = this.CurrentSelectedUnits.Count == 0;
            if (noSelectedUnitsRemain)
            {
                SwitchToDisplayQandAForCommonOverAllUnits();
            }
            return noSelectedUnitsRemain;
        }

        private List<Guid> SelectableUnitsPriorToMulling { get; set; }
        private List<Guid> NewlyMulledUnits { get; set; }
        private List<Guid> ForceDiffersBreakoutsForQuestions { get; set; }
        private List<Guid> ForceCommonQuestions { get; set; }
        private bool CallWidthDimensionUsesDiffersBreakout { get; set; }
        private bool CallHeightDimensionUsesDiffersBreakout { get; set; }

        private Dictionary<int, Guid> WindowGroupTipToTipDimensionIDs { get; set; }
        private Dictionary<Guid, Dictionary<int, Guid>> WindowSetStaticPropIDs { get; set; }
        // First key is window set guid, second key is window guid, value is dimension id.
        private Dictionary<Guid, Dictionary<Guid, Guid>> WindowSetDimensionCache { get; set; }
        // First key is wrapping group guid, second key is window guid, value is question guid.
        private Dictionary<Guid, Dictionary<Guid, Guid>> WrappingQuestionCache { get; set; }
        // First key is wrapping group guid, second key is window guid, value is category guid.
        private Dictionary<Guid, Dictionary<Guid, Guid>> WrappingCategoryCache { get; set; }
        private Dictionary<int, Guid> HorizontalMullExtensibleQuestionsCache { get; set; }
        private Dictionary<int, Guid> VerticalMullExtensibleQuestionsCache { get; set; }

        private ZALDETIA.CommonLibrary.Quotation.InitialConfigurationMethods CompletedInitialConfigurationMethod { get; set; }

        private bool ChangeWorkflowIsForClearAnswers { get; set; }
        private ProductTreeInfo CurrentProductTree { get; set; }

        public ZALDETIA.CommonLibrary.Quotation.InitialConfigurationMethods TentativeInitialConfigurationMethod { get; set; }

        #endregion

        #region Configurator Control Properties Used In Business Logic

        private ConfigurationSessionContexts Context { get; set; }
        private clsLineItemMaster NextLIM { get; set; }
        private AWindowGroup WindowGroup { get; set; }
        private AWindowset ProductSelectionWindowset { get; set; }
        private AddFormBusinessLogic AddFormBusinessLogic { get; set; }
        private ItemBusinessLogic ItemBusinessLogic { get; set; }
        private BusinessLogicLayoutQuestions BusinessLogicLayoutQuestions { get; set; }
        private BusinessLogicDEC BusinessLogicDEC { get; set; }
        private BusinessLogicWrapping BusinessLogicWrapping { get; set; }
        private SubconfiguratorContextInformation SubconfiguratorContextInformation { get; set; }
        private NumericDisplayParameters NumericDisplayParameters { get; set; }
        private CurrentConfiguratorState CurrentConfiguratorState { get; set; }

        #endregion Configurator Control Properties Used In Business Logic

        private int m_iSelectedGuidedProductSelectionNodeID;
        private int _numAnswerClicks = 0;
        private int _numAnswerKeyStrokes = 0;
        private int _numNavKeyStrokes = 0;
        private int? StepIDPriorToMulling { get; set; }
        private string StepNamePriorToMulling { get; set; }
        /// <summary>
        /// Nullable so that restoring StepIDPriorToMulling can set it to null; it starts at 0.
        /// </summary>
        private int? _currentStepID = 0;
        private string _selectedStepName = string.Empty;

        private BaseAnswerControlWPF _answerShowingPreview;
        private bool _ignorePreviewResetTimer;
        private System.Windows.Forms.Timer _previewResetTimer;

        #region  Legacy Break Out requirments

        private bool _useMyFavoriteToConfigureLine;
        private ProductTreeInfo FullProductTree;
        private int _previousQuoteAssociatedProductGroupCount;

        #endregion
        #region Properties Used For Question Ordering

        private List<QuestionSectionInformation> _questionSectionInformationListForEndUserDisplay;
        #endregion
        #region VisualIndicators

        private Dictionary<Guid, VisualIndicator> _mullVisualIndicators;
        private Dictionary<AWindow, VisualIndicator> _windowVisualIndicators;
        private Dictionary<AWindowset, VisualIndicator> _windowsetVisualIndicators;
        #endregion
        #region AutoAdvance

        private bool _scrollingFromAutoAdvance;
        #endregion
        #region Bypass/restore questions

        private QuestionInformationForReselection _questionBeingAnswered;
        private QuestionInformationForReselection _questionThatTriggeredConflictNotifications;
        private int _grillePreferencesUsed;
        private int _windowPreferencesUsed;
        #endregion
        #region Step Workflow

        private AWindowGroup _originalEditWindowGroup;

        private CombinedProductSelectionAndDECConfiguration _configInfo;

        private AWindowset _selectedWindowset;
        private AWindowGroup _assessmentWindowGroup;
        private AvailableStepSetInformation _possibleStepSet;
        private StepSetInformation _stepsForEndUserDisplay;
        private QuestionSectionInformation _productSelectionSection;
        private ComputedSizeInformation _computedSizeInformation;
        private bool _productSelectionIsForChangeWorkflow;
        private int _selectedWindowsetIndex;
        private List<QASnapshot> OldQASnapshots;
        string m_strTopInfo;
        private bool m_bDataAccessHasPreferences = false;

        #endregion

        /// <summary>
        /// InitializeComponent must run first because the following lines set text on XAML
        /// elements. The message lists and selectable units are created empty so they are never
        /// null before Initialize runs.
        /// </summary>
        public StepsConfiguratorControl()
        {

            this.InitializeComponent();
            this.stepsSummaryControl.ClearControls();
            this.textBlockQuantity.Text = WeltaRia.DECGraphic.DecGraphicResources.Strings.QuantityLabel;
            this.textBlockLimitationHeader.Text = WeltaRia.DECGraphic.DecGraphicResources.Strings.Messages;
            this.buttonClearAnswers.Content = WeltaRia.DECGraphic.DecGraphicResources.Strings.StepsClearAnswerText;
            this.buttonClearAnswers.ToolTip = WeltaRia.DECGraphic.DecGraphicResources.Strings.StepsClearAnswerTooltip;
            this.LimitationMessages = new LimitationList();
            this.AllMessages = new LimitationList();
            this.ConflictNotificationMessages = new LimitationList();
            this.QuestionLimitationList = new List<Tuple<WeltaRia.BusinessLogic.QuestionInformation, Limitations>>();
            this.SelectableUnits = new List<WeltaRia.BusinessLogic.SelectableUnitInformation>();
        }

        /// <summary>
        /// mergedDictionary may be null. Each dictionary in it is added to this control's merged
        /// resources before styles are applied.
        /// </summary>
        public void Initialize(CombinedProductSelectionAndDECConfiguration configInfo, SubconfiguratorContextInformation subConfigInfo, WeltaRia.BusinessLogic.ConfigurationSessionContexts context, StepsConfiguratorWindow parentWindow, System.Collections.ObjectModel.Collection<ResourceDictionary> mergedDictionary)
        {
            if (mergedDictionary != null)
            {
                foreach (ResourceDictionary res in mergedDictionary)
                {
                    this.Resources.MergedDictionaries.Add(res);
                }
            }

            _configInfo = configInfo;
            Context = context;
            this.SubconfiguratorContextInformation = subConfigInfo;
            ParentWindow = parentWindow;
            _computedSizeInformation = new ComputedSizeInformation();
            // The top info computed here is also passed into InitializeNextLIM, which may replace
            // it.
            m_strTopInfo = ConfigurationSessionHelper.GetTopInfoForConfiguration(this.SubconfiguratorContextInformation != null, _configInfo, Context);
            if (this.SubconfiguratorContextInformation == null)
            {
                MainConfiguratorTitle = _configInfo.FormTitle;
                ParentWindow.Title = MainConfiguratorTitle;
                tbTopInfo.Text = m_strTopInfo;
            }
            else
            {
                brdTopInfo.Visibility = Visibility.Collapsed;
                // A subconfigurator's title joins the form title and top info, e.g. "Form" and
                // "Info" give "Form - Info".
                ParentWindow.Title = _configInfo.FormTitle + " - " + m_strTopInfo;
            }

            ApplyStyles(FromConstructor: true);
            // The helpers must exist before InitializeConfiguration, which passes
            // ItemBusinessLogic to product selection.
            this.AddFormBusinessLogic = new AddFormBusinessLogic(_configInfo.AllDataAccess, _configInfo.ConfiguratorAppObject, true);
            this.ItemBusinessLogic = new ItemBusinessLogic(_configInfo.AllDataAccess, _configInfo.ConfiguratorAppConfig, _configInfo.CenterpointApplicationObject);
            this.BusinessLogicLayoutQuestions = new BusinessLogicLayoutQuestions(_configInfo.ConfiguratorAppObject, true);
            this.BusinessLogicDEC = new BusinessLogicDEC(_configInfo.ConfiguratorAppObject, true);
            this.BusinessLogicWrapping = new BusinessLogicWrapping(_configInfo.ConfiguratorAppObject, true);

            // The manufacturer measurement type is fixed to One_Inch_Nominal; display type and
            // fraction tolerance come from the configuration.
            this.NumericDisplayParameters = new NumericDisplayParameters(_configInfo.DisplayMeasurementType,
                    ZALDETIA.CommonLibrary.ManufacturerMeasurementTypes.One_Inch_Nominal, _configInfo.FractionTolerance);
            InitializeConfiguration();
            // With no user, or without the HidePricingInWindowConfigurator right, the pricing
            // panel and its hide checkbox stay visible.
            if (_configInfo.User != null && _configInfo.User.ValidateSecurity("HidePricingInWindowConfigurator"))
            {
                this.stepsPricingControl.Visibility = Visibility.Collapsed;
                this.checkBoxHidePricing.Visibility = Visibility.Collapsed;
            }
            else
            {
                this.stepsPricingControl.Visibility = Visibility.Visible;
                this.checkBoxHidePricing.Visibility = Visibility.Visible;
            }
            // Runs last, after configuration and pricing visibility are settled.
            RunPostInitializationWorkflow();
        }

        #region Events - Control

        #region Footer

        #endregion Footer
        #endregion Events - Control

        #region Audit Event Methods

        #endregion Audit Event Methods

        #region Debugging Methods

        #endregion Debugging Methods
    }
}
