// ReSharper disable once CheckNamespace

namespace WeltaRia.DECGraphic.Steps
{
    using System;
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.Diagnostics;
    using System.Linq;
    using System.Threading;
    using System.Windows;
    using System.Windows.Controls;
    using System.Windows.Input;
    using ZALDETIA.CommonLibrary;
    using ZALDETIA.CommonLibrary.Quotation;
    using DorroTo.RenderControl;
    using Data;
    using BusinessLogic;
    using Questions;
    using global::WeltaRia.UI;

    public partial class StepsConfiguratorControl : UserControl, IDisposable
    {
        /// <summary>
        /// Handles mulling units onto the current window group and the finish buttons of the steps
        /// configurator. Mulling first records the selection and step. It then asks the business
        /// logic which mulling actions are allowed and shows a mulling options dialog. From there
        /// it either completes a copy-and-mull directly or opens a nested StepsConfiguratorControl
        /// as a subconfigurator, whose closing is handled by OnCloseUnitConfigurator. User
        /// configuration change tracking is paused around these flows and later resumed or
        /// cancelled per workflow. WindowGroup.StackingInProgress marks a mull in progress. The
        /// finish handlers validate and finish the unit, then close, copy the line on a background
        /// thread, or reinitialize for the next line; RemoveAllQuestionsInStep detaches question
        /// handlers before the question panel is cleared.
        /// </summary>
        private void MullUnitLogic(bool mullAndCopy)
        {
            // save the selectable members before we start mulling
            // the property is set back to null when the mulling is cancelled
            this.SelectableUnitsPriorToMulling = BusinessLogicQandA.GetUnitAndMullIDs(this.WindowGroup);
            // The current step ID and name are recorded together with the selection snapshot,
            // before the dialog or any later step selection can change _currentStepID and
            // _selectedStepName.
            this.StepIDPriorToMulling = _currentStepID;
            this.StepNamePriorToMulling = _selectedStepName;

            AWindow windowToCopyFromCurrentProposal = null;
            AWindowset windowSetToCopyFromCurrentProposal = null;
            // Only the mull-and-copy case resolves the current selection into a window set or a
            // single window to copy; otherwise both out targets stay null.
            if (mullAndCopy)
            {
                BusinessLogicDEC.GetUnitToCopyFromCurrentSelection(this._selectedWindowset, this.SelectedWindowIDs, this.WindowGroup, out windowSetToCopyFromCurrentProposal, out windowToCopyFromCurrentProposal);
            }
            // The list passed here names MonsterMull as the only workflow to consider, and the
            // literal flags are passed as they stand; the result is used twice, to decide whether
            // mulling is possible at all and as the action list the options dialog offers.
            var allowedMullingActions = BusinessLogicDEC.DetermineAllowedMullingActions(
                this.WindowGroup,
                WasBooked,
                _configInfo.AddingStandard,
                _configInfo.AddingWindowSetStandard,
                false,
                true,
                new List<MullingWorkflows> { MullingWorkflows.MonsterMull },
                _configInfo.TokenID);
            // When no supported action comes back, the else branch below shows a message and
            // disables the mull button, so the user cannot retry from this state.
            if (MullingActionsContainsSupportedAction(allowedMullingActions))
            {
                // Takes the TokenID of the first window set whose TokenID is positive, or 0 when
                // there is none; for window sets with TokenIDs 0, 7 and 9 this yields 7. The value
                // feeds the product tree lookup after a successful Clear action.
                var interlockTokenID = 0;
                foreach (AWindowset windowSet in this.WindowGroup.WindowSets)
                {
                    if (windowSet.TokenID > 0)
                    {
                        interlockTokenID = windowSet.TokenID;
                        break;
                    }
                }
                // Starts empty and only receives a product tree when the MonsterMull workflow ends
                // with the Clear action; in every other case the null or empty tree check below
                // stops the method before a subconfigurator is opened.
                SubconfiguratorContextInformation subconfiguratorContextInformation = new SubconfiguratorContextInformation();
                if (BusinessLogicDEC.GetMullingWorkflow(this.WindowGroup, _configInfo.User, _configInfo.Debug) == MullingWorkflows.MonsterMull)
                {
                    // Set before the dialog opens; the finally block clears it again unless the
                    // chosen action was Clear, in which case it stays set while the
                    // subconfigurator runs.
                    this.WindowGroup.StackingInProgress = true;

                    var wasMonsterMullSuccessful = false;
                    var didCancelTracking = false;
                    MullingSiteList chosenMullingSites = null;

                    try
                    {
                        // Tracking is paused for the whole dialog and copy work; the finally block
                        // resumes it and, depending on didCancelTracking, either resumes or
                        // cancels the MullUnit workflow.
                        if (null != _configInfo.UserConfigurationChanges)
                        {
                            _configInfo.UserConfigurationChanges.PauseTracking();
                        }

                        var allowCopySelection = true;
                        List<Guid> selectedWindowIDs = null;
                        // With a non-empty selection in mull-and-copy mode, the dialog receives
                        // the selected window IDs and is told not to offer its own copy selection;
                        // with no selection, or when only mulling, copy selection stays allowed
                        // and no IDs are passed.
                        if ((null != this.SelectedWindowIDs && 0 < this.SelectedWindowIDs.Count) && mullAndCopy)
                        {
                            allowCopySelection = false;
                            selectedWindowIDs = this.SelectedWindowIDs;
                        }

                        using (FormChooseMullingOptions formChooseMullingOptions = new FormChooseMullingOptions(
                                                                                            this.WindowGroup,
                                                                                            _configInfo.ConfiguratorAppConfig,
                                                                                            true,
                                                                                            _configInfo.FormIcon,
                                                                                            ParentWindow.Title,
                                                                                            allowCopySelection,
                                                                                            selectedWindowIDs,
                                                                                            false,
                                                                                            false,
                                                                                            _configInfo.Quote,
                                                                                            _configInfo.CenterpointApplicationObject,
                                                                                            true,
                                                                                            allowedMullingActions, null))
                        {
                            formChooseMullingOptions.SetStyles(this.Resources.MergedDictionaries);
                            // The dialog calls back through this event to ask CanMullThisUnit
                            // whether a unit can be mulled; the handler is detached again once the
                            // dialog result has been processed.
                            formChooseMullingOptions.CanMullUnitCheckEvent += this.CanMullThisUnit;
                            formChooseMullingOptions.Owner = Window.GetWindow(this);
                            var wasAccepted = formChooseMullingOptions.ShowDialog();
                            // The chosen sites are read whether or not the dialog was accepted,
                            // but they are only used later when the Clear action marked success.
                            chosenMullingSites = formChooseMullingOptions.SelectedSites;
                            // ShowDialog returns a nullable bool, so only an explicit true counts
                            // as acceptance; false or null leaves wasMonsterMullSuccessful false,
                            // and after the finally block the method clears the snapshot and
                            // returns.
                            if (wasAccepted.HasValue && wasAccepted.Value)
                            {
                                var mullingAction = formChooseMullingOptions.ChosenMullingAction;
                                switch (mullingAction)
                                {

                                    // Clear is the only action that sets wasMonsterMullSuccessful,
                                    // which is the one path that goes on to build a product tree
                                    // and open the subconfigurator.
                                    case MullingActions.Clear:
                                        wasMonsterMullSuccessful = true;
                                        mullAndCopy = false;
                                        break;

                                    case MullingActions.CopyWindowSetAndMull:
                                    {
                                        // Loads a fresh window set object for the chosen addition.
                                        // Its stacking result is stored in didCancelTracking,
                                        // which decides both whether the mulled copy is set up
                                        // here and whether the finally block cancels MullUnit
                                        // tracking.
                                        var chosenAdd = formChooseMullingOptions.SelectedWindowSet;
                                        AWindowset wsetClone = this.AddFormBusinessLogic.RetrieveChosenWindowsetObject(chosenAdd.WSID, this.WindowGroup.DataAccess.CurrentBrandID, this.WindowGroup, false, true);
                                        didCancelTracking = ConfigurationHelper.PerformSideBySideStackingLogic(wsetClone, false, -1, formChooseMullingOptions.SelectedSites, true, chosenAdd, BeforeStackingRulesDisplayedParameters.StackingRulesMode.StackWindowSetAsMulled, this.AddFormBusinessLogic, this.WindowGroup, _configInfo, this.NumericDisplayParameters);
                                        // When stacking returns true, the clone is synced from the
                                        // chosen set, the mull copy is set up, and configuration
                                        // mode resumes on the first hard-stop question. Success is
                                        // still not marked, so no subconfigurator opens
                                        // afterwards.
                                        if (didCancelTracking)
                                        {
                                            SyncWindowSetObjects.SyncWindowSetData(this.WindowGroup, chosenAdd, ref wsetClone, false, this.WindowGroup.ParadigmPlusAppConfig.CustomDimensionNameWidth, this.WindowGroup.ParadigmPlusAppConfig.CustomDimensionNameHeight, true, true, global::WeltaRia.SynchronizationContext.Copy);
                                            MullCopyWindowsetParameters parms = new MullCopyWindowsetParameters(
                                                                                        this.WindowGroup,
                                                                                        formChooseMullingOptions.SelectedSites,
                                                                                        chosenAdd,
                                                                                        wsetClone);
                                            this.WindowGroup.LibraryObject.MullCopyWindowsetSetup(parms);
                                            this.WindowGroup.StackingInProgress = false;
                                            this.EnterConfigurationModeAfterMulling();
                                            this.AdvanceToFirstHardStopQuestion();
                                        }
                                        break;
                                    }

                                    case MullingActions.CopyWindowAndMull:
                                    {
                                        var parms = new GetWindowsetIDForCopyAndMullSingleUnitParams { SelectedWindow = formChooseMullingOptions.SelectedWindow };
                                        this.WindowGroup.LibraryObject.GetWindowsetIDForCopyAndMullSingleUnit(parms);
                                        // A WindowsetIDToUse of 0 means no window set could be
                                        // found for the selected window; the return happens inside
                                        // the try, so the finally block still clears the stacking
                                        // flag and resumes tracking.
                                        if (0 == parms.WindowsetIDToUse)
                                        {
                                            return;
                                        }
                                        AWindowset wsetClone = this.AddFormBusinessLogic.RetrieveChosenWindowsetObject(parms.WindowsetIDToUse, this.WindowGroup.DataAccess.CurrentBrandID, this.WindowGroup, false, true);
                                        didCancelTracking = ConfigurationHelper.PerformSideBySideStackingLogic(wsetClone, false, -1, formChooseMullingOptions.SelectedSites, false, null, BeforeStackingRulesDisplayedParameters.StackingRulesMode.StackUnitsAsMulled, this.AddFormBusinessLogic, this.WindowGroup, _configInfo, this.NumericDisplayParameters);
                                        if (didCancelTracking)
                                        {
                                            // The copied window is taken from index 0 of the
                                            // retrieved clone, so this path relies on that window
                                            // set holding at least one window.
                                            MullCopyWindowParameters parms2 = new MullCopyWindowParameters(
                                                                                        this.WindowGroup,
                                                                                        formChooseMullingOptions.SelectedSites,
                                                                                        formChooseMullingOptions.SelectedWindow,
                                                                                        wsetClone.Windows[0]);
                                            this.WindowGroup.LibraryObject.MullCopyWindowSetup(parms2);
                                            this.WindowGroup.StackingInProgress = false;
                                            this.EnterConfigurationModeAfterMulling();
                                        }
                                        break;
                                    }

                                    case MullingActions.MonsterMull:
                                        // Choosing the MonsterMull action only refreshes the
                                        // display; success is not marked, so the method returns
                                        // after the finally block.
                                        this.UpdateTheWorld(true, false, false, true, null, null, null);
                                        break;
                                }
                            }
                            formChooseMullingOptions.CanMullUnitCheckEvent -= this.CanMullThisUnit;
                        }
                    }
                    finally
                    {
                        // Any outcome other than the Clear action ends stacking here, including a
                        // cancelled dialog, the early return and an exception thrown inside the
                        // try.
                        if (!wasMonsterMullSuccessful)
                        {
                            this.WindowGroup.StackingInProgress = false;
                        }

                        if (null != _configInfo.UserConfigurationChanges)
                        {
                            // ChangeMull is always resumed. MullUnit is cancelled when the copy
                            // path completed and resumed in every other case, including the Clear
                            // action that goes on to the subconfigurator.
                            _configInfo.UserConfigurationChanges.ResumeTracking(UserConfigurationChangeWorkflows.ChangeMull);
                            if (didCancelTracking)
                            {
                                _configInfo.UserConfigurationChanges.CancelTracking(UserConfigurationChangeWorkflows.MullUnit);
                            }
                            else
                            {
                                _configInfo.UserConfigurationChanges.ResumeTracking(UserConfigurationChangeWorkflows.MullUnit);
                            }
                        }
                    }

                    if (wasMonsterMullSuccessful)
                    {   // need to setup for mulling
                        // Builds the product tree for the subconfigurator from the inclusion
                        // filters of the sites picked in the dialog, restricted by the interlock
                        // token found above.
                        var productTree = ItemBusinessLogic.GetProductTreeFromInclusionFilters(this.WindowGroup.DataAccess, chosenMullingSites.GetInclusionFilters(), false, interlockTokenID, null);
                        subconfiguratorContextInformation.ProductTreeForStackingOrMulling = ProductTreeInfo.CreateForAddingSideBySide(productTree, null, chosenMullingSites);
                    }
                    else
                    {
                        // Any MonsterMull outcome other than Clear ends the method here, with the
                        // selection snapshot dropped.
                        this.SelectableUnitsPriorToMulling = null;
                        return;
                    }
                }


                // The null-conditional chain yields null when no product tree was attached, which
                // the following check treats the same as an empty tree.
                var productTreeToUse =
                    subconfiguratorContextInformation?.ProductTreeForStackingOrMulling?.ProductTree;
                // A null or zero-count tree means nothing can be mulled at the chosen location, so
                // the user is told and no subconfigurator is shown.
                if (null == productTreeToUse || 0 == productTreeToUse.Count)
                {
                    this.SelectableUnitsPriorToMulling = null;
                    MessageBox.Show(DecGraphicResources.Strings.NoAdditionalUnitsCanBeMulledAtThisLocation, this.ParentWindow.Title, MessageBoxButton.OK, MessageBoxImage.Exclamation);
                    return;
                }

                try
                {
                    // Opening the subconfigurator can throw. The catch only resets the stacking
                    // flag and rethrows with a bare throw, which keeps the original stack trace
                    // for the caller.
                    this.DisplayUnitConfigurator(ConfigurationSessionContexts.Mull, subconfiguratorContextInformation);
                }
                catch
                {
                    this.WindowGroup.StackingInProgress = false;
                    throw;
                }
            }
            else
            {
                // Reached when no supported mulling action exists. Besides the message, the mull
                // button is disabled and its tooltip explains why.
                this.SelectableUnitsPriorToMulling = null;
                MessageBox.Show(DecGraphicResources.Strings.NoAdditionalUnitsCanBeMulled, this.ParentWindow.Title, MessageBoxButton.OK, MessageBoxImage.Exclamation);
                butMullUnit.IsEnabled = false;
                butMullUnit.ToolTip = DecGraphicResources.Strings.DisabledMullButtonMessage;
                return;
            }
        }

