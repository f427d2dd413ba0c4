/*
 * Builds and initializes a WPF control that walks a user through configuring a product, either as
 * the main configurator or as a subconfigurator. The constructor creates a few controls in code,
 * fills in localized text and switches touch-friendly splitters and buttons on or off. Initialize
 * must then be called. It stores the configuration, session context, optional subconfigurator
 * information and parent form, and sets the window title and column widths. It creates the
 * business logic objects and then hands off to InitializeConfiguration. That method builds the
 * next line item and window group, sets finish-button and quick-code visibility, optionally starts
 * product selection, and picks the starting mode from the session context.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing.Imaging;
using System.Linq;
using System.Threading;
using System.Windows;
using System.Windows.Annotations;
using System.Windows.Automation;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Documents;
using System.Windows.Media;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.GeneralUI;
using ZALDETIA.PartsConfigurator;
using WeltaRia.BusinessLogic;
using WeltaRia.Data;
using WeltaRia.DECGraphic.DecGraphicResources;

namespace WeltaRia.DECGraphic
{
    public partial class UXConfiguratorControl : UserControl, IUnitIsCompleteDisplayHost
    {
        #region Fields

        /// <summary>
        /// Relative layout sizes; each main-configurator value has a counterpart with the
        /// SUBCONFIGURATOR suffix.
        /// </summary>
        double DRAWING_RELATIVE_HEIGHT = 265;
        double DRAWING_RELATIVE_HEIGHT_SUBCONFIGURATOR = 215;
        double ANSWERS_RELATIVE_HEIGHT = 260.33;
        double ANSWERS_RELATIVE_HEIGHT_SUBCONFIGURATOR = 260;
        double TABS_RELATIVE_HEIGHT = 109.67;
        double TABS_RELATIVE_HEIGHT_SUBCONFIGURATOR = 110;
        double TABS_RELATIVE_WIDTH = 1;
        double TABS_RELATIVE_WIDTH_SUBCONFIGURATOR = 198.1;
        double MESSAGES_RELATIVE_WIDTH = 1;
        double MESSAGES_RELATIVE_WIDTH_SUBCONFIGURATOR = 332.1;
        /// <summary>
        /// These two are created when the field is initialized, so
        /// BuildNewControlsRequiredSinceThisIsAnRU can add them to gridTextEntry right after
        /// InitializeComponent, and Initialize can later collapse the messages control.
        /// </summary>
        RowDefinition rowMinMaxPreview = new RowDefinition();
        MessagesControlWPF ctrlMinMaxPreviewMsgs = new MessagesControlWPF();

        /// <summary>
        /// Lists of part tree nodes keyed by an integer database ID; starts empty.
        /// </summary>
        Dictionary<int, List<PartTreeNode>> m_lsAllPartTreeNodesByAdditionalDatabaseID = new Dictionary<int, List<PartTreeNode>>();

        // holds the location of the images within the database
        string m_sImagesFolderPath = string.Empty;

        // holds the location of the localized images within the database
        string m_sImagesLocalizedFolderPath = string.Empty;

        #endregion Fields

        #region Constructors

        /// <summary>
        /// The helper calls below touch named XAML elements such as gridTextEntry, txbDiffers and
        /// the finish buttons, so they must run after InitializeComponent has created them.
        /// </summary>
        public UXConfiguratorControl()
        {
            CallWidthDimensionUsesDiffersBreakout = false;
            CallHeightDimensionUsesDiffersBreakout = false;
            InitializeComponent();
            BuildNewControlsRequiredSinceThisIsAnRU();
            BuildDiffersButtonText();

            SetFeatureSearchTipsText();
            SetButtonText();
            textBlockHitEnter.Text = Strings.PressEnterOrSpaceToSelectTheHighlightedAnswer;
            tbQuantity.Text = Strings.QuantityLabel;

            // show tooltip on mullion buttons that are disabled but still visible
            ToolTipService.SetShowOnDisabled(butMullUnit, true);
            ToolTipService.SetShowOnDisabled(butMullUnitCopy, true);

            // The handler is attached once here, so it lasts for the life of the control.
            assessmentStrip.MinimizeChanged += new EventHandler(assessmentStrip_MinimizeChanged);

            // Touch detection runs once; the same flag drives the divits on all four splitters and
            // the touch mode of all six label buttons.
            bool bIsTouchEnabledMachine = ZALDETIA.CommonLibrary.UIHelper.IsTouchEnabledMachine();
            splLeftRight.DisplayDivit = bIsTouchEnabledMachine;
            splDrawingAnswers.DisplayDivit = bIsTouchEnabledMachine;
            splAnswersTabs.DisplayDivit = bIsTouchEnabledMachine;
            splVisualization.DisplayDivit = bIsTouchEnabledMachine;

            lblbutAdditional.InTouchMode = bIsTouchEnabledMachine;
            lblbutCancel.InTouchMode = bIsTouchEnabledMachine;
            lblbutFinish.InTouchMode = bIsTouchEnabledMachine;
            lblbutFinishAndCopy.InTouchMode = bIsTouchEnabledMachine;
            lblbutFinishAndNew.InTouchMode = bIsTouchEnabledMachine;
            lblbutFinishAndNext.InTouchMode = bIsTouchEnabledMachine;
            // For wpf to finish loading before we do anything else, a call must be made to Dispatcher.Invoke()
            if (!this.IsLoaded)
            {
                // The empty delegate does nothing itself. Invoking it synchronously at Render
                // priority makes the dispatcher first run work already queued at that priority or
                // higher, before the constructor returns. This only happens while the control is
                // not yet loaded.
                this.Dispatcher.Invoke(
                    () => { }, System.Windows.Threading.DispatcherPriority.Render);
            }
        }
        #endregion Constructors

        #region Methods

        #region Setting Up Strings and Controls from Load

        /// <summary>
        /// Adds an auto-height row to gridTextEntry and puts the preview-only messages control in
        /// it, spanning columns 0 and 1. The row index is fixed at 3, so the control sits in the
        /// appended row only when the grid already has exactly three rows. Width and Height of NaN
        /// mean auto size, so the stretch alignments fill the cell. The negative left margin pulls
        /// the control 7 units left.
        /// </summary>
        void BuildNewControlsRequiredSinceThisIsAnRU()
        {
            rowMinMaxPreview.Height = GridLength.Auto;
            rowMinMaxPreview.Name = "rowMinMaxPreview";
            gridTextEntry.RowDefinitions.Add(rowMinMaxPreview);
            ctrlMinMaxPreviewMsgs.Name = "ctrlMinMaxPreviewMsgs";
            ctrlMinMaxPreviewMsgs.Focusable = true;
            ctrlMinMaxPreviewMsgs.HorizontalAlignment = HorizontalAlignment.Stretch;
            ctrlMinMaxPreviewMsgs.VerticalAlignment = VerticalAlignment.Stretch;
            ctrlMinMaxPreviewMsgs.ClipToBounds = true;
            ctrlMinMaxPreviewMsgs.Width = double.NaN;
            ctrlMinMaxPreviewMsgs.Height = double.NaN;
            ctrlMinMaxPreviewMsgs.ForPreviewOnly = true;
            ctrlMinMaxPreviewMsgs.Margin = new Thickness(-7, 5, 0, 0);
            Grid.SetColumn(ctrlMinMaxPreviewMsgs, 0);
            Grid.SetColumnSpan(ctrlMinMaxPreviewMsgs, 2);
            Grid.SetRow(ctrlMinMaxPreviewMsgs, 3);
            gridTextEntry.Children.Add(ctrlMinMaxPreviewMsgs);
        }

        #region Setup Button Text

        /// <summary>
        /// Stacks the localized word vertically: each character becomes its own Run, with a
        /// LineBreak before every character but the first. For example, a two-letter text "Ab"
        /// gives Run "A", LineBreak, Run "B". An empty string adds nothing. Inlines are appended
        /// without clearing, so each call adds another copy.
        /// </summary>
        void BuildDiffersButtonText()
        {
            string sDiffers = Strings.Differs;
            if (txbDiffers != null)
            {
                bool bFirstIteration = true;
                foreach (char c in sDiffers)
                {
                    if(!bFirstIteration)
                        txbDiffers.Inlines.Add(new LineBreak());
                    txbDiffers.Inlines.Add(new Run(){Text = c.ToString()});
                    bFirstIteration = false;
                }
            }
        }

        void SetFeatureSearchTipsText()
        {
            txtFeatureSearchTip.Text = Strings.Tips;
            txtFeatureSearchTip1.Text = Strings.MultipleWordsAreSearchedAsAnExactPhrase;
            txtFeatureSearchTip2.Text = Strings.IncludeAMinimumOf2CharactersInYourSearch;
            txtFeatureSearchTip3.Text = Strings.ClearTheTextBoxAndClickAcceptToStartYourSearchOver;
        }

        /// <summary>
        /// Adds the two price sort choices to the advanced answer sort combo box. The Tag holds the
        /// sort type, and the Content puts the configured price name into the localized pattern. It
        /// needs Configuration, so Initialize calls it only after that property is set. Items are
        /// appended without clearing.
        /// </summary>
        void BuildPriceSortbyItems()
        { 
            ComboBoxItem cboItemLowToHigh = new ComboBoxItem();
            cboItemLowToHigh.Tag = AdvancedAnswerSortType.PriceLowToHigh;
            cboItemLowToHigh.Content = string.Format(Strings.PriceLowToHigh, Configuration.ConfiguratorAppConfig.ProductSearchPriceName);
            cboAdvancedAnswerSort.Items.Add(cboItemLowToHigh);

            ComboBoxItem cboItemHighToLow = new ComboBoxItem();
            cboItemHighToLow.Tag = AdvancedAnswerSortType.PriceHighToLow;
            cboItemHighToLow.Content = string.Format(Strings.PriceHighToLow, Configuration.ConfiguratorAppConfig.ProductSearchPriceName);
            cboAdvancedAnswerSort.Items.Add(cboItemHighToLow);
        }

        /// <summary>
        /// Sets the localized defaults. Initialize may later replace the clear-answers text and
        /// tooltip with configured values.
        /// </summary>
        void SetButtonText()
        {
            lblbutFinish.Content = Strings.FinishAndExit; butFinish.ToolTip = Strings.FinishAndExitTooltip;
            lblbutFinishAndCopy.Content = Strings.FinishAndCopy; butFinishAndCopy.ToolTip = Strings.FinishAndCopyTooltip;
            lblbutFinishAndNew.Content = Strings.FinishAndNew; butFinishAndNew.ToolTip = Strings.FinishAndNewTooltip;

            butClearAnswers.Content = Strings.ClearAnswersButtonText;
            butClearAnswers.ToolTip = Strings.ClearAnswersToolTip;

            lblbutFinishAndNext.Content = Strings.FinishAndNextButtonCaption;
            butFinishAndNext.ToolTip = Strings.FinishAndNextButtonTooltip;
        }

        #endregion Setup Button Text

        #endregion Setting Up Strings and Controls from Load

        /// <summary>
        /// Entry point after construction. It stores the four arguments and sets up titles, layout
        /// and business logic. It then runs InitializeConfiguration, which depends on those
        /// objects, and ends with RunPostInitializationWorkflow. Passing a null
        /// SubconfiguratorContextInformation means this is the main configurator.
        /// </summary>
        public void Initialize(CombinedProductSelectionAndDECConfiguration Configuration, WeltaRia.BusinessLogic.ConfigurationSessionContexts Context, SubconfiguratorContextInformation SubconfiguratorContextInformation, CombinedProductSelectionAndDEC ParentForm)
        {

            this.ComputedSizeInformation = new ComputedSizeInformation();

            this.Configuration = Configuration;
            this.Context = Context;
            this.SubconfiguratorContextInformation = SubconfiguratorContextInformation;
            this.ParentForm = ParentForm;
            // With no user, the expand-image button stays visible. Otherwise a true result from
            // the HideExpandImageButton security check collapses it.
            if (Configuration.User != null)
                butViewImageLarge.Visibility = Configuration.User.ValidateSecurity("HideExpandImageButton") ? Visibility.Collapsed : Visibility.Visible;
            else
                butViewImageLarge.Visibility = Visibility.Visible;
            this.ParentForm.PickingNomenclature = false;

            // The tab area starts collapsed only when the layout is ListInExpanders and the
            // preferences say not to show tabs.
            m_bTabControlCollapsed = ParentForm.ConfiguratorPreferences.DECLayout == ApplicationPrefs.DECFormLayouts.ListInExpanders && ParentForm.ConfiguratorPreferences.CombinedShowTabs == false;
            if (TabsAndMessagesControl != null)
                TabsAndMessagesControl.SetExpandCollapseToggleChecked(m_bTabControlCollapsed);

            ctrlDrawingContainer.ShowSimpleUnitDimensions = this.ParentForm.ConfiguratorPreferences.ShowSimpleUnitDimensions;
            ctrlMinMaxPreviewMsgs.Visibility = Visibility.Collapsed;

            m_strTopInfo = WeltaRia.BusinessLogic.ConfigurationSessionHelper.GetTopInfoForConfiguration(SubconfiguratorContextInformation != null, Configuration, Context);

            // The main configurator shows the top info in its own panel. A subconfigurator hides
            // the top-left area and the top info border and puts the same text at the end of the
            // window title instead.
            if (SubconfiguratorContextInformation == null)
            {
                MainConfiguratorTitle = Configuration.FormTitle;
                ParentForm.Title = MainConfiguratorTitle;
                tbTopInfo.Text = m_strTopInfo;
            }
            else
            {
                this.grdTopLeftSide.Visibility = Visibility.Collapsed;
                this.brdTopInfo.Visibility = Visibility.Collapsed;
                ParentForm.Title = this.Configuration.FormTitle + " - " + m_strTopInfo;
            }
            if (Configuration.ConfiguratorAppConfig.DisplayCurrentPKVersionInConfigurator)
            {
                // a version number of -1 marks a test release
                string pkReleaseText = Strings.PKReleaseVersion;
                if (Configuration.VersionInfo.OverallVerionNumber == -1)
                {
                    pkReleaseText = Strings.PKReleaseVersionTest;
                }
                else
                {
                    // Only the brand whose ID matches the current brand is checked, and the loop
                    // stops at the first match. If that brand is a hotfix, the hotfix wording
                    // replaces the normal release text. If no brand matches, the normal text
                    // stays.
                    foreach (var brand in Configuration.Brands)
                    {
                        if (brand.BrandID == this.Configuration.MainDataAccess.CurrentBrandID)
                        {
                            if (brand.IsHotFix)
                            {
                                pkReleaseText = Strings.PKReleaseVersionHotfix;
                            }
                            break;
                        }
                    }
                }
                // The chosen pattern is filled with the overall version number and added to
                // whatever title was set above.
                this.ParentForm.Title += " - " + string.Format(pkReleaseText, this.Configuration.VersionInfo.OverallVerionNumber); 
            }

            // The drawing border, visualization border and visualization splitter all start
            // collapsed.
            brdUnitDrawing.Visibility = Visibility.Collapsed;
            brdVisualization.Visibility = Visibility.Collapsed;
            splVisualization.Visibility = Visibility.Collapsed;

            this.QuestionHeaderObjects = new Queue<QuestionHeaderControlWPF>();
            this.QuestionObjects = new Queue<QuestionControlWPF>();

            // setup the requisite styles.   Apply them to the objects in the visual tree which are present when we initialize
            EnsureStyleDictionaryBuilt(false, Configuration.User, Configuration.ConfiguratorAppConfig.Brands);
            ApplyStyles(true);

            InitializeAdvancedAnswerSortOptions();

            double dTempLeft, dTempRight;
            // Saved side widths are used only for the ListInExpanders layout when the configurator
            // is not forced to maximize. Every other case uses the defaults.
            if (ParentForm.ConfiguratorPreferences.DECLayout == ApplicationPrefs.DECFormLayouts.ListInExpanders && Configuration.ConfiguratorAppConfig.AlwaysMaximizeConfigurator == false)
            {
                dTempLeft = this.ParentForm.ConfiguratorPreferences.CombinedLeftSideWidth;
                dTempRight = this.ParentForm.ConfiguratorPreferences.CombinedRightSideWidth;
            }
            else
            {
                dTempLeft = DefaultLeftSideRelativeWidth;
                dTempRight = DefaultRightSideRelativeWidth;
            }

            // Clamps both weights to at least 1, so a saved 0 or a negative value becomes 1 and
            // the star columns never collapse to nothing.
            dTempLeft = Math.Max(dTempLeft, 1);
            dTempRight = Math.Max(dTempRight, 1);

            m_dLeftSideRelativeWidth = dTempLeft;
            m_dRightSideRelativeWidth = dTempRight;

            // The main configurator adds 1 to each star weight, while a subconfigurator uses them
            // as they are. For example, weights 2 and 3 give 3* and 4* in the main configurator
            // but 2* and 3* in a subconfigurator.
            colLeftSide.Width = new GridLength(IsSubconfigurator ? m_dLeftSideRelativeWidth : m_dLeftSideRelativeWidth + 1, GridUnitType.Star);
            colRightSide.Width = new GridLength(IsSubconfigurator ? m_dRightSideRelativeWidth : m_dRightSideRelativeWidth + 1, GridUnitType.Star);

            // The main configurator and Concurrent sessions start with empty expansion
            // dictionaries. Other subconfigurators reuse the dictionary objects from the
            // subconfigurator information, so expand and collapse changes made here go into those
            // same instances.
            if (SubconfiguratorContextInformation == null || this.Context == WeltaRia.BusinessLogic.ConfigurationSessionContexts.Concurrent)
            {
                this.SectionTypeExpanded = new Dictionary<QuestionSectionType, bool>();
                this.WrappingSectionExpanded = new Dictionary<Guid, bool>();
                this.QuestionsSectionExpanded = new Dictionary<string, bool>();
                this.DimensionsSubsectionExpanded = new Dictionary<Guid, bool>();
            }
            else
            {
                this.SectionTypeExpanded = SubconfiguratorContextInformation.SectionTypeExpanded;
                this.WrappingSectionExpanded = SubconfiguratorContextInformation.WrappingSectionExpanded;
                this.QuestionsSectionExpanded = SubconfiguratorContextInformation.QuestionsSectionExpanded;
                this.DimensionsSubsectionExpanded = SubconfiguratorContextInformation.DimensionsSubsectionExpanded;
            }

            // initialize the warning textblock
            string sWarning = Configuration.ConfiguratorAppConfig.ConfiguratorViewWarningMessage;
            // A null or empty configured warning hides the textblock; otherwise its text is shown.
            if (string.IsNullOrEmpty(sWarning))
            {
                this.tbConfiguratorWarningMessage.Visibility = Visibility.Collapsed;
            }
            else
            {
                this.tbConfiguratorWarningMessage.Text = sWarning;
            }

            // These objects are created before InitializeConfiguration because that method and the
            // helpers it calls use AddFormBusinessLogic, ItemBusinessLogic and
            // BusinessLogicLayoutQuestions.
            AddFormBusinessLogic = new AddFormBusinessLogic(Configuration.AllDataAccess, Configuration.ConfiguratorAppObject, true);
            ItemBusinessLogic = new ItemBusinessLogic(Configuration.AllDataAccess, Configuration.ConfiguratorAppConfig, Configuration.CenterpointApplicationObject);
            BusinessLogicLayoutQuestions = new BusinessLogicLayoutQuestions(Configuration.ConfiguratorAppObject, true);
            BusinessLogicDEC = new BusinessLogicDEC(Configuration.ConfiguratorAppObject, true);
            BusinessLogicWrapping = new BusinessLogicWrapping(this.Configuration.ConfiguratorAppObject, true);
            // Numbers are shown in the configured display measurement type, with inches passed as
            // the manufacturer measurement type and the configured fraction tolerance.
            NumericDisplayParameters = new NumericDisplayParameters(this.Configuration.DisplayMeasurementType, ManufacturerMeasurementTypes.Inch, this.Configuration.FractionTolerance);
            // hide/show custom button
            butCustom.Content = Configuration.ConfiguratorAppConfig.CustomItemButtonName;

            // The how-to button appears only once the training helper reports it is initialized.
            butHowTo.Visibility = ZALDETIA.CommonLibrary.TrainingHelper.IsInitialized ? Visibility.Visible : Visibility.Collapsed;
            // object model has been initialized, now initialize rest of UI
            InitializeConfiguration();

            // Set only after InitializeConfiguration returns, so code run during that setup still
            // sees the earlier value.
            PastConstructor = true;
            NomenclatureSectionExpanded = false; // begin our nomenclature section collapsed
            NomenclatureWindowSetID = null;

            // Configured text and tooltip override the localized defaults only when they are not
            // null or empty.
            if (!String.IsNullOrEmpty(Configuration.ConfiguratorAppConfig.ClearAnswersButtonText))
                butClearAnswers.Content = Configuration.ConfiguratorAppConfig.ClearAnswersButtonText;

            if (!String.IsNullOrEmpty(Configuration.ConfiguratorAppConfig.ClearAnswersButtonToolTip))
                butClearAnswers.ToolTip = Configuration.ConfiguratorAppConfig.ClearAnswersButtonToolTip;

            BuildPriceSortbyItems();

            // The four answer and navigation click and keystroke counters start at zero for each
            // initialization.
            m_numAnswerClicks = 0;
            m_numAnswerKeyStrokes = 0;
            m_numNavClicks = 0;
            m_numNavKeyStrokes = 0;
            // A subconfigurator that was opened with a selected drawing shows that drawing
            // straight away.
            if (SubconfiguratorContextInformation != null && SubconfiguratorContextInformation.SelectedDrawingInformation != null)
            {
                ctrlDrawingContainer.DisplayDrawingFromSelectedDrawingInformation(SubconfiguratorContextInformation.SelectedDrawingInformation);
            }

            // Runs last, after all UI and object setup above is done.
            RunPostInitializationWorkflow();
        }

        /// <summary>
        /// InitializeWindowGroup reads this.NextLIM and this.AssessmentWindowGroup, so it runs
        /// after InitializeNextLIM and InitializeAssessment. The finish buttons, quick codes and
        /// product selection are set up next, and the context-based mode choice comes after them.
        /// </summary>
        void InitializeConfiguration()
        {
            // reset the view
            _nomenclatureBrandIDFilterAnswer = null;
            this.NomenclatureWindowSetID = null;

            // build object to track unfinished LIM
            InitializeNextLIM();

            // build object to track assessments
            InitializeAssessment();

            // setup the Top Panel data display and calculate new target
            bool bIsNewLineWithStartingConfiguration;
            bool bIsBuildWithoutConfiguration;
            InitializeWindowGroup(out bIsNewLineWithStartingConfiguration, out bIsBuildWithoutConfiguration);

            UpdateCloseButtonText();

            this.LoadCustomUIElements();

            // turn off buttons that should not be visible in certain mode
            Visibility finishButtonVisibility = Visibility.Visible;
            Visibility finishNewButtonVisibility = Visibility.Visible;
            Visibility finishCopyButtonVisibility = Visibility.Visible;
            Visibility finishNextButtonVisibility = Visibility.Visible;
            if (this.Configuration.AllowMultiselect == false)
            {
                finishNewButtonVisibility = Visibility.Collapsed;
                finishCopyButtonVisibility = Visibility.Collapsed;
            }
            // A subconfigurator or a session inside the sunroom configurator hides all four finish
            // buttons.
            if (this.SubconfiguratorContextInformation != null || this.Configuration.MainDataAccess.InSunRoomConfigurator == true)
            {
                finishButtonVisibility = Visibility.Collapsed;
                finishNewButtonVisibility = Visibility.Collapsed;
                finishCopyButtonVisibility = Visibility.Collapsed;
                finishNextButtonVisibility = Visibility.Collapsed;
            }
            if (this.Context == ConfigurationSessionContexts.EditLine && this.Configuration.ConfiguratorAppConfig.CanFinishAndNewWhenEditingLine == false)
                finishNewButtonVisibility = Visibility.Collapsed;
            // Finish-and-Next can show only in XPress sessions, and even there it is hidden when
            // global change from the configurator is enabled.
            if (Context == ConfigurationSessionContexts.UsingXPress)
            {
                finishNewButtonVisibility = Visibility.Collapsed;
                finishCopyButtonVisibility = Visibility.Collapsed;
                if (this.Configuration.CenterpointAppConfig.EnableGlobalChangeFromConfigurator)
                    finishNextButtonVisibility = Visibility.Collapsed;
            }
            else
            {
                finishNextButtonVisibility = Visibility.Collapsed;
            }
            if (Configuration.UsingProductList)
                finishNewButtonVisibility = Visibility.Collapsed;
            butFinish.Visibility = finishButtonVisibility;
            butFinishAndNew.Visibility = finishNewButtonVisibility;
            butFinishAndCopy.Visibility = finishCopyButtonVisibility;
            butFinishAndNext.Visibility = finishNextButtonVisibility;

            ConfigurationHelper.SetupClearAnswersButton(new ClearAnswersButtonSetupParams(false, this.IsSubconfigurator, true, this.Context, Configuration.ReadOnly, Configuration.UsingProductList), butClearAnswers);

            // disable the finish buttons when the configurator is read only
            if (this.SubconfiguratorContextInformation == null)
            {
                if (Configuration.ReadOnly)
                {
                    butFinish.IsEnabled = false;
                    butFinishAndCopy.IsEnabled = false;
                    butFinishAndNew.IsEnabled = false;
                    butFinishAndNext.IsEnabled = false;
                }
            }

            // Initialize differ breakouts
            ClearDiffersBreakoutQuestions();


            // Preselect Quick Code
            bool bSectionQuickCodeAdded = false;
            QuickCodeList quickCodes = null;
            bool bDoingNormalNewLineLogic = Context == ConfigurationSessionContexts.NewLine && bIsNewLineWithStartingConfiguration == false &&
                Configuration.ProductListSelections == null;
            bool bQuickCodesSetUpPerBrandNode = bDoingNormalNewLineLogic
                && Configuration.ConfiguratorAppConfig.EachBrandUsesSeparateNodeInProductTree == true
                && Configuration.ConfiguratorAppConfig.FilterQuickCodesByBrand == true;
            if (bDoingNormalNewLineLogic)
            {
                // In the per-brand case, the UI is set up right away with a null list. Otherwise
                // the full list is loaded, sorted and held until it can be filtered against the
                // product tree below.
                if (bQuickCodesSetUpPerBrandNode)
                {
                    SetupQuickCodeUILogic(null, out bSectionQuickCodeAdded);
                }
                else
                {
                    quickCodes = AddFormBusinessLogic.GetQuickCodes(Configuration.AllDataAccess);
                    quickCodes.Sort(new QuickCodeComparer());
                    bSectionQuickCodeAdded |= quickCodes.Count > 0;
                }
                // The flag also becomes true if the combo box already holds any items, whichever
                // path filled it.
                bSectionQuickCodeAdded |= cboQuickCode.Items.Count > 0;
            }
            // This value is also passed to product selection, and its negation goes to
            // SelectQuestion below.
            gridQuickCode.Visibility = bSectionQuickCodeAdded ? Visibility.Visible : Visibility.Collapsed;

            // Predictive pricing is looked up only when the window group and its app config exist;
            // otherwise the property keeps its earlier value.
            if (WindowGroup != null && WindowGroup.ParadigmPlusAppConfig != null)
            {
                ShowCustomerPriceDifferenceOnAnswers = CustomerPricingBusinessLogic.IsPredictivePricingEnabled(Configuration.User, WindowGroup.ParadigmPlusAppConfig);
            }

            // Product selection starts for a new line without a starting configuration, for
            // ProductMatch, and for a build without a configuration. ProductMatch opens in
            // search-results mode and the others in normal mode. The finish buttons are disabled
            // until a product is chosen.
            if ((Context == ConfigurationSessionContexts.NewLine && !bIsNewLineWithStartingConfiguration)
                    || Context == ConfigurationSessionContexts.ProductMatch
                    || bIsBuildWithoutConfiguration)
            {
                CurrentConfiguratorState = Context == ConfigurationSessionContexts.ProductMatch ?
                    CurrentConfiguratorState.ProductSearchResultsMode : CurrentConfiguratorState.Normal;
                butFinish.IsEnabled = false;
                butFinishAndCopy.IsEnabled = false;
                butFinishAndNew.IsEnabled = false;
                butFinishAndNext.IsEnabled = false;

                ProductTreeInfo productTreeInfo;
                QuestionSectionInformation productQuestionSectionInfo;
                ConfigurationSessionHelper.InitializeProductSelection(Configuration, ItemBusinessLogic, Context, AssessmentWindowGroup,
                    bSectionQuickCodeAdded, false, SubconfiguratorContextInformation, out productTreeInfo, out productQuestionSectionInfo);
                this.CurrentProductTree = productTreeInfo;

                // The product section is built at index 0. Its first child question becomes the
                // one to select, or null when the section has no questions.
                ProductSelectionSection = CreateQuestionHeaderControlFromSectionInfo(0, productQuestionSectionInfo);
                QuestionControlWPF qcActivationQuestion;
                if (ProductSelectionSection.stackPanelQuestions.Children.Count > 0)
                    qcActivationQuestion = (QuestionControlWPF)ProductSelectionSection.stackPanelQuestions.Children[0];
                else
                    qcActivationQuestion = null;
                stackPanelAccordion.Children.Add(ProductSelectionSection);
                SelectQuestion(qcActivationQuestion, !bSectionQuickCodeAdded, QuestionSelectedScrollBehavior.BringIntoView);
            }

            // This runs unless quick codes are filtered by brand with a separate tree node per
            // brand, because that case was already set up inside the first quick code block.
            // CurrentProductTree is used here without a null check. It was assigned in the product
            // selection block, which always runs when bDoingNormalNewLineLogic is true, since that
            // flag requires NewLine without a starting configuration.
            if (bDoingNormalNewLineLogic && !bQuickCodesSetUpPerBrandNode)
            {
                // The list loaded earlier is narrowed to codes found in the current product tree,
                // but only when that filter is configured.
                if (Configuration.ConfiguratorAppConfig.FilterQuickCodesByProductTree)
                {
                    quickCodes = AddFormBusinessLogic.FilterQuickCodesByTree(CurrentProductTree.ProductTree, quickCodes);
                }
                // The out argument replaces bSectionQuickCodeAdded, so the earlier combo-box count
                // check no longer counts once this runs.
                SetupQuickCodeUILogic(quickCodes, out bSectionQuickCodeAdded);
            }
            // If the block above did not run, the flag is unchanged and this gives the same result
            // as the earlier assignment.
            gridQuickCode.Visibility = bSectionQuickCodeAdded ? Visibility.Visible : Visibility.Collapsed;

            // The first matching branch picks the starting mode. A NewLine without a starting
            // configuration matches none of them, so it stays in the product selection set up
            // above. ModifyProductSelection reads SelectedUnits from the subconfigurator
            // information without a null check, so this context needs that information set.
            if (Context == ConfigurationSessionContexts.ModifyProductSelection)
            {
                SetInDECMode(false, this.SubconfiguratorContextInformation.SelectedUnits, false, false, false);
            }
            else if(Context == ConfigurationSessionContexts.Concurrent)
            {
                SetInDECMode(false, null, false, false, false);
            }
            else if (Context == ConfigurationSessionContexts.EditLine ||
                    (Context == ConfigurationSessionContexts.UsingXPress && bIsBuildWithoutConfiguration == false))
            {
                this.CompletedInitialConfigurationMethod = this.NextLIM.InitialConfigurationMethod;
                if (ConfigurationSessionHelper.IsNomenclatureBrand(Configuration, this.Configuration.MainDataAccess.CurrentBrandID))
                    SetInNomenclatureMode(true);
                else
                    SetInDECMode(false, null);
            }
            else if (bIsNewLineWithStartingConfiguration)
            {
                this.CompletedInitialConfigurationMethod = InitialConfigurationMethods.Undefined;
                SetInDECMode(false, null);
            }
            else if (Context == ConfigurationSessionContexts.ChangeProduct)
            {
                this.TentativeInitialConfigurationMethod = InitialConfigurationMethods.ProductMatch;
                if (Configuration.ChangeProductSearchResults != null)
                {
                    ChangeWindowGroupIfNotNomenclature();
                    SetInNomenclatureMode(true);
                }
                else if (Configuration.ChangeProductWindowset != null)
                {
                    this.WindowSetDimensionCache = new Dictionary<Guid, Dictionary<Guid, Guid>>();
                    CreateNomenclatureSection();
                    AddTopLevelSectionToUI(this.NomenclatureSection, false);
                    Question firstQuestionNeedingInput;
                    BusinessLogicLayoutQuestions.LayoutQuestionsNeedInput(Configuration.ChangeProductWindowset, out firstQuestionNeedingInput, null);
                    SetInProductMatchLayoutMode(Configuration.ChangeProductWindowset, firstQuestionNeedingInput);
                }
                else
                {
                    SetInDECMode(false, null);
                }
            }

            // These run after the mode is set, so the mullion, custom mull and additional buttons
            // reflect the chosen mode.
            SetMullUnitButtonEnabledAndVisibility();
            SetMullUnitCopyButtonEnabledAndVisibility();
            SetCustomMullRegionEnabledAndVisibility();
            ShowOrHideAdditionalButton();

            // Concurrent sessions hide the click-to-select prompt; every other context shows it.
            this.brdClickToSelect.Visibility = Context == ConfigurationSessionContexts.Concurrent ? Visibility.Collapsed : Visibility.Visible;
            //Subconfigurators should not display quote tags
            if (this.SubconfiguratorContextInformation == null)
            {
                // The main configurator shows the quantity label and box together, based on the
                // app config, quote and app object.
                Visibility quantityVisibility = ConfigurationSessionHelper.IsQuantityVisible(Configuration.ConfiguratorAppConfig,
                    Configuration.Quote, Configuration.ConfiguratorAppObject) ? Visibility.Visible : Visibility.Collapsed;
                tbQuantity.Visibility = quantityVisibility;
                txtQuantity.Visibility = quantityVisibility;
            }
            else
            {
                tbQuantity.Visibility = Visibility.Collapsed;
                txtQuantity.Visibility = Visibility.Collapsed;
            }

            // Recorded at the end, after all setup, as local time.
            ConfigurationStartTime = DateTime.Now;
        }

        /// <summary>
        /// Passes the current NextLIM to the helper and replaces it with the returned one, along
        /// with the booked flag and special order status. The top info text is replaced only when
        /// the helper returns text that is not blank, so otherwise the text set in Initialize
        /// stays.
        /// </summary>
        private void InitializeNextLIM()
        {
            bool bWasBooked;
            SpecialOrderStatus eStatus;
            string topInfoDisplay;
            this.NextLIM = ConfigurationSessionHelper.InitializeNextLIM(this.SubconfiguratorContextInformation, this.Context, this.Configuration, this.NextLIM, out bWasBooked, out eStatus, this.m_strTopInfo, out topInfoDisplay);
            this.WasBooked = bWasBooked;
            this.SpecialOrderStatus = eStatus;
            if (!string.IsNullOrWhiteSpace(topInfoDisplay))
            {
                tbTopInfo.Text = topInfoDisplay;
            }
        }

        /// <summary>
        /// Both flags start false and are then filled by the helper. The helper also writes the
        /// nomenclature brand filter answer, the original edit window group and the nomenclature
        /// window group fields directly through out arguments, before the result goes to
        /// SetWindowGroup.
        /// </summary>
        void InitializeWindowGroup(out bool isNewLineWithStartingConfiguration, out bool isBuildWithoutConfiguration)
        {
            isNewLineWithStartingConfiguration = false;
            isBuildWithoutConfiguration = false;
            SetWindowGroup(ConfigurationSessionHelper.InitializeWindowGroup(Context, Configuration, this.NextLIM, this.AssessmentWindowGroup, out _nomenclatureBrandIDFilterAnswer,
                out isNewLineWithStartingConfiguration, out isBuildWithoutConfiguration, out this.m_oOriginalEditWindowGroup, out _nomenclatureWindowGroup), false);

            // background workers use this
            this.SetCurrentConfigurationBrandID(this.WindowGroup.DataAccess.CurrentBrandID);
        }

        #endregion Methods

        /// <summary>
        /// Relative heights for the answer area in product match mode and in the advanced answer
        /// view.
        /// </summary>
        double ANSWERS_RELATIVE_HEIGHT_PROD_MATCH = 270;

        double ADV_ANSWERS_RELATIVE_HEIGHT = 396;

        /// <summary>
        /// Allows many readers at once or a single writer. Each enter must be matched by an exit on
        /// the same thread.
        /// </summary>
        ReaderWriterLockSlim m_oAdvancedAnswerLock = new ReaderWriterLockSlim();

        /// <summary>
        /// Used with lock statements; because it is a private instance, code outside this class
        /// cannot take the same lock.
        /// </summary>
        object m_oPMPTLock = new object();
    }
}
