using System;
using System.Collections.Generic;
using System.Linq;
using ZALDETIA.CommonLibrary;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using WeltaRia.BusinessLogic;
using WeltaRia.Data;
using WeltaRia.UI;
using ZALDETIA.CustomUIFramework;
using ZALDETIA.CustomUIFramework.Regions;
using WeltaRia.DECGraphic.CustomUI;
using WeltaRia.DECGraphic.CustomUIEvents;
using WeltaRia.DECGraphic.DecGraphicResources;
using System.Reflection;
using System.Xml.Schema;

namespace WeltaRia.DECGraphic
{
    /// <summary>
    /// Interaction logic for UXConfiguratorControl.xaml
    /// </summary>
    public partial class UXConfiguratorControl : UserControl, IUnitIsCompleteDisplayHost
    {
        #region Custom UI Code

        private void LoadCustomUIElements()
        {
            // Each event is subscribed only when it has no subscribers yet, so calling this again
            // does not add a second handler on the same region.
            if (Configuration.ProgrammingPoints != null)
            {
                m_oCustomBootstrapper = Configuration.ProgrammingPoints.GetCustomUIFrameworkInstance();

                if (m_oCustomBootstrapper != null)
                {
                    CustomMullRegionParameters oParams = GetCurrentCustomMullRegionParameters();

                    // The custom region is loaded once. Later calls reuse it and only make sure
                    // the subscriptions are in place.
                    if (m_CustomMullRegion == null)
                    {
                        m_CustomMullRegion = m_oCustomBootstrapper.LoadCustomRegion(this.stkMullPanel, "stkMullPanel",
                            oParams);
                    }

                    if (m_CustomMullRegion != null)
                    {
                        if (!m_CustomMullRegion.RegionEventAggregator.GetEvent<CustomConfiguratorRefreshEvent>().HasSubscribers)
                        {
                            m_CustomMullRegion.RegionEventAggregator.GetEvent<CustomConfiguratorRefreshEvent>().Subscribe(
                                delegate (CustomMullRegionParameters oEventParams)
                                {
                                    UpdateTheWorld(false, false, oEventParams.SubconfiguratorContextInformation, false, false, "", null);
                                });
                        }

                        if (!m_CustomMullRegion.RegionEventAggregator.GetEvent<CustomMullRegionGetCurrentParameters>().HasSubscribers)
                        {
                            m_CustomMullRegion.RegionEventAggregator.GetEvent<CustomMullRegionGetCurrentParameters>().Subscribe(
                                delegate(CustomMullRegionParameters oEventParams)
                                {
                                    SendCurrentCustomMullRegionParameters();
                                });
                        }
                    }
                }
            }
        }

        private CustomMullRegionParameters GetCurrentCustomMullRegionParameters()
        {
            return new CustomMullRegionParameters(this.WindowGroup, Configuration.ConfiguratorAppObject, 
                Configuration, this.ParentForm, Configuration.User, SubconfiguratorContextInformation, CurrentStyles);
        }

        private void SendCurrentCustomMullRegionParameters()
        {
            if (m_CustomMullRegion != null)
            {
                m_CustomMullRegion.RegionEventAggregator.GetEvent<CustomMullRegionSendCurrentParameters>()
                    .Publish(GetCurrentCustomMullRegionParameters());
            }
        }
        #endregion

        /// <summary>
        /// Initializes the UI logic class responsible for running Quick Codes.
        /// </summary>
        private void SetupQuickCodeUILogic(QuickCodeList oCodeslist, out bool bQuickCodesAvailable)
        {
            // Handlers are removed from the previous logic instance before it is replaced, so an
            // old instance does not stay wired to this screen.
            UnwireQuickCodeUILogic();
            QuickCodeUILogic = new QuickCodeUILogic(lblQuickCode, cboQuickCode, butSelect, null,
                                                    Configuration.AllDataAccess, Configuration.ConfiguratorAppConfig, gridQuickCode, oCodeslist, out bQuickCodesAvailable);
            QuickCodeUILogic.QuickCodePreviewControlLoaded += QuickCodeUILogic_QuickCodePreviewControlLoaded;
            QuickCodeUILogic.QuickCodeSelected += PerformQuickCode;
        }

