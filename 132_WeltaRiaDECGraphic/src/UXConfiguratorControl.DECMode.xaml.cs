/*
 * Switches the configurator control from its product selection states into configuration mode and
 * lays out the drawing, answers and tabs rows. SetInDECMode first records how the initial
 * configuration was done. For a new line it hands the product selection window group, with any
 * accepted suggested defaults, to BusinessLogicDEC; when the resulting group is empty, it finishes
 * the unit as a custom process and stops there. Otherwise it resets the per-entry caches, builds
 * the drawing control and tabs panel the first time through, refreshes everything with
 * UpdateTheWorld and then selects a starting question. GetRenderControlConstructionParams supplies
 * the drawing setup, and SetDrawingAnswersTabsSectionsVisibility sizes the rows from saved
 * combined-layout preferences or from fixed constants.
 */
using DorroTo.RenderControl;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.PerformanceData;
using static ZALDETIA.CommonLibrary.PerformanceData.AddPerformanceDataStatic;
using WeltaRia.Data;
using WeltaRia.BusinessLogic;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Timers;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Ink;
using System.Windows.Interop;
using System.Windows.Shapes;
using System.Xml.Serialization;
using System.Windows.Controls.Primitives;
using System.Windows.Threading;
using System.Xml.Xsl;

namespace WeltaRia.DECGraphic
{
    /// <summary>
    /// Interaction logic for UXConfiguratorControl.xaml
    /// </summary>
    public partial class UXConfiguratorControl : System.Windows.Controls.UserControl, IUnitIsCompleteDisplayHost
    {
        #region Methods (5)

        // Private Methods (5) 