        /// <summary>
        /// Prepares and shows a nested StepsConfiguratorControl on top of this one. The context
        /// info is first filled with this configurator's next line item, context and full product
        /// tree, and the child gets a DEC-mode copy of that tree. For the Mull context tracking is
        /// paused until OnCloseUnitConfigurator resumes it. Both this control and the parent window
        /// are flagged as behind the subconfigurator, the drawing is hidden if it was visible, and
        /// the child is added to the parent window before Initialize runs on it.
        /// </summary>
        private void DisplayUnitConfigurator(ConfigurationSessionContexts unitConfiguratorContext, SubconfiguratorContextInformation unitConfiguratorContextInfo)
        {
            unitConfiguratorContextInfo.NextLIM = this.NextLIM;
            unitConfiguratorContextInfo.MainConfiguratorContext = this.Context;
            unitConfiguratorContextInfo.OriginalContext = unitConfiguratorContext;
            unitConfiguratorContextInfo.MainConfiguratorFullProductTree = this.FullProductTree;
            StepsConfiguratorControl stepsConfiguratorControl = new StepsConfiguratorControl
            {
                IsSubconfigurator = true
            };
            if (null != this.FullProductTree)
            {
                stepsConfiguratorControl.FullProductTree = BusinessLogic.ProductTreeInfo.CopyDecModeForUnitConfigurator(this.FullProductTree, this.WindowGroup.DataAccess.CurrentBrandID);
            }

            if ((ConfigurationSessionContexts.Mull == unitConfiguratorContext) && (null != _configInfo.UserConfigurationChanges))
            {
                _configInfo.UserConfigurationChanges.PauseTracking();
            }

            // A z-index of 3 keeps the child control above this configurator's own content within
            // the same panel.
            Panel.SetZIndex(stepsConfiguratorControl, 3);
            this.BehindSubconfigurator = true;
            this.ParentWindow.BehindSubconfigurator = true;
            this.UnitConfiguratorContext = unitConfiguratorContext;
            // DrawingHidden records whether this call hid the drawing; if the container was
            // already not visible it stays false, and OnCloseUnitConfigurator then leaves the
            // visibility alone.
            this.DrawingHidden = ctrlDrawingContainer.Visibility == Visibility.Visible;
            if (this.DrawingHidden)
            {
                ctrlDrawingContainer.Visibility = Visibility.Hidden;
            }
            this.ParentWindow.AddUnitConfigurator(stepsConfiguratorControl);
            stepsConfiguratorControl.Initialize(_configInfo, unitConfiguratorContextInfo, unitConfiguratorContext, this.ParentWindow, this.Resources.MergedDictionaries);
        }