        private void UpdateCloseButtonText()
        {
            string buttonText, toolTipText;

            // Update Text on Close Button Depending on what screen we are on. 
            // For mainline we will always show "Cancel".
            // For subconfigurator we will always show "Close"
            if (Context == ConfigurationSessionContexts.UnitReviewer || SubconfiguratorContextInformation == null && ((IDataAccess)Configuration.MainDataAccess).InSunRoomConfigurator == false)
            {
                buttonText = DecGraphicResources.Strings.CancelConfiguratorButtonText;
                toolTipText = DecGraphicResources.Strings.CancelConfiguratorButtonToolTip;
            }
            else
            {
                buttonText = DecGraphicResources.Strings.CloseConfiguratorButtonText;
                toolTipText = DecGraphicResources.Strings.CloseSubconfiguratorTooltip;
            }

            lblbutCancel.Content = buttonText;
            butCancel.ToolTip = toolTipText;
        }

        private void ShowOrHideAdditionalButton()
        {
            bool bShowAdditionalButton = false;

            // The additional button is never shown in the unit reviewer. Otherwise, the second
            // test adds the view data permission and options only when the first test has not
            // already decided to show it.
            if (Context != ConfigurationSessionContexts.UnitReviewer)
            {
                if (Configuration.Debug || (Configuration.ConfiguratorAppConfig.AllowGrilleBarTruncation && Configuration.ConfiguratorAppConfig.ShowMoreButton) || (Configuration.ConfiguratorAppConfig.EnableGrilleCopyMirror && SubconfiguratorContextInformation != null) || !Configuration.User.ValidateSecurity("HideConfiguratorOtherButton"))
                {
                    bShowAdditionalButton = true;
                }

                // Show the button if the user has permissions and the options are set
                if (bShowAdditionalButton == false && !Configuration.User.ValidateSecurity("HideConfiguratorViewDataButton"))
                {
                    if (Configuration.ConfiguratorAppConfig.ViewSizingCalculations || Configuration.ConfiguratorAppConfig.ViewBOM)
                    {
                        bShowAdditionalButton = true;
                    }
                }
            }

            butAdditional.Visibility = bShowAdditionalButton ? Visibility.Visible : Visibility.Collapsed;
            lblbutAdditional.Content = DecGraphicResources.Strings.Additional;
            butAdditional.ToolTip = DecGraphicResources.Strings.AdditionalTooltip;
        }

        #region Question Related Methods

        /// <summary>
        /// Rebuilds the product selection section after filtering and returns the control for the
        /// question at selectedQuestionIndex. It returns null when the index is out of range.
        /// </summary>
        private QuestionControlWPF RebuildProductSelectionSection(QuestionHeaderControlWPF productSelectionSectionControl, int selectedQuestionIndex)
        {
            var productSelectionSection = productSelectionSectionControl.QuestionSectionInformation;

            ClearQuestionsAfter(productSelectionSectionControl, -1);

            // The question object is captured before filtering, because filtering can reorder or
            // remove entries and make the index meaningless.
            QuestionInformation selectedQuestion = null;
            if (selectedQuestionIndex >= 0 && selectedQuestionIndex < productSelectionSection.SubQuestions.Count)
            {
                selectedQuestion = productSelectionSection.SubQuestions[selectedQuestionIndex];
            }

            FilterProductSelectionSection(productSelectionSection);

            if (selectedQuestion != null)
            {
                selectedQuestionIndex = productSelectionSection.SubQuestions.IndexOf(selectedQuestion);
                // If filtering dropped the previously selected question, it is added back. This
                // keeps the user's current question on screen, placed at the position
                // AddSubQuestion gives it.
                if (selectedQuestionIndex < 0)
                {
                    productSelectionSection.AddSubQuestion(selectedQuestion);
                    selectedQuestionIndex = productSelectionSection.SubQuestions.IndexOf(selectedQuestion);
                }
            }

            QuestionControlWPF newSelectedQuestion = null;
            for (int i = 0; i < productSelectionSection.SubQuestions.Count; i++)
            {
                QuestionInformation questionInfo = productSelectionSection.SubQuestions[i];
                QuestionControlWPF questionCtrl = AddQuestionControlFromQuestionInfo(productSelectionSectionControl, null, questionInfo, 0);
                if (i == selectedQuestionIndex)
                {
                    newSelectedQuestion = questionCtrl;
                }
            }

            return newSelectedQuestion;
        }