        #region Documentation Header
        /// <summary>
        /// This method is called when moving from one state to another. I.E. from one of the first two states to the DEC.
        /// </summary>
        /// <param name="ForNewLine">Is this for a new Line.</param>
        /// <param name="SelectedImageIDs">The IDs of the images to select.</param>
        /// <param name="FirstTimeForConfiguration">True if this is the first time that we've been in DEC for the current configuration session.</param>
        private void SetInDECMode(bool ForNewLine = false, List<Guid> SelectedImageIDs = null, bool FirstTimeForConfiguration = false, bool IsFinishAndCopy = false, bool applyingFavorite = false, bool? applyLineDefaults = null, LimitationList nomenclatureMessages = null)
        #endregion Documentation Header
        {

            // Reset ProductListSelections in ConfigurationObject when SetInDECMode() is called
            Configuration.ProductListSelections = null;

            // Collects the limitation messages that are passed to UpdateTheWorld. For a new line
            // the business logic call fills it first, and ChangeProductFailureMessages or
            // nomenclatureMessages can then replace it.
            LimitationList OriginalLimitations = null;

            // The tentative method becomes the completed one only on the first entry of a
            // configuration session, and only when a method was actually recorded.
            if (FirstTimeForConfiguration && TentativeInitialConfigurationMethod != ZALDETIA.CommonLibrary.Quotation.InitialConfigurationMethods.None)
            {
                // we need to do some special configuration time tracking - see bug #6132
                if (TentativeInitialConfigurationMethod == ZALDETIA.CommonLibrary.Quotation.InitialConfigurationMethods.GuidedProductSelection)
                {
                    // A nonzero leaf node ID means guided selection reached a leaf for this unit,
                    // so the method is narrowed to GuidedProductSelectionForThisUnit before it is
                    // promoted.
                    m_iSelectedGuidedProductSelectionNodeID = GetCurrentGuidedProductSelectionLeafNodeID();
                    if (m_iSelectedGuidedProductSelectionNodeID != 0)
                    {
                        TentativeInitialConfigurationMethod = ZALDETIA.CommonLibrary.Quotation.InitialConfigurationMethods.GuidedProductSelectionForThisUnit;
                    }
                }

                CompletedInitialConfigurationMethod = TentativeInitialConfigurationMethod;
            }

            // Cleared on every call, so later entries in the same session cannot promote it a
            // second time.
            TentativeInitialConfigurationMethod = ZALDETIA.CommonLibrary.Quotation.InitialConfigurationMethods.None;

            if (ForNewLine)
            {
                //Create each window in the PS Configurator's Windowgroup and return the new winodgroup to DEC
                try
                {
                    AWindowGroup productSelectionWindowGroup;
                    NomenclatureRoles Role;
                    // The assessment window context draws from AssessmentWindowGroup with the
                    // assessment role. Every other context uses _nomenclatureWindowGroup, which
                    // this method creates further down when no group exists yet.
                    if (Context == ConfigurationSessionContexts.Assessment_Window)
                    {
                        productSelectionWindowGroup = AssessmentWindowGroup;
                        Role = NomenclatureRoles.AssessmentWindow;
                    }
                    else
                    {
                        productSelectionWindowGroup = _nomenclatureWindowGroup;
                        Role = NomenclatureRoles.NomenclatureWindow;
                    }
                    GlobalChangeList changeList = new GlobalChangeList(); // Changes may or may not exist
                    if (applyLineDefaults.HasValue) //Could be false, so can't simply do an exists check.
                    {
                        // Records whether company defaults were applied or declined. When
                        // performance data can't be recorded, the call is skipped and the defaults
                        // are still processed.
                        if (CanRecordPerformanceData)
                            ZALDETIA.CommonLibrary.PerformanceData.AddPerformanceDataStatic.AddPerformanceDataObject.InsertPerformanceRecordOperationTotals(applyLineDefaults.Value ? ZALDETIA.CommonLibrary.PerformanceData.OperationType.ApplyCompanyDefaults : ZALDETIA.CommonLibrary.PerformanceData.OperationType.DeclineCompanyDefaults, true, ConfiguratorTypes.WindowAndDoor, 1, true, CurrentConfigurationBrandID);
                        // Only an explicit true applies the suggestions. Each suggested change for
                        // the current brand becomes a GlobalChange flagged MatchUnanswered, and
                        // changes for other brands are dropped.
                        if (applyLineDefaults.Value && Configuration.UserConfigurationChanges != null)
                        {
                            foreach (UserConfigurationChange change in Configuration.UserConfigurationChanges.GetSuggestedChanges(UserConfigurationChangeWorkflows.SuggestedChanges))
                            {
                                if (CurrentConfigurationBrandID == change.BrandID)
                                {
                                    changeList.Add(new GlobalChange() { MatchUnanswered = true, Name = change.Question, ReplacementValue = change.Answer });
                                }
                            }
                        }
                    }
                    // Passes both window groups, the role, the change list and the favorite flag.
                    // The limitations come back through the out parameter, and the window and
                    // grille preference counters are updated by ref.
                    BusinessLogicDEC.BetweenInitialProductSelectionAndDEC(WindowGroup, productSelectionWindowGroup, out OriginalLimitations, Configuration.SpecialOrderUnitByDefault, ref m_iWindowPreferencesUsed, ref m_iGrillePreferencesUsed, Role, changeList, null, applyingFavorite);
                }
                catch (Exception er)
                {
                    // The error is shown and execution goes on with the empty-group check and the
                    // rest of the setup.
                    ParentForm.DisplayErrorHandlerForm(er);
                }
                // If the window group is empty, force a custom process and bail out.
                if (Configuration.ConfiguratorAppConfig.EmptyWindowGroupsAreCustomProcess && WeltaRia.WindowGroup.IsWindowGroupEmpty(WindowGroup))
                {
                    // The finish handler runs first with no sender or arguments. The custom
                    // process flags are set on the mull groups after it, and the method returns
                    // before any configuration-mode UI is built.
                    this.butFinish_Click(null, null);

                    // When there are no mull groups, one is added with fresh common and wrapping
                    // objects and an empty question group list, so the loop below has at least one
                    // group to flag.
                    if (this.WindowGroup.mullWindowGroups.Count == 0)
                    {
                        MullWindowGroups newmullWindowGroupCustom = new MullWindowGroups();
                        newmullWindowGroupCustom.CommonDLL = new VSACommon();
                        newmullWindowGroupCustom.WrappingDLL = new VSAWrapping();
                        newmullWindowGroupCustom.WrappingDLL.QuestionGroups = new QuestionGroupList();

                        this.WindowGroup.mullWindowGroups.Add(newmullWindowGroupCustom);
                    }

                    foreach (AMullWindowGroup windowSet in this.WindowGroup.mullWindowGroups)
                    {
                        windowSet.CommonDLL.CustomProcess = true;
                        windowSet.CommonDLL.UserSelectedCustomProcess = true;
                    }
                    return;
                }
            }

            // Change-product failure messages take precedence and are consumed, being set to null,
            // so a later entry does not show them again. Nomenclature messages are used only when
            // there are none.
            if (Configuration != null && Configuration.ChangeProductFailureMessages != null)
            {
                OriginalLimitations = Configuration.ChangeProductFailureMessages;
                Configuration.ChangeProductFailureMessages = null;
            }
            else if (nomenclatureMessages != null)
            {
                OriginalLimitations = nomenclatureMessages;
            }

            //holds on to any entered values
            HandleSaveTextEntryQuantity(null, false, true);

            //collapsed grid that contained cancel button to start over
            this.gridSecondaryAcceptCancel.Visibility = System.Windows.Visibility.Collapsed;

            // The state changes before the buttons, caches and drawing are set up, so the code
            // below runs in configuration mode.
            this.CurrentConfiguratorState = CurrentConfiguratorState.ConfigurationMode;

            // In read-only configurations the finish buttons are left as they were.
            if (!Configuration.ReadOnly)
            {
                this.butFinish.IsEnabled = true;
                this.butFinishAndCopy.IsEnabled = true;
                this.butFinishAndNew.IsEnabled = true;
                // Finish-and-next needs the assessment window context and at least one more line
                // after the current one. Example: 5 lines to build with 3 output masters gives 5 >
                // 4, so it is enabled; with 4 lines, 4 > 4 is false.
                this.butFinishAndNext.IsEnabled = Context == ConfigurationSessionContexts.Assessment_Window && (Configuration.LinesToBuild.Count > Configuration.OutputLineItemMasters.Count + 1);
            }

            // Every entry starts with empty ID lookup caches, so entries built for a previous
            // window group are not carried over.
            this.WindowGroupTipToTipDimensionIDs = new Dictionary<int, Guid>();
            this.WindowSetStaticPropIDs = new Dictionary<Guid, Dictionary<int, Guid>>();
            this.WindowSetDimensionCache = new Dictionary<Guid, Dictionary<Guid, Guid>>();
            this.HorizontalMullExtensibleQuestionsCache = new Dictionary<int, Guid>();
            this.VerticalMullExtensibleQuestionsCache = new Dictionary<int, Guid>();
            this.WrappingQuestionCache = new Dictionary<Guid, Dictionary<Guid, Guid>>();
            this.WrappingCategoryCache = new Dictionary<Guid, Dictionary<Guid, Guid>>();

            this.gridQuickCode.Visibility = System.Windows.Visibility.Collapsed;
            // Clears the forced differs-breakout question list and the width and height breakout
            // flags on each entry.
            ClearDiffersBreakoutQuestions();

            //Send to setup the drawing control
            if (!this.ctrlDrawingContainer.DrawingContainerInitialized)
            {
                // These are the required preferences
                var renderControlParameters = GetRenderControlConstructionParams(Configuration, true, Context, this.SubconfiguratorContextInformation);

                //Set up the drawing control
                this.ctrlDrawingContainer.InitializeDrawingControl(renderControlParameters, false, false, CanRecordPerformanceData);
                // Runs inside the DrawingContainerInitialized guard, like the event subscriptions
                // below, so re-entering configuration mode neither re-initializes the drawing nor
                // subscribes the handlers twice.
                ctrlDrawingContainer.ApplyDrawingConfigurationSettings(Configuration, Context);

                // for human tracking purposes
                this.ctrlDrawingContainer.BeforeDXFGeneration += Configuration.DrawingRenderControl_BeforeDXFGeneration;
                this.ctrlDrawingContainer.AfterDXFGeneration += Configuration.DrawingRenderControl_AfterDXFGeneration;
                this.ctrlDrawingContainer.DrawingEnabledUpdated += ctrlDrawingContainer_DrawingEnabledChanged;

                //Add event handlers
                if (Context != ConfigurationSessionContexts.Unit_View)
                {
                    // Selection, rotation and custom menu handlers are attached only outside
                    // Unit_View, which matches the view-only construction parameters used for that
                    // context.
                    this.ctrlDrawingContainer.BeforeSelectedOrUnselectedImage += new DorroTo.RenderControl.RenderControl.BeforeSelectedOrUnselectedImageHandler(this.DrawingControl_BeforeSelectedOrUnselectedImage);
                    this.ctrlDrawingContainer.OnSelectedImages += new DorroTo.RenderControl.RenderControl.OnSelectedImagesHandler(this.DrawingControl_SelectedImages);
                    this.ctrlDrawingContainer.OnImageRotation += new DorroTo.RenderControl.RenderControl.OnImageRotationHandler(this.DrawingControl_ImageRotation);
                    this.ctrlDrawingContainer.CustomMenuItemClicked += new EventHandler<CustomMenuItemClickedEventArgs>(this.DrawingControl_CustomMenuItemClicked);
                }

            }

            //Has to be after the initialize, or it is completly overwitten on re-entry.

            if (SelectedImageIDs != null)
            {
                this.SetActiveImageItems(SelectedImageIDs, false);
            }

            // The tabs and messages panel is created only once. Its relative widths depend on
            // whether this control runs as a subconfigurator.
            if (TabsAndMessagesControl == null)
            {
                double TabsRelativeWidth, MessagesRelativeWidth;

                if (this.SubconfiguratorContextInformation == null)
                {
                    TabsRelativeWidth = TABS_RELATIVE_WIDTH;
                    MessagesRelativeWidth = MESSAGES_RELATIVE_WIDTH;
                }
                else
                {
                    TabsRelativeWidth = TABS_RELATIVE_WIDTH_SUBCONFIGURATOR;
                    MessagesRelativeWidth = MESSAGES_RELATIVE_WIDTH_SUBCONFIGURATOR;
                }

                // The panel gets the current window group and the preference sets. The
                // m_bTabControlCollapsed value passed here is the one left by any earlier layout
                // pass.
                TabsAndMessagesControl = new UXConfiguratorTabsAndMessages(Configuration.ConfiguratorAppConfig, Configuration.User, Configuration.ConfiguratorAppObject, WindowGroup, Configuration.MainDataAccess, CurrentStyles, this.m_bTabControlCollapsed, TabsRelativeWidth, MessagesRelativeWidth, this.DimensionPreferences, this.NonDimensionPreferences, NumericDisplayParameters, this.ParentForm.ConfiguratorPreferences, Configuration.ProgrammingPoints);
                TabsAndMessagesControl.Name = "TabsAndMessagesDisplay";

                TabsAndMessagesControl.TabsVisibilityToggled += new RoutedEventHandler(TabsAndMessagesControl_VisibilityToggled);
                //LimitationMessages control. Raise a new handler to listen to the double
                //click on the limitation in order to take appropiate action.
                TabsAndMessagesControl.LimitationDoubleClick += new MessageEventHandlerWPF(LimitationContainer_LimitationDoubleClick);

                // Placed in row 6 of the right-side grid, spanning 3 columns.
                Grid.SetRow(TabsAndMessagesControl, 6);
                Grid.SetColumnSpan(TabsAndMessagesControl, 3);
                this.gridRightSideDisplay.Children.Add(TabsAndMessagesControl);
            }

            // Finish-and-copy leaves the drawing, answers and tabs row sizes as they were, instead
            // of resetting them from preferences.
            if (IsFinishAndCopy == false)
            {
                SetDrawingAnswersTabsSectionsVisibility(null);
            }

            SetMullUnitButtonEnabledAndVisibility();

            SetMullUnitCopyButtonEnabledAndVisibility();
            SetCustomMullRegionEnabledAndVisibility();

            // A nomenclature window group is built once, and only outside the sunroom configurator
            // and subconfigurators, when neither an assessment nor a nomenclature group exists.
            // The first product selection brand flagged as nomenclature is used, and the loop
            // stops there.
            if (AssessmentWindowGroup == null && _nomenclatureWindowGroup == null && !Configuration.MainDataAccess.InSunRoomConfigurator
                && this.SubconfiguratorContextInformation == null)
            {
                foreach (IAppDataAccess NomenclatureBrand in Configuration.AllDataAccess.ProductSelectionBrands)
                {
                    if (NomenclatureBrand.IsNomenclatureBrand)
                    {
                        _nomenclatureWindowGroup = AddFormBusinessLogic.GetNewWindowGroupFromExistingGroup(NomenclatureBrand, this.WindowGroup);
                        break;
                    }
                }
            }

            // Old question and answer snapshots are dropped before the full refresh below.
            if(OldQASnapshots != null)
            {
                OldQASnapshots.Clear();
            }
            // The flag is raised only for the duration of this refresh; the question to select is
            // chosen explicitly afterwards.
            this.SkipQuestionSelectionOnRefresh = true;

            // FirstTimeForConfiguration and the limitations gathered above are passed into the
            // refresh.
            UpdateTheWorld(false, false, null, FirstTimeForConfiguration, true, null, OriginalLimitations);
            this.SkipQuestionSelectionOnRefresh = false;


            QuestionControlWPF SelectThisQuestion = null;

            //If this is an added line, preset the first question to selected
            bool DoSelectFirstQuestionNotYetSelected = true;
            // For a new line, the initial question metrics use the current brand, the product
            // selection sub-question count (null when that section or its data is missing), the
            // question section list, and whether the brand has any preferences.
            if (ForNewLine)
            {
                int PrefCount = this.WindowGroup.DataAccess.GetPreferences(new List<int>
                {
                    this.WindowGroup.DataAccess.CurrentBrandID
                }).Count;

                Int32? numberOfQuestions = null;
                if (this.ProductSelectionSection != null && this.ProductSelectionSection.QuestionSectionInformation != null && this.ProductSelectionSection.QuestionSectionInformation.SubQuestions != null)
                {
                    numberOfQuestions = this.ProductSelectionSection.QuestionSectionInformation.SubQuestions.Count;
                }
                BusinessLogicDEC.CalculateInitalQuestionMetrics(this.WindowGroup.DataAccess.CurrentBrandID,
                    numberOfQuestions,
                    oQuestionSectionInformationList,
                    PrefCount > 0);
            }

            // Only while this subconfigurator is still being constructed, and only when the launch
            // named something to select. The checks run in order: an explicit question, then a
            // dimension, then grille type, then grille pattern.
            if (this.SubconfiguratorContextInformation != null && !PastConstructor &&
                this.SubconfiguratorContextInformation.ObjectToSelectContext != DoubleClickLimitationQuestionContext.None)
            {
                // Select Question based on how with subconfigurator was launched.
                if (this.SubconfiguratorContextInformation.QuestionToSelect != null)
                {
                    SelectThisQuestion = FindQuestion(this.SubconfiguratorContextInformation.QuestionToSelect.QuestionID, false, default(QuestionClass), this.SubconfiguratorContextInformation.QuestionToSelect.DisplayName, string.Empty, null);
                } // Select Dimension
                else if (this.SubconfiguratorContextInformation.DimensionToSelect != null)
                {
                    SelectThisQuestion = FindQuestion(this.SubconfiguratorContextInformation.DimensionToSelect.DimensionID, true, default(QuestionClass), this.SubconfiguratorContextInformation.DimensionToSelect.DisplayName, string.Empty, null);
                }
                else if (this.SubconfiguratorContextInformation.ObjectToSelectContext == DoubleClickLimitationQuestionContext.GrilleType)
                {
                    SelectThisQuestion = FindQuestion(BusinessLogicQandA.GRILLE_TYPE_ID, false, default(QuestionClass), null, null, null);
                }
                else if (this.SubconfiguratorContextInformation.ObjectToSelectContext == DoubleClickLimitationQuestionContext.GrillePattern)
                {
                    SelectThisQuestion = FindQuestion(BusinessLogicQandA.GRILLE_PATTERN_ID, false, default(QuestionClass), null, null, null);
                }

                // Bug 5496
                if (SelectThisQuestion == null)
                {
                    // When nothing was found, the fallback to the first auto-advance question is
                    // allowed only if the subconfigurator was launched by clicking the drawing. In
                    // every other case no question is selected.
                    DoSelectFirstQuestionNotYetSelected = (this.SubconfiguratorContextInformation.SubconfiguratorLaunchedFrom == SubconfiguratorLaunchedFrom.ClickOnDrawing);                    
                }
            }

            // Fallback used when no question was chosen above: the first auto-advance question not
            // yet selected. The flag for a selected unanswered sub-question is not used here.
            if (SelectThisQuestion == null && DoSelectFirstQuestionNotYetSelected)
            {
                bool NoAnswerSubQuestionSelected;
                // Try to get the first non-Guide, AutoAdvance, QuestionNotYetSelected subQ
                SelectThisQuestion = GetFirstAutoAdvanceQuestion(out NoAnswerSubQuestionSelected);
                
            }

            // SelectThisQuestion can still be null at this point, for example when a
            // subconfigurator launch matched nothing and did not come from the drawing.
            SelectQuestion(SelectThisQuestion, true, QuestionSelectedScrollBehavior.ScrollToMiddle);



        }