        /// <summary>
        /// Tears down a closed subconfigurator and restores this configurator. The child's closing
        /// and closed handlers run first, the second of which detaches and removes its question
        /// controls. Tracking is sorted out only when it is paused for the combined MullUnit and
        /// ChangeMull flags and the child was opened for mulling. The drawing, title, stacking flag
        /// and behind-subconfigurator flags are then restored, the selection is reapplied, the
        /// snapshots are cleared, and the display is refreshed before jumping to the first
        /// hard-stop question.
        /// </summary>
        public void OnCloseUnitConfigurator(StepsConfiguratorControl stepsConfiguratorControl)
        {
            stepsConfiguratorControl.HandleWindowClosing();
            stepsConfiguratorControl.HandleWindowClosed();
            SubconfiguratorContextInformation subconfContextInfo = stepsConfiguratorControl.SubconfiguratorContextInformation;
            if (_configInfo.UserConfigurationChanges != null && _configInfo.UserConfigurationChanges.TrackingIsPaused(UserConfigurationChangeWorkflows.MullUnit | UserConfigurationChangeWorkflows.ChangeMull) && subconfContextInfo.OriginalContext == ConfigurationSessionContexts.Mull)
            {
                _configInfo.UserConfigurationChanges.ResumeTracking(UserConfigurationChangeWorkflows.ChangeMull);
                // The child's Context is compared with Mull. When they match, the MullUnit change
                // is kept by resuming tracking; any other value cancels that tracked change.
                if (ConfigurationSessionContexts.Mull == stepsConfiguratorControl.Context)
                {
                    _configInfo.UserConfigurationChanges.ResumeTracking(UserConfigurationChangeWorkflows.MullUnit);
                }
                else
                {
                    _configInfo.UserConfigurationChanges.CancelTracking(UserConfigurationChangeWorkflows.MullUnit);
                }
            }

            if (this.DrawingHidden)
            {
                this.DrawingHidden = false;
                ctrlDrawingContainer.Visibility = Visibility.Visible;
            }
            ParentWindow.Title = this.MainConfiguratorTitle;
            // The stacking flag is only cleared when this configurator opened the child for
            // mulling; other subconfigurator contexts leave it as it was.
            if (ConfigurationSessionContexts.Mull == this.UnitConfiguratorContext)
            {
                this.WindowGroup.StackingInProgress = false;
            }
            this.BehindSubconfigurator = false;
            this.ParentWindow.BehindSubconfigurator = false;
            SetSelectedUnitsAfterMulling();
            if (null != OldQASnapshots)
            {
                OldQASnapshots.Clear();
            }

            UpdateTheWorld(false, false, false, true, null, null, null);
            AdvanceToFirstHardStopQuestion();
        }