        /// <summary>
        /// Quick codes are passed into the filter, so the filtered section also depends on the
        /// current quick code list.
        /// </summary>
        private void FilterProductSelectionSection(QuestionSectionInformation productSelectionSection)
        {
            List<QuickCode> quickCodes = GetQuickCodeItems();

            ConfigurationSessionHelper.FilterProductSelectionSection(Configuration, Context, ProductSelectionIsForChangeWorkflow, 
                CurrentConfiguratorState, productSelectionSection, NumericDisplayParameters, CurrentProductTree, quickCodes);
        }

        private QuestionControlWPF AddQuestionControlFromQuestionInfo(QuestionHeaderControlWPF ParentSection, QuestionControlWPF ParentQuestion, QuestionInformation QuestionInfo, int IndentationLevel)
        {
            // Get a question UI control either from a pool or create a new one
            QuestionControlWPF oQuestionControl = CreateQuestionControl(ParentSection);

            // Initialize the new question with its infomration object
            oQuestionControl.QuestionInfo = QuestionInfo;
            oQuestionControl.IndentationLevel = IndentationLevel;

            AddQuestionIcons(oQuestionControl);

            if (ParentQuestion != null)
            {
                if (ParentQuestion.DiffersBreakoutQuestions == null)
                {
                    ParentQuestion.DiffersBreakoutQuestions = new List<QuestionControlWPF>();
                }
                ParentQuestion.DiffersBreakoutQuestions.Add(oQuestionControl);
            }

            // Add the new question control to its parent section.
            AddQuestionToSection(ParentSection, oQuestionControl);

            return oQuestionControl;
        }

        /// <summary>
        /// Controls are reused from the QuestionObjects queue when it has any, and are created new
        /// only when the pool is empty. A reused control is cleared against its new parent section
        /// before it is used again.
        /// </summary>
        private QuestionControlWPF CreateQuestionControl(QuestionHeaderControlWPF ParentSection)
        {
            QuestionControlWPF oQuestionControl;

            // Get a question UI control either from a pool or create a new one
            if (QuestionObjects.Count > 0)
            {
                oQuestionControl = QuestionObjects.Dequeue();
                oQuestionControl.ClearInfo(ParentSection);
            }
            else
            {
                oQuestionControl = new QuestionControlWPF(ParentSection, Configuration);
            }
            // RemoveQuestionFromSection detaches this handler before the control goes back into
            // the pool. Without that, a reused control would get this handler attached once more
            // each time it is reused.
            oQuestionControl.MouseLeftButtonDown += new MouseButtonEventHandler(oQuestionControl_MouseLeftButtonDown);

            // Handled by the section itself since these can be within the trees
            if (oQuestionControl.ParentSection != null && oQuestionControl.ParentSection.QuestionSectionInformation.SectionType == QuestionSectionType.NewThing)
            {
                if (CurrentStyles != null)
                {
                    oQuestionControl.SetNomenclatureStyles(CurrentStyles);
                }
            }
            else if (CurrentStyles != null)
            {
                oQuestionControl.SetStyles(CurrentStyles);
            }

            // Question wasn't always unselecting when its new info was put into it.
            oQuestionControl.Selected = false;
            return oQuestionControl;
        }

        private QuestionHeaderControlWPF CreateQuestionHeaderControlFromSectionInfo(int Level, QuestionSectionInformation SectionInformation)
        {
            QuestionHeaderControlWPF oQuestionHeaderCtrl = null;
            // Level 0 is the top-level section. Any deeper level is styled as part of the unit
            // configurator.
            bool isUnitConfigurator = (Level != 0);

            // Same pooling scheme as for question controls. Note that the expanded and header
            // button handlers are added on each dequeue.
            if (QuestionHeaderObjects.Count > 0)
            {
                oQuestionHeaderCtrl = QuestionHeaderObjects.Dequeue();
                oQuestionHeaderCtrl.ClearInfo();
            }
            else
            {
                oQuestionHeaderCtrl = new QuestionHeaderControlWPF(Configuration);
            }
            oQuestionHeaderCtrl.HandleExpandedChanging += new QuestionHeaderControlWPF.QuestionHeaderExpandedChanging(oSection_HandleExpandedChanging);
            oQuestionHeaderCtrl.HandleHeaderButtonClicked += new QuestionHeaderControlWPF.HeaderButtonClicked(oSection_HandleHeaderButtonClicked);

            // Handled by this class since the header is part of a section type of nomenclature
            if (SectionInformation.SectionType == QuestionSectionType.NewThing)
            {
                if (CurrentStyles != null)
                {
                    oQuestionHeaderCtrl.SetNomenclatureStyles(CurrentStyles, isUnitConfigurator);
                }
            }
            else if (CurrentStyles != null)
            {
                oQuestionHeaderCtrl.SetStyles(CurrentStyles, isUnitConfigurator);
            }

            oQuestionHeaderCtrl.QuestionSectionInformation = SectionInformation;
            // Assigned before the substructure is built, so the questions and subsections are
            // added to a header that already has its initial expanded state.
            oQuestionHeaderCtrl.IsActuallyExpanded = SectionInformation.ExpandedByDefault;

            CreateQuestionHeaderControlSubstructure(SectionInformation, oQuestionHeaderCtrl, Level);

            AddQuestionHeaderIcons(oQuestionHeaderCtrl);

            return oQuestionHeaderCtrl;
        }