        /// <summary>
        /// Builds the drawing parameters for the context. Unit_View is view-only: no hot select and
        /// no rotation, with dimensions and text primes shown. Other contexts allow multi-select
        /// and take the highlight color and rotation setting from the application config.
        /// </summary>
        private static DorroTo.RenderControl.RenderControlConstructionParameters GetRenderControlConstructionParams(CombinedProductSelectionAndDECConfiguration configuration, bool allowOptionsWithSideEffects, ConfigurationSessionContexts context, SubconfiguratorContextInformation subconfiguratorContextInformation)
        {
            DorroTo.RenderControl.RenderControlConstructionParameters renderControlParameters = new DorroTo.RenderControl.RenderControlConstructionParameters();
            renderControlParameters.SkipDuplicateCustomBackgroundSettings = true;

            if (context == ConfigurationSessionContexts.Unit_View)
            {
                // Viewing only: no selection or rotation
                renderControlParameters.RemoveLeadingSpace = true;
                renderControlParameters.HideDimensions = false;
                renderControlParameters.HideTextPrimes = false;
                renderControlParameters.DisableHotSelect = true;
                renderControlParameters.AllowRotation = false;
            }
            else
            {
                renderControlParameters.MultiSelect = true;
                renderControlParameters.HotColor = configuration.ConfiguratorAppConfig.DrawingHighlightColor;
                renderControlParameters.AllowRotation = configuration.ConfiguratorAppConfig.AllowRotationInRenderControl;
                // The grille copy/mirror option needs all three conditions: side-effect options
                // allowed, a subconfigurator context, and the config switch. This method passes
                // true for the first one.
                renderControlParameters.GrilleCopyMirrorOptionVisible = allowOptionsWithSideEffects && subconfiguratorContextInformation != null && configuration.ConfiguratorAppConfig.EnableGrilleCopyMirror;
            }

            return renderControlParameters;
        }