        /// <summary>
        /// Moves the user to the first question that blocks finishing, if any. The special step ID
        /// -2, the required mulling questions step, is kept and reselected when it is current.
        /// Otherwise the step holding the question is selected without auto-selecting its first
        /// question, and the found question is then selected explicitly.
        /// </summary>
        private void AdvanceToFirstHardStopQuestion()
        {
            StepInformation ignoreStep;
            QuestionInformation firstHardStoppedQuestion = StepHelper.FindFirstQuestionWithHardStop(_stepsForEndUserDisplay, out ignoreStep);
            if (null != firstHardStoppedQuestion)
            {
                if (_currentStepID.HasValue && _currentStepID.Value == -2)
                {
                    this.SelectStep(-2, BusinessLogic.Resources.Strings.RequiredMullingQuestions, true);
                }
                else
                {
                    this.SelectStep(ignoreStep.ID, ignoreStep.DisplayName, false);
                }
                this.SelectQuestion(firstHardStoppedQuestion);
            }
        }

        /// <summary>
        /// Layout preferences are saved only for a top-level configurator; a subconfigurator, which
        /// carries SubconfiguratorContextInformation, skips this.
        /// </summary>
        public void HandleWindowClosing()
        {
            if (null == this.SubconfiguratorContextInformation)
            {
                this.SaveLayoutPreferencesToConfiguratorPreferencesObject();
            }
        }