        /// <summary>
        /// Builds only two levels of questions: each question and its direct sub-questions.
        /// Sub-questions are registered in the parent's DiffersBreakoutQuestions at one indentation
        /// level deeper. Subsections recurse through CreateQuestionHeaderControlFromSectionInfo
        /// with Level plus one. For example, a top section at level 0 gives its questions level 0,
        /// their sub-questions level 1, and its subsections level 1.
        /// </summary>
        private void CreateQuestionHeaderControlSubstructure(QuestionSectionInformation SectionInformation, QuestionHeaderControlWPF SectionUIControl, int Level)
        {
            // Add the questions from the question info to the ui
            if (SectionInformation.SubQuestions != null && SectionInformation.SubQuestions.Count > 0)
            {
                foreach (QuestionInformation oQuestionInfo in SectionInformation.SubQuestions)
                {
                    QuestionControlWPF oQuestionControl = AddQuestionControlFromQuestionInfo(SectionUIControl, null, oQuestionInfo, Level);
                    if (oQuestionInfo.QuestionClass == QuestionClass.IsSpecialOrder)
                    {
                        // If more than one special order question exists, the last one built wins.
                        SpecialOrderQuestion = oQuestionControl;
                    }

                    // Indentation level should be 1 greater the second time around

                    if (oQuestionInfo.SubQuestions != null)
                    {
                        foreach (QuestionInformation oSubQuestionInfo in oQuestionInfo.SubQuestions)
                        {
                            AddQuestionControlFromQuestionInfo(SectionUIControl, oQuestionControl, oSubQuestionInfo, Level + 1);
                        }
                    }
                }
            }

            // Add the subsections from the question info to the ui
            if (SectionInformation.SubSections != null && SectionInformation.SubSections.Count > 0)
            {
                foreach (QuestionSectionInformation oSectionInfo in SectionInformation.SubSections)
                {
                    QuestionHeaderControlWPF oSectionCtrl = CreateQuestionHeaderControlFromSectionInfo(Level + 1, oSectionInfo);
                    oSectionCtrl.ParentSection = SectionUIControl;
                    SectionUIControl.AddQuestionToUI(oSectionCtrl);
                }
            }
        }
        #endregion

        /// <summary>
        /// Assigns layout preferences to the generic configurator preferences,
        /// excluding container preferences. This method does not persist container preferences
        /// because the user may not have the ability to change them. See
        /// CombinedProductSelectionAndDEC::SaveUserPreferences.
        /// </summary>
        private void SaveLayoutPreferencesToConfiguratorPreferencesObject()
        {
            ParentForm.ConfiguratorPreferences.CombinedDrawingHeight = rowUnitDrawing.ActualHeight;
            ParentForm.ConfiguratorPreferences.CombinedAnswersHeight = rowAnswersDisplay.ActualHeight;
            ParentForm.ConfiguratorPreferences.CombinedShowTabs = !m_bTabControlCollapsed;
            // The tabs height is saved only while the tabs are shown. A collapsed row would record
            // its collapsed height.
            if (ParentForm.ConfiguratorPreferences.CombinedShowTabs)
            {
                ParentForm.ConfiguratorPreferences.CombinedTabsHeight = rowTabs.ActualHeight;
            }
            ParentForm.ConfiguratorPreferences.DECLayout = ApplicationPrefs.DECFormLayouts.CombinedProductSelectionAndDEC;

            ParentForm.ConfiguratorPreferences.CombinedLeftSideWidth = colLeftSide.ActualWidth;
            ParentForm.ConfiguratorPreferences.CombinedRightSideWidth = colRightSide.ActualWidth;
        }