        /// <summary>
        /// Resets the differs-breakout state: an empty forced question list and both dimension
        /// flags false.
        /// </summary>
        private void ClearDiffersBreakoutQuestions()
        {
            this.ForceDiffersBreakoutsForQuestions = new List<Guid>();
            this.CallWidthDimensionUsesDiffersBreakout = false;
            this.CallHeightDimensionUsesDiffersBreakout = false;
        }

        /// <summary>
        /// Sizes the drawing, answers and tabs rows and syncs the tabs panel and splitters with the
        /// result. With no argument the tab visibility comes from preferences or defaults; true or
        /// false overrides it.
        /// </summary>
        private void SetDrawingAnswersTabsSectionsVisibility(bool? DisplayTabs = null)
        {
            bool showTabs = false;

            // Saved combined heights are used only for the AllCombined layout when the
            // configurator is not forced to stay maximized. Every other case uses the
            // relative-height constants.
            if (ParentForm.ConfiguratorPreferences.DECLayout == ApplicationPrefs.DECFormLayouts.AllCombined && !Configuration.ConfiguratorAppConfig.AlwaysMaximizeConfigurator)
            {
                //slight defensiveness
                double drawingHeight = System.Math.Max(ParentForm.ConfiguratorPreferences.CombinedDrawingHeight, 1.0);
                // Clamping to 1.0 keeps every star weight positive. A saved height of 0 becomes 1,
                // so the row still takes a share of the space.
                double answersHeight = System.Math.Max(ParentForm.ConfiguratorPreferences.CombinedAnswersHeight, 1.0);
                double tabsHeight = System.Math.Max(ParentForm.ConfiguratorPreferences.CombinedTabsHeight, 1.0);

                if (DisplayTabs.HasValue)
                {
                    showTabs = DisplayTabs.Value;
                    // The split applies only when tabs are requested shown but were hidden in the
                    // saved layout. Example: answers 4 gives answers 2 and tabs 2; answers 1.5
                    // halves to 0.75, which clamps to 1, so both get 1.
                    if (showTabs && showTabs != ParentForm.ConfiguratorPreferences.CombinedShowTabs)
                    {
                        // Tabs were hidden in the saved layout, so share the answers space with them
                        answersHeight = System.Math.Max(answersHeight / 2.0, 1.0);
                        tabsHeight = answersHeight;
                    }
                }
                else
                {
                    showTabs = ParentForm.ConfiguratorPreferences.CombinedShowTabs;
                }

                // Star heights split the space in proportion, while the drawing keeps a 35-pixel
                // minimum.
                this.rowUnitDrawing.Height = new GridLength(drawingHeight, GridUnitType.Star);
                this.rowUnitDrawing.MinHeight = 35;
                this.rowAnswersDisplay.Height = new GridLength(answersHeight, GridUnitType.Star);
                if (showTabs)
                {
                    this.rowTabs.Height = new GridLength(tabsHeight, GridUnitType.Star);
                    this.rowTabs.MinHeight = 35;
                }
                else
                {
                    // A hidden tabs row shrinks to a fixed 25-pixel strip with no minimum height.
                    this.rowTabs.MinHeight = 0;
                    this.rowTabs.Height = new GridLength(25, GridUnitType.Pixel);
                }
            }
            else
            {
                // Fixed relative heights, with separate constants when running as a
                // subconfigurator.
                this.rowUnitDrawing.Height = new GridLength(this.SubconfiguratorContextInformation == null ? DRAWING_RELATIVE_HEIGHT : DRAWING_RELATIVE_HEIGHT_SUBCONFIGURATOR, GridUnitType.Star);
                this.rowUnitDrawing.MinHeight = 35;
                this.rowAnswersDisplay.Height = new GridLength(this.SubconfiguratorContextInformation == null ? ANSWERS_RELATIVE_HEIGHT : ANSWERS_RELATIVE_HEIGHT_SUBCONFIGURATOR, GridUnitType.Star);

                if (DisplayTabs.HasValue)
                {
                    showTabs = DisplayTabs.Value;
                }
                else
                {
                    // Outside the combined layout, tabs are shown unless the caller says
                    // otherwise. The combined layout uses the saved preference instead.
                    showTabs = true;
                }

                if (showTabs)
                {
                    this.rowTabs.Height = new GridLength(this.SubconfiguratorContextInformation == null ? TABS_RELATIVE_HEIGHT : TABS_RELATIVE_HEIGHT_SUBCONFIGURATOR, GridUnitType.Star);
                    this.rowTabs.MinHeight = 35;
                }
                else
                {
                    this.rowTabs.MinHeight = 0;
                    this.rowTabs.Height = new GridLength(25, GridUnitType.Pixel);
                }
            }

            // The collapsed flag is kept as the inverse of showTabs and pushed to the panel's
            // toggle. Collapsing also hides the splitter between answers and tabs.
            this.m_bTabControlCollapsed = !showTabs;

            if (this.TabsAndMessagesControl != null)
            {
                this.TabsAndMessagesControl.SetExpandCollapseToggleChecked(this.m_bTabControlCollapsed);
                this.TabsAndMessagesControl.Visibility = System.Windows.Visibility.Visible;
            }

            //Make sure these controls are visible
            this.brdUnitDrawing.Visibility = System.Windows.Visibility.Visible;
            this.splDrawingAnswers.Visibility = System.Windows.Visibility.Visible;
            this.splAnswersTabs.Visibility = this.m_bTabControlCollapsed ? System.Windows.Visibility.Collapsed : System.Windows.Visibility.Visible;

            // Product photos are refreshed after the rows are sized.
            UpdateProductPhotos();
        }

        /// <summary>
        /// Subscribed when the tabs panel is created; it forwards a double-clicked limitation to
        /// the shared handler.
        /// </summary>
        private void LimitationContainer_LimitationDoubleClick(Limitations MessageSource)
        {
            this.HandleLimitationContainerDoubleClick(MessageSource);
        }

        #endregion Methods
    }
}