        public void HandleWindowClosed()
        {
            this.RemoveAllQuestionsInStep(false);
        }

        /// <summary>
        /// Adapter for the options dialog's check event that adds this configurator's window group
        /// and token ID before calling the business logic.
        /// </summary>
        private bool CanMullThisUnit(bool longCheck, bool mullAndCopy, AWindowset windowSetToCopy, AWindow windowToCopy, MullingSiteList selectedMullingSites)
        {
            return BusinessLogicDEC.CanMullThisUnit(longCheck, mullAndCopy, windowSetToCopy, windowToCopy, selectedMullingSites, this.WindowGroup, _configInfo.TokenID);
        }

        /// <summary>
        /// Shows the drawing in a large modal dialog that is disposed when closed. Passing false
        /// for side-effect options means GetRenderControlConstructionParams never shows the grille
        /// copy mirror option here.
        /// </summary>
        private void ViewImageLarge()
        {
            RenderControlConstructionParameters initParms = StepsConfiguratorControl.GetRenderControlConstructionParams(_configInfo, false, this.Context, this.SubconfiguratorContextInformation);
            using (DisplayDrawingLarge displayDrawingLarge = new DisplayDrawingLarge(_configInfo, initParms, ctrlDrawingContainer.PrimeContainers, this.Resources.MergedDictionaries))
            {
                displayDrawingLarge.ShowDialog();
            }
        }

        /// <summary>
        /// Builds render control settings by context. The unit configurator context gets fixed
        /// values with hot select and rotation off. Every other context enables multi-select and
        /// reads its highlight colour and rotation from the app config. The grille copy mirror
        /// option needs all three conditions together: side-effect options allowed, subconfigurator
        /// info present, and the feature enabled in config. If any one is missing, for example null
        /// subconfigurator info, the option stays hidden.
        /// </summary>
        private static RenderControlConstructionParameters GetRenderControlConstructionParams(CombinedProductSelectionAndDECConfiguration configuration, bool allowOptionsWithSideEffects, ConfigurationSessionContexts context, SubconfiguratorContextInformation subconfiguratorContextInformation)
        {
            RenderControlConstructionParameters initParms;
            initParms = new RenderControlConstructionParameters();
            initParms.SkipDuplicateCustomBackgroundSettings = true;
            if (ConfigurationSessionContexts.UnitConfigurator == context)
            {
                initParms.RemoveLeadingSpace = true;
                initParms.HideDimensions = false;
                initParms.HideTextPrimes = false;
                initParms.DisableHotSelect = true;
                initParms.AllowRotation = false;
            }
            else
            {
                initParms.MultiSelect = true;
                initParms.HotColor = configuration.ConfiguratorAppConfig.DrawingHighlightColor;
                initParms.AllowRotation = configuration.ConfiguratorAppConfig.AllowRotationInRenderControl;
                initParms.GrilleCopyMirrorOptionVisible = allowOptionsWithSideEffects && (null != subconfiguratorContextInformation) && configuration.ConfiguratorAppConfig.EnableGrilleCopyMirror;
            }
            return initParms;
        }