        private void oSection_HandleHeaderButtonClicked(QuestionHeaderControlWPF Source)
        {
            if (Source.QuestionSectionInformation.Wrapping != null)
            {
                SubconfiguratorContextInformation unitConfiguratorContextInfo = new SubconfiguratorContextInformation();
                unitConfiguratorContextInfo.WrappingIndex = Source.QuestionSectionInformation.WrappingIndex;
                DisplayUnitConfigurator(ConfigurationSessionContexts.WrappingConfigurator, unitConfiguratorContextInfo);
            }
        }

        /// <summary>
        /// Opens a nested UXConfiguratorControl on top of this one. State that the nested screen
        /// copies is saved first, and the state that OnCloseUnitConfigurator must undo is recorded
        /// in DrawingHidden, PerformanceHidden, BehindSubconfigurator and UnitConfiguratorContext.
        /// </summary>
        private void DisplayUnitConfigurator(ConfigurationSessionContexts UnitConfiguratorContext, SubconfiguratorContextInformation UnitConfiguratorContextInfo)
        {
            UnitConfiguratorContextInfo.QuestionsSectionExpanded = QuestionsSectionExpanded;
            UnitConfiguratorContextInfo.SectionTypeExpanded = SectionTypeExpanded;
            UnitConfiguratorContextInfo.WrappingSectionExpanded = WrappingSectionExpanded;
            UnitConfiguratorContextInfo.DimensionsSubsectionExpanded = DimensionsSubsectionExpanded;
            UnitConfiguratorContextInfo.NextLIM = NextLIM;
            UnitConfiguratorContextInfo.MainConfiguratorContext = Context;
            UnitConfiguratorContextInfo.OriginalContext = UnitConfiguratorContext;
            UnitConfiguratorContextInfo.MainConfiguratorFullProductTree = FullProductTree;

            // Make sure all the information is up to date as it is about to be copied
            if (this.brdUnitDrawing.Visibility == Visibility.Visible)
            {
                SaveLayoutPreferencesToConfiguratorPreferencesObject();
            }

            if (TabsAndMessagesControl != null)
            {
                TabsAndMessagesControl.UpdateConfiguratorPreferences();
            }
            UnitConfiguratorControl = new UXConfiguratorControl();
            UnitConfiguratorControl.IsSubconfigurator = true;

            //Make sure the full product tree is the same in the unit configurator
            if (FullProductTree != null)
            {
                UnitConfiguratorControl.FullProductTree = ProductTreeInfo.CopyDecModeForUnitConfigurator(FullProductTree, WindowGroup.DataAccess.CurrentBrandID);
            }

            //For 5250 stop tracking user changes when opening the mull unit configurator.  Accept user changes when mulling, cancel them when user mulls cancels.
            if (UnitConfiguratorContext == ConfigurationSessionContexts.UnitReviewer && Configuration.UserConfigurationChanges != null)
            {
                //Pause user configuration changes until the FW is on the mull unit screen.
                Configuration.UserConfigurationChanges.PauseTracking();
            }

            // A z-index of 3 places the nested control above this screen inside the parent form.
            Panel.SetZIndex(UnitConfiguratorControl, 3);
            BehindSubconfigurator = true;
            this.ParentForm.BehindSubconfigurator = true;
            this.UnitConfiguratorContext = UnitConfiguratorContext;

            DrawingHidden = false;
            // DrawingHidden records whether this method hid the drawing. On close, the drawing is
            // made visible again only if this method was the one that hid it.
            if (ctrlDrawingContainer.Visibility == Visibility.Visible)
            {
                // Must set visibility to hidden, not collapsed, so we can read the new size of the drawing area via the grid bound to the column.            
                ctrlDrawingContainer.Visibility = Visibility.Hidden;
                DrawingHidden = true;
            }

            PerformanceHidden = false;
            if (TabsAndMessagesControl != null)
            {
                // The return value records whether the tab was actually hidden, so closing only
                // re-shows a tab that was hidden here.
                PerformanceHidden = TabsAndMessagesControl.ShowOrHidePerformanceTabForUnitConfigurator(false);
            }

            // The control is added to the form before Initialize runs, so it is already part of
            // the visual tree during initialization.
            ParentForm.AddUnitConfigurator(UnitConfiguratorControl);

            UnitConfiguratorControl.Initialize(Configuration, UnitConfiguratorContext, UnitConfiguratorContextInfo, ParentForm);

        }