        /// <summary>
        /// Unsubscribes every handler attached to the drawing container before disposing it, then
        /// nulls the field so a second Dispose call does nothing.
        /// </summary>
        public void Dispose()
        {
            if (null != this.ctrlDrawingContainer)
            {
                this.ctrlDrawingContainer.BeforeDXFGeneration -= _configInfo.DrawingRenderControl_BeforeDXFGeneration;
                this.ctrlDrawingContainer.AfterDXFGeneration -= _configInfo.DrawingRenderControl_AfterDXFGeneration;
                this.ctrlDrawingContainer.ViewLargeImage -= this.ctrlDrawingContainer_ViewLargeImage;
                this.ctrlDrawingContainer.BeforeSelectedOrUnselectedImage -= this.CtrlDrawingContainer_BeforeSelectedOrUnselectedImage;
                this.ctrlDrawingContainer.Dispose();
                this.ctrlDrawingContainer = null;
            }
        }

        /// <summary>
        /// Clicking the breadcrumb of the step that is already current is ignored, which avoids
        /// rebuilding its questions.
        /// </summary>
        private void headerBreadCrumb_SelectStep(object sender, SelectStepEventArgs e)
        {
            if (_currentStepID != e.SelectedStepID)
            {
                this.SelectStep(e.SelectedStepID, e.SelectedStepName, true);
            }
        }

        /// <summary>
        /// The button's Tag carries the StepInformation of the following step; with no Tag, as when
        /// there is no next step to show, the click does nothing.
        /// </summary>
        private void buttonNextStep_Click(object sender, RoutedEventArgs e)
        {
            if (null != buttonNextStep.Tag)
            {
                StepInformation nextStep = (StepInformation)buttonNextStep.Tag;
                this.SelectStep(nextStep.ID, nextStep.DisplayName, true);
            }
        }

        /// <summary>
        /// Sets the current step and then lets the breadcrumb refresh them by reference. The
        /// breadcrumb may replace the ID or name, so the question refresh and the summary expansion
        /// below work with the values it leaves behind.
        /// </summary>
        private void SelectStep(int stepID, string stepName, bool selectFirstQuestion)
        {
            _currentStepID = stepID;
            _selectedStepName = stepName;

            headerBreadCrumb.RefreshSteps(_stepsForEndUserDisplay, ref _currentStepID, ref _selectedStepName, this.Resources.MergedDictionaries);

            this.RefreshQuestionsForStep();

            if (selectFirstQuestion)
            {
                this.SelectFirstQuestionInStep();
            }

            // _currentStepID is nullable and may come back null from the breadcrumb refresh, in
            // which case no summary section is expanded.
            if (_currentStepID != null)
            {
                stepsSummaryControl.ExpandSectionForStep(_currentStepID.Value);
            }
        }

        /// <summary>
        /// Selects only the first question wrapper in the panel and skips other child elements.
        /// _scrollingFromAutoAdvance is true just for the duration of that selection, so code that
        /// checks the flag can tell this automatic selection apart from one made by the user.
        /// </summary>
        private void SelectFirstQuestionInStep()
        {
            _scrollingFromAutoAdvance = true;

            foreach (UIElement childElement in stackPanelQuestions.Children)
            {
                if (childElement is StepsQuestionWrapper)
                {
                    StepsQuestionWrapper wrapper = (StepsQuestionWrapper)childElement;
                    this.SelectQuestionWrapper(wrapper, null);
                    break;
                }
            }

            _scrollingFromAutoAdvance = false;
        }

        private void butFinish_Click(object sender, RoutedEventArgs e)
        {
            if (FormIsFinished)
            {
                // prevent the problem of the overridden close function falling over when the user has double clicked the "finish" button
                return;
            }
            else
            {
                try
                {
                    if (this.DisplayingQandAForSelectedUnits())
                    {
                        // clicking "finish" while answering for selected units means leaving that selection
                        this.btnClearSelectedUnits_Click(null, null);
                        return;
                    }
                    else
                    {
                        // A subconfigurator finishes by completing the side-by-side stacking
                        // instead of running unit validation.
                        if (null != this.SubconfiguratorContextInformation)
                        {
                            this._sideBySideParams.DidCustomAlignment = false;
                            var canceled = false;
                            // When a custom side-by-side check applies, the custom dialog runs and
                            // DoCustom returning false counts as cancelled, which returns with the
                            // form left open. DidCustomAlignment is reset first so it only reads
                            // true when the custom step ran in this click.
                            if (this.AddFormBusinessLogic.PerformSideBySideStackCheckCustom(this._sideBySideParams))
                            {
                                canceled = !ConfigurationHelper.DoCustom(_configInfo, this.AddFormBusinessLogic, this._sideBySideParams.BeforeStackingRulesDisplayed, this.NumericDisplayParameters, this._sideBySideParams.ChooseNumberWideBeforeStackingType);
                                this._sideBySideParams.DidCustomAlignment = true;
                            }
                            if (canceled)
                            {
                                return;
                            }
                            else
                            {
                                this.AddFormBusinessLogic.PerformBeforeSideBySideStackFinish(this._sideBySideParams, true);
                                this.WindowGroup.StackingInProgress = false;
                            }
                        }
                        else
                        {
                            // A top-level configurator must pass the FinishAndExit validation; a
                            // failed check returns with nothing finished.
                            if (!this.PassesFinishValidationChecks(FinishTypes.FinishAndExit))
                            {
                                return;
                            }
                            this.PerformUnitFinish(FinishTypes.FinishAndExit);
                            this.RemoveAllQuestionsInStep(false);
                        }
                        // FormIsFinished is set before closing so that a repeated click returns at
                        // the top of this handler.
                        this.FormIsFinished = true;
                        this.FormWasAccepted = true;
                        this.CloseConfigurator();
                        _configInfo.ConfigurationSessionPerformanceInfo.ConfigurationFinishedTime = System.DateTime.Now;
                        _configInfo.ConfigurationSessionPerformanceInfo.BrandID = WindowGroup.DataAccess.CurrentBrandID;
                    }
                }
                catch (Exception ex)
                {
                    // On any failure the finish time is reset to DateTime.MinValue, so a failed
                    // finish does not keep a finish timestamp, and the error form is shown.
                    _configInfo.ConfigurationSessionPerformanceInfo.ConfigurationFinishedTime = DateTime.MinValue;
                    ParentWindow.DisplayErrorHandlerForm(ex);
                }
            }
        }

        /// <summary>
        /// Finishes the current unit and starts a copy of it as the next line. The copy runs in
        /// DoAcceptAndCopyInBackground behind a modal threaded dialog. On success, the next line
        /// item and window group it produced replace the current ones, and the control returns to
        /// DEC mode.
        /// </summary>
        private void butFinishAndCopy_Click(object sender, RoutedEventArgs e)
        {
            if (!this.PassesFinishValidationChecks(FinishTypes.FinishAndCopy))
            {
                return;
            }
            this.PerformUnitFinish(FinishTypes.FinishAndCopy);

            // get the system culture to the new thread - it keeps setting the thread culture to InvariantCulture
            ZALDETIA.CommonLibrary.ThreadCultureParameters threadParms = new ZALDETIA.CommonLibrary.ThreadCultureParameters();
            threadParms.ThreadCulture = Thread.CurrentThread.CurrentCulture;
            threadParms.ThreadUICulture = Thread.CurrentThread.CurrentUICulture;

            UXConfiguratorThreadedDialog threadedDlg = new UXConfiguratorThreadedDialog(DoAcceptAndCopyInBackground, threadParms, this.Resources.MergedDictionaries, DecGraphicResources.Strings.ThreadedDialogCopyingUnitCaption, DecGraphicResources.Strings.ThreadedDialogCopyingUnitText);
            threadedDlg.Owner = this.ParentWindow;
            threadedDlg.ShowDialog();

            // An error from the background copy leaves no usable next line, so the error is shown
            // and the whole configurator is cancelled.
            if (null != threadedDlg.Error)
            {
                // will have to close the whole form
                this.ParentWindow.DisplayErrorHandlerForm(threadedDlg.Error);
                this.butCancel_Click(null, null);
                return;
            }

            this.ResetForNextLine(FinishTypes.FinishAndCopy);
            // the background thread created a new copy of the line item prime class and the window group
            AcceptAndCopyBackgroundResults threadResults = (AcceptAndCopyBackgroundResults)threadedDlg.Result;

            bool wasBooked = false;
            ZALDETIA.CommonLibrary.Quotation.SpecialOrderStatus newSpecialOrderStatus = default(ZALDETIA.CommonLibrary.Quotation.SpecialOrderStatus);
            // Applying the new line item yields its booked and special order status. Any non-blank
            // validation message is shown in the top info text, but the copy still goes ahead.
            var limNumberValidationErrorMessage = ConfigurationSessionHelper.SetNextLIM(threadResults.NextLIM, true, out wasBooked, out newSpecialOrderStatus, (null != this.SubconfiguratorContextInformation), this.m_strTopInfo);
            if (!string.IsNullOrWhiteSpace(limNumberValidationErrorMessage))
            {
                tbTopInfo.Text = limNumberValidationErrorMessage;
            }
            this.WasBooked = wasBooked;
            this.SpecialOrderStatus = newSpecialOrderStatus;
            this.NextLIM = threadResults.NextLIM;
            this.SetWindowGroup(threadResults.NextWindowGroup, false);

            this.SetInDECMode(false, true, true, false);
        }

        private void butFinishAndNext_Click(object sender, RoutedEventArgs e)
        {
            // The previous override cursor, which may be null, is restored in the finally block,
            // even when the finish throws.
            Cursor restoreCursor = Mouse.OverrideCursor;
            Mouse.OverrideCursor = Cursors.Wait;
            try
            {
                this.DoFinishAndNewOrNext(FinishTypes.FinishAndNext);
            }
            finally
            {
                Mouse.OverrideCursor = restoreCursor;
            }
        }

        /// <summary>
        /// The order matters: validation runs first so a failure changes nothing, and layout is
        /// saved before the unit is finished. After the reset and question removal, WindowGroup is
        /// set to null before InitializeConfiguration, which then sets up the next configuration.
        /// </summary>
        private void DoFinishAndNewOrNext(FinishTypes finishType)
        {
            if (!this.PassesFinishValidationChecks(finishType))
            {
                return;
            }
            this.SaveLayoutPreferencesToConfiguratorPreferencesObject();
            this.PerformUnitFinish(finishType);
            this.ResetForNextLine(finishType);
            this.RemoveAllQuestionsInStep(false);
            _configInfo.WindowGroup = null;
            this.InitializeConfiguration();
            this.RunPostInitializationWorkflow();
        }