        /// <summary>
        /// Reverses what DisplayUnitConfigurator set up, in order. The child control is closed
        /// first so its context information is final. Tracking is resumed or cancelled next, then
        /// the drawing and performance tab come back. The surrounding state is restored before
        /// UpdateTheWorld runs, and question selection and the follow-up action come last, so they
        /// see the refreshed main screen.
        /// </summary>
        public void OnCloseUnitConfigurator(UXConfiguratorControl oUXConfiguratorControl)
        {
            //Hide the mullview and restore the crevalue values to what it was before the mullview.
            oUXConfiguratorControl.HandleWindowClosing();
            
            oUXConfiguratorControl.HandleWindowClosed();
            SubconfiguratorContextInformation contextInformation = oUXConfiguratorControl.SubconfiguratorContextInformation;

            // Only acts when tracking was paused for the main product and the nested screen was
            // opened as a unit reviewer. That is the same pair of conditions under which
            // DisplayUnitConfigurator called PauseTracking.
            if (Configuration.UserConfigurationChanges != null && Configuration.UserConfigurationChanges.TrackingIsPaused(UserConfigurationChangeWorkflows.MainProduct)
                && contextInformation.OriginalContext == ConfigurationSessionContexts.UnitReviewer)
            {
                //Resume tracking when the workflow used to open the mullview is canceled.
                Configuration.UserConfigurationChanges.ResumeTracking(UserConfigurationChangeWorkflows.FromMullViewToMainProduct);
                // The child's own Context can differ from the context it was opened with. This
                // tells whether the mull view was still the active workflow when it closed, which
                // decides between resuming and cancelling the mull unit changes.
                if (oUXConfiguratorControl.Context == ConfigurationSessionContexts.UnitReviewer)
                {
                    //If the user is mulling the unit without resuming tracking the main product, it means tracking was started in the mullview and then the mullview was cancelled, setChange was not called in either so tracking from
                    //the mullview is still going on.
                    //If tracking isn't resumed from the mullview then no tracking gets resumed and mulled changes are stored in the main product.  
                    Configuration.UserConfigurationChanges.ResumeTracking(UserConfigurationChangeWorkflows.MullUnit);
                }
                else
                {
                    Configuration.UserConfigurationChanges.CancelTracking(UserConfigurationChangeWorkflows.MullUnit);
                }
            }
            //Show Drawing objects that were hidden before showing the mull view.
            if (DrawingHidden)
            {
                DrawingHidden = false;
                ctrlDrawingContainer.Visibility = Visibility.Visible;
            }
            if (PerformanceHidden)
            {
                TabsAndMessagesControl.ShowOrHidePerformanceTabForUnitConfigurator(true);
            }

            ParentForm.Title = MainConfiguratorTitle;

            // Copied before the refresh below, which may open another unit configurator and
            // overwrite UnitConfiguratorContext. Every later check must use this local copy.
            ConfigurationSessionContexts unitConfiguratorContext = this.UnitConfiguratorContext;
            if (unitConfiguratorContext == ConfigurationSessionContexts.UnitReviewer)
            {
                WindowGroup.StackingInProgress = false;
            }


            BehindSubconfigurator = false;
            this.ParentForm.BehindSubconfigurator = false;

            if (TabsAndMessagesControl != null)
            {
                TabsAndMessagesControl.UpdateFromConfiguratorPreferences();
            }

            // Skip question selection so the DIFFERS questions will show up.
            if (unitConfiguratorContext == ConfigurationSessionContexts.UnitConfigurator)
            {
                // Mark this as true so that the first question selection doesn't happen.
                SkipQuestionSelectionOnRefresh = true;
            }

            // Show the drawing associated with the selected answers before performing the refresh which
            // will reset the drawing to be the default drawing      
            if (contextInformation.SelectedDrawingInformation != null)
            {
                ctrlDrawingContainer.DisplayDrawingFromSelectedDrawingInformation(contextInformation.SelectedDrawingInformation);
            }

            //Clear out the old QA snapshots after returning from Mull View (so we do not wipe out changes if user did DEC before Mull View)
            if (OldQASnapshots != null)
            {
                OldQASnapshots.Clear();
            }

            // Update the world at the end, when every thing is done to make sure we 
            // have the correct controls displayed at the right order on the UI.
            UpdateTheWorld(false, false, contextInformation, false, true, null, null);

            if (unitConfiguratorContext == ConfigurationSessionContexts.UnitConfigurator)
            {
                // We can do regular question selection now.
                SkipQuestionSelectionOnRefresh = false;
            }

            // When the unit-is-complete display is showing, no question is selected, so focus is
            // not pulled away from that display.
            if (UnitIsCompleteDisplayControl == null || UnitIsCompleteDisplayControl.Visibility != Visibility.Visible)
            {
                QuestionControlWPF newSelectedQuestion = null;

                if (unitConfiguratorContext == ConfigurationSessionContexts.UnitConfigurator)
                {
                    // Select the question that was sent to the unit configurator
                    newSelectedQuestion = FindCorrespondingQuestion(contextInformation.QuestionInfoForReselection);
                }

                // Falls back to the first auto-advance question when the reselection target is no
                // longer present after the refresh, or when the context was not the unit
                // configurator.
                if (newSelectedQuestion == null)
                {
                    bool isFormula;
                    newSelectedQuestion = GetFirstAutoAdvanceQuestion(out isFormula);
                }

                SelectQuestion(newSelectedQuestion, true, QuestionSelectedScrollBehavior.ScrollToMiddle);
            }

            SetMullUnitButtonEnabledAndVisibility();
            SetMullUnitCopyButtonEnabledAndVisibility();
            SetCustomMullRegionEnabledAndVisibility();

            // Runs last, because actions such as Finish and MullUnit work from the fully restored
            // and refreshed main screen.
            DoAction(contextInformation.ActionAfterClosingSubconfigurator);

        }