        /// <summary>
        /// Detaches this control's handlers from every question wrapper and from each known child
        /// control type, then clears the panel. Multichoice controls also drop their answers. An
        /// empty panel is left as it is, and metrics are updated first only when requested.
        /// </summary>
        private void RemoveAllQuestionsInStep(bool updateMetrics)
        {
            if (updateMetrics)
            {
                this.UpdateClickMetrics();
            }

            // remove event handlers on everything
            if (null != stackPanelQuestions.Children && 0 < stackPanelQuestions.Children.Count)
            {
                foreach (UIElement childElement in stackPanelQuestions.Children)
                {
                    if (childElement is StepsQuestionWrapper)
                    {
                        StepsQuestionWrapper wrapper = (StepsQuestionWrapper)childElement;

                        wrapper.DiffersClicked -= this.QuestionWrapper_DiffersClicked;
                        wrapper.UpdateDrawing -= this.QuestionWrapper_UpdateDrawing;

                        foreach (UIElement controlElement in wrapper.GetChildControls())
                        {
                            if (controlElement is StepsQuestionFreeText)
                            {
                                StepsQuestionFreeText freeTextControl = (StepsQuestionFreeText)controlElement;
                                freeTextControl.SelectAnswer -= this.FreeTextControl_SelectAnswer;
                                freeTextControl.UpdateDrawingClicked -= this.QuestionWrapper_UpdateDrawing;
                            }
                            else if (controlElement is StepsQuestionMultichoiceControl)
                            {
                                StepsQuestionMultichoiceControl multichoiceControl = (StepsQuestionMultichoiceControl)controlElement;
                                multichoiceControl.SelectAnswer -= this.AnswerList_SelectAnswer;
                                multichoiceControl.AnswerListLostFocus -= this.AnswerList_AnswerListLostFocus;
                                multichoiceControl.RemoveAnswers();
                            }
                            else if (controlElement is StepsQuestionDropDown)
                            {
                                StepsQuestionDropDown dropDownList = (StepsQuestionDropDown)controlElement;
                                dropDownList.SelectAnswer -= this.AnswerList_SelectAnswer;
                                dropDownList.UpdateDrawingClicked -= this.QuestionWrapper_UpdateDrawing;
                            }
                            else if (controlElement is StepsQuestionRadioButtons)
                            {
                                StepsQuestionRadioButtons freeTextControl = (StepsQuestionRadioButtons)controlElement;
                                freeTextControl.SelectAnswer -= this.AnswerList_SelectAnswer;
                                freeTextControl.UpdateDrawingClicked -= this.QuestionWrapper_UpdateDrawing;
                            }
                            else if (controlElement is StepsDiffersMultiChoiceUnitWithAnswer)
                            {
                                StepsDiffersMultiChoiceUnitWithAnswer diffControl = (StepsDiffersMultiChoiceUnitWithAnswer)controlElement;
                                diffControl.AnswerListLostFocus -= this.AnswerList_AnswerListLostFocus;
                                diffControl.SelectAnswer -= this.AnswerList_SelectAnswer;
                            }
                        }
                    }
                }

                // clear out the questions so that new instances of question types are created next time
                stackPanelQuestions.Children.Clear();
            }
        }

        /// <summary>
        /// Runs on the threaded dialog's worker. It applies the passed culture, clones the last
        /// output line item under a new base number, resets its copy fields and overridden dealer
        /// and customer pricing, and converts it into a new window group. OutputLineItemMasters
        /// must hold at least one entry.
        /// </summary>
        private void DoAcceptAndCopyInBackground(Object sender, DoWorkEventArgs e)
        {
            if (e.Argument != null)
            {
                ConfigurationSessionHelper.SetWorkerThreadCultureInfo(e.Argument as ZALDETIA.CommonLibrary.ThreadCultureParameters);
            }

            // we are copying the most recent line item master
            clsLineItemMaster currentLIM = _configInfo.OutputLineItemMasters[_configInfo.OutputLineItemMasters.Count - 1];

            AcceptAndCopyBackgroundResults threadResults = new AcceptAndCopyBackgroundResults();
            threadResults.NextLIM = currentLIM.SmartClone(ConfigurationSessionHelper.GetBaseNumberForNewLine(_configInfo));
            threadResults.NextLIM.ResetFieldsForCopy(true, false, false, true, true);
            threadResults.NextLIM.RemoveOverriddenDealerPricing();
            threadResults.NextLIM.RemoveOverriddenCustomerPricing();

            string exceptionMessage = null;
            threadResults.NextWindowGroup = ConfigurationSessionHelper.ConvertExistingLIMToWG(_configInfo, threadResults.NextLIM, true, out exceptionMessage);  // can't do currentLIM because we've already modified currentLIM to be the state it should have after finishing, but before copy

            // A non-blank message from the conversion is rethrown as an exception, so the copy
            // ends with no result; the caller's threadedDlg.Error check is where failures are
            // handled.
            if (!string.IsNullOrWhiteSpace(exceptionMessage))
            {
                throw new Exception(exceptionMessage);
            }
            e.Result = threadResults;
        }
    }
}