        /// <summary>
        /// Called with null arguments, so the click handlers here must not rely on sender or event
        /// arguments. Actions not listed here do nothing.
        /// </summary>
        private void DoAction(PostSubconfiguratorAction action)
        {

            switch (action)
            {
                case PostSubconfiguratorAction.Finish:
                    butFinish_Click(null, null);
                    break;

                case PostSubconfiguratorAction.FinishAndCopy:
                    butFinishAndCopy_Click(null, null);
                    break;

                case PostSubconfiguratorAction.MullUnit:
                    MullUnitLogic(false, EnableAssessmentMulling);
                    break;

                // Unlike MullUnit, this always passes true for assessment mulling, whatever
                // EnableAssessmentMulling is set to.
                case PostSubconfiguratorAction.MullAssessmentUnit:
                    MullUnitLogic(false, true);
                    break;

                case PostSubconfiguratorAction.FinishAndNew:
                    butFinishAndNew_Click(null, null);
                    break;

                case PostSubconfiguratorAction.FinishAndNext:
                    butFinishAndNext_Click(null, null);
                    break;

                case PostSubconfiguratorAction.RemoveMullAssessmentUnit:
                    CanceledMullAssessment = true;
                    ShowUnitIsCompleteUI();
                    break;
            }
        }

        /// <summary>
        /// Refuses to collapse the section that holds the selected question, so the selected
        /// question never ends up hidden inside a collapsed section. Expanding is always allowed.
        /// </summary>
        private bool oSection_HandleExpandedChanging(QuestionHeaderControlWPF SectionChanging, bool IsExpanded)
        {
            if (IsExpanded == false && SectionChanging.ContainsQuestion(this.SelectedQuestion))
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// Returns the control to the pool after detaching it. The handler is removed first so that
        /// CreateQuestionControl can attach it again exactly once.
        /// </summary>
        private void RemoveQuestionFromSection(QuestionHeaderControlWPF QuestionHeader, QuestionControlWPF QuestionControl)
        {
            QuestionControl.MouseLeftButtonDown -= new MouseButtonEventHandler(oQuestionControl_MouseLeftButtonDown);

            QuestionHeader.stackPanelQuestions.Children.Remove(QuestionControl);
            QuestionObjects.Enqueue(QuestionControl);
        }

        private void AddQuestionToSection(QuestionHeaderControlWPF QuestionHeader, QuestionControlWPF QuestionControl)
        {
            QuestionHeader.AddQuestionToUI(QuestionControl);
        }
    }
}
