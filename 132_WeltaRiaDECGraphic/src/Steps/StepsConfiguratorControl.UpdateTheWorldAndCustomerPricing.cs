/*
 * Rebuilds the configurator screen after each change to the window group and runs customer pricing
 * in the background. UpdateTheWorld runs the group's processing chain, collects limitation
 * messages, and redraws the drawing and photos. It then recomputes selectable units and visual
 * indicators, refreshes questions, and shows either a direct price or a background customer price.
 * Customer pricing uses one lazily created BackgroundWorker, fed a window-group snapshot and a
 * cloned data access from RefreshWindowGroupCloneSnapshot. A request that arrives while the worker
 * is busy is parked in restart fields and started again from the completion handler. The other
 * helpers rebuild the selected-unit chips, set the finish, mull and copy buttons, switch brands
 * and preference dictionaries, and install a new window group.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Media;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Preferences;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia.BusinessLogic;
using WeltaRia.Data;
using WeltaRia.DECGraphic.DecGraphicResources;
using WeltaRia.DECGraphic.Steps.Pricing;
using ParadigmPlus = WeltaRia;

namespace WeltaRia.DECGraphic.Steps
{
    public partial class StepsConfiguratorControl : UserControl, IDisposable
    {
        #region Methods

        /// <summary>
        /// Any unit or mull ID present after mulling but absent from SelectableUnitsPriorToMulling
        /// is treated as newly created. For example, if the IDs before were {A,B} and after are
        /// {A,B,C}, the selection becomes {C}. The pre-mulling list is iterated here and set to
        /// null at the end, so the caller must capture it again before every mull.
        /// </summary>
        private void SetSelectedUnitsAfterMulling()
        {
            var newSelectedUnits = BusinessLogicQandA.GetUnitAndMullIDs(this.WindowGroup);
            foreach (var unitID in SelectableUnitsPriorToMulling)
            {
                newSelectedUnits.Remove(unitID);
            }

            // When mulling produced no new IDs, the screen falls back to the Q&A that is common to
            // all units instead of showing an empty selection.
            if (newSelectedUnits.Count > 0)
            {
                this.CurrentSelectedUnits = newSelectedUnits;
                // NewlyMulledUnits gets its own list, so removing units from CurrentSelectedUnits
                // later leaves the record of mulled units intact.
                this.NewlyMulledUnits = new List<Guid>();
                this.NewlyMulledUnits.AddRange(newSelectedUnits);

                this.DisplayOnlyQAndAWithLimitationsOrHardStopsForNewlyMulledUnits = true;
            }
            else
            {
                this.SwitchToDisplayQandAForCommonOverAllUnits();
            }

            this.SelectableUnitsPriorToMulling = null;
        }

        /// <summary>
        /// Updates the text of the existing chips in place without rebuilding them. Each chip is
        /// matched to its SelectableUnits entry by ID. The text comes from the indicator
        /// dictionaries computed in UpdateTheWorld, so it is only current after that has run.
        /// </summary>
        private void RefreshSelectedUnitsDisplayNamesAndToolTips()
        {
            var viewingSnapshot = ctrlDrawingContainer.IsDisplayingDrawing();

            if (DisplayingQandAForSelectedUnits())
            {
                foreach (var windowInfo in SelectableUnits)
                {
                    var id = windowInfo.ID;
                    if (CurrentSelectedUnits.Contains(id))
                    {
                        for (int i = 0; i < wpSelectedUnits.Children.Count; i++)
                        {
                            var selectedWindow = wpSelectedUnits.Children[i] as StepsSelectedUnit;
                            if (selectedWindow != null && selectedWindow.ID == id)
                            {
                                string displayText;
                                string mouseOver;
                                // The third argument is the negation of whether the drawing
                                // container is displaying the drawing, so the indicator text
                                // differs between the drawing view and the other view.
                                windowInfo.GetVisualIndicatorText(this._mullVisualIndicators, this._windowVisualIndicators, !viewingSnapshot, out displayText, out mouseOver);
                                selectedWindow.SetDisplayText(displayText, mouseOver);
                                break;
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Rebuilds the chips from CurrentSelectedUnits. Only StepsSelectedUnit children are
        /// removed, so other children of the panel stay. The loop runs backwards so that RemoveAt
        /// never shifts an index that has not been visited yet.
        /// </summary>
        private void RefreshSelectedUnitsControls()
        {
            for (int i = wpSelectedUnits.Children.Count - 1; i >= 0; i--)
            {
                var button = wpSelectedUnits.Children[i] as StepsSelectedUnit;
                if (button != null)
                {
                    wpSelectedUnits.Children.RemoveAt(i);
                    // Detaching the Remove handler keeps a discarded chip from still calling
                    // btnRemoveSelectedUnit_Click.
                    button.Remove -= btnRemoveSelectedUnit_Click;
                }
            }

            bool anyAdded = false;
            if (DisplayingQandAForSelectedUnits())
            {
                foreach (Guid id in this.CurrentSelectedUnits)
                {
                    StepsSelectedUnit btn = new StepsSelectedUnit(id);
                    btn.Remove += btnRemoveSelectedUnit_Click;
                    wpSelectedUnits.Children.Add(btn);
                    brdSelectedUnits.Visibility = Visibility.Visible;
                    anyAdded = true;
                }
            }

            // The border ends up visible only if at least one chip was added; this line overrides
            // the Visible set inside the loop.
            brdSelectedUnits.Visibility = (anyAdded ? Visibility.Visible : Visibility.Collapsed);
        }

        /// <summary>
        /// Order matters: the processing steps and DrawMe run before limitations, limitations
        /// before completeness and indicators, and the snapshot is taken before pricing. The wait
        /// cursor is restored and the buttons are reset in the finally block even when the first
        /// try returns early.
        /// </summary>
        private void UpdateTheWorld(bool ResetGrilleTruncation, bool AutoAdvance, bool FirstTimeForConfiguration, bool clearAnswerPricingCache, string TargetDimension = null, LimitationList nomenclatureMessages = null, List<WeltaRia.BusinessLogic.SelectableUnitInformation> beforeUnitInfo = null)
        {
            Cursor tempCursor = System.Windows.Input.Mouse.OverrideCursor;
            System.Windows.Input.Mouse.OverrideCursor = Cursors.Wait;
            try
            {
                // Clearing the snapshot forces RefreshWindowGroupCloneSnapshot further down to
                // capture the updated group. Aborting pricing first discards any parked restart
                // and cancels a running calculation, so an old result is not displayed.
                this._currentWindowGroupCloneSnapshot = null;
                this.AbortCustomerPricing();

                // If removal, add-window, layout update, drawing or grille processing throws, the
                // error form is shown and the method returns. Limitations, drawing, questions and
                // price then keep their previous state.
                try
                {
                    BusinessLogicDEC.ProcessWindowsetRequestRemoval(this.WindowGroup);
                    ConfigurationHelper.ProcessWindowsetAddWindow(this.WindowGroup, this._configInfo, AddFormBusinessLogic, NumericDisplayParameters);
                    BusinessLogicQandA.AttemptLayoutQuestionChangeUpdate(this.WindowGroup, this.AddFormBusinessLogic, this._configInfo.ConfiguratorAppObject, this._configInfo.ConfiguratorAppConfig);

                    // When DrawMe does not update start Ys itself, the start Ys and mull groups
                    // are computed here before DrawMe runs.
                    if (!this.WindowGroup.DrawMeUpdatesStartYs)
                    {
                        this.WindowGroup.CalculateStartYs();
                        this.WindowGroup.CalcMullWindowGroups();
                    }

                    // On the first pass, approval is true if the status is ApprovedByDesksnap.
                    // Otherwise it comes from the first mull group: a custom process that is both
                    // approved and complete, or an approval flag already set on that group or its
                    // parent. This needs mullWindowGroups to have at least one entry.
                    if (FirstTimeForConfiguration)
                    {
                        OnceSpecialOrderApproved = false;

                        if (SpecialOrderStatus == SpecialOrderStatus.ApprovedByDesksnap)
                        {
                            OnceSpecialOrderApproved = true;
                        }
                        else
                        {
                            AMullWindowGroup mwg = this.WindowGroup.mullWindowGroups[0];
                            OnceSpecialOrderApproved = (mwg.CommonDLL.CustomProcessApproved && mwg.CommonDLL.CustomProcessComplete) ||
                                                        mwg.ParentWindowGroup.OnceSpecialOrderApproved || mwg.OnceSpecialOrderApproved;
                        }

                        // The approval is written back to the first mull group and its parent, so
                        // their flags already report it on later calls.
                        if (OnceSpecialOrderApproved)
                        {
                            this.WindowGroup.mullWindowGroups[0].ParentWindowGroup.OnceSpecialOrderApproved = true;
                            this.WindowGroup.mullWindowGroups[0].OnceSpecialOrderApproved = true;
                        }
                    }

                    this.WindowGroup.DrawMe();
                    this.WindowGroup.GrilleEngine.ApplyGrilles();
                    this.WindowGroup.LoadGrillesTruncations(ResetGrilleTruncation);
                }
                catch (System.Exception ex)
                {
                    this.ParentWindow.DisplayErrorHandlerForm(ex);
                    return;
                }

                // If CalcAllLimitations throws, the error is shown but the update continues with
                // an empty limitation list, because the list was cleared before the call.
                LimitationMessages.Clear();
                try
                {
                    LimitationMessages.AddRange(this.WindowGroup.CalcAllLimitations(false, false, this.ForEdit));
                }
                catch (Exception ex)
                {
                    ParentWindow.DisplayErrorHandlerForm(ex);
                }

                AllMessages.Clear();
                ConflictNotificationMessages.Clear();

                // AllMessages starts as a copy of the limitations; the completion notice goes in
                // at index 0 so it is listed first.
                AllMessages.AddRange(LimitationMessages);

                UpdateDrawing();
                UpdateProductPhotos();

                // Completeness is judged before the favourite-update messages are appended below,
                // so those messages do not affect IsUnitComplete.
                IsUnitComplete = BusinessLogicDEC.DetermineIfUnitComplete(AllMessages, CurrentConfiguratorState, this.WindowGroup);

                var indication = this._configInfo.ConfiguratorAppConfig.NoUnAnsweredIndication;
                // The "unit is complete" notice is added only when the configured indication is
                // Both or NoError.
                var canProceed = indication == NoUnAnsweredIndications.Both || indication == NoUnAnsweredIndications.NoError;
                if (IsUnitComplete && canProceed)
                {
                    var messageToShow = new Limitations();
                    messageToShow.LimitationType = LimitationTypes.DECUnitCompleteNotification;
                    messageToShow.LimitationLevel = LimitationLevels.HighestNotificationLevel;
                    messageToShow.Message = Strings.UnitIsComplete;
                    messageToShow.ReferenceToSource = string.Empty;

                    AllMessages.Insert(0, messageToShow);
                }

                // Selectable units and their indicator dictionaries must be rebuilt before
                // CalculateLimitationLocation, which updates them by ref, and before the questions
                // and chips use them.
                SelectableUnits = BusinessLogicQandA.GetSelectableUnits(this.WindowGroup, null, true);

                BusinessLogicQandA.DetermineVisualIndicators(out _mullVisualIndicators, out _windowVisualIndicators, out _windowsetVisualIndicators, SelectableUnits);

                BusinessLogicDEC.CalculateLimitationLocation(AllMessages, this.WindowGroup, false, ref _mullVisualIndicators, ref _windowVisualIndicators, ref _windowsetVisualIndicators);

                this.textBoxQuantity.Text = this.WindowGroup.Quantity.ToString();

                // Favourite-update messages are appended once and then set to null, so they appear
                // in this update only.
                if (m_MyFavoritePKUpdateMessage != null && m_MyFavoritePKUpdateMessage.Count > 0)
                {
                    AllMessages.AddRange(m_MyFavoritePKUpdateMessage);
                    m_MyFavoritePKUpdateMessage = null;
                }

                // Taken after drawing and limitations so the pricing worker gets the state
                // produced by this update.
                RefreshWindowGroupCloneSnapshot();

                // When the caller passed the unit information from before the change, new
                // sub-units whose parent was fully selected are added to CurrentSelectedUnits
                // before the questions are refreshed.
                if (beforeUnitInfo != null)
                {
                    BusinessLogicQandA.AddNewSubUnitsAsSelectedIfChildrenOfPreviouslyFullySelectedUnits(beforeUnitInfo, SelectableUnits, this.CurrentSelectedUnits);
                }

                RefreshAllQuestions();

                // The security right overrides the checkbox. Hidden keeps the control's layout
                // space, while the checkbox path uses Collapsed.
                if (this._configInfo.User != null && this._configInfo.User.ValidateSecurity("HidePricingInWindowConfigurator"))
                {
                    this.stepsPricingControl.Visibility = Visibility.Hidden;
                }
                else
                {
                    this.stepsPricingControl.Visibility = this.checkBoxHidePricing.IsChecked.Value ? Visibility.Collapsed : Visibility.Visible;
                }

                // Customer pricing is calculated asynchronously and filled in later by the
                // completion handler; otherwise the price is updated synchronously here.
                if (BusinessLogicDEC.IsCustomerPricingEnabled(this._configInfo.User, this._configInfo.ConfiguratorAppConfig))
                {
                    RefreshCustomerPricing(CurrentConfiguratorState);
                }
                else
                {
                    this.stepsPricingControl.UpdatePrice(this.WindowGroup, this._configInfo.ConfiguratorAppConfig, this._configInfo.ConfiguratorAppObject, CurrentConfiguratorState);
                }
            }
            finally
            {
                System.Windows.Input.Mouse.OverrideCursor = tempCursor;
                SetActionButtonsEnabledAndVisibilityAndTooltip();
            }
        }

        /// <summary>
        /// Clearing the restart fields first makes the completion handler take its normal branch.
        /// There, a cancelled run is ignored, so nothing is displayed for the aborted calculation.
        /// </summary>
        private void AbortCustomerPricing()
        {
            _customerPricingRestartArgs = null;
            _customerPricingRestartWG = null;

            if (_customerPriceWorker != null)
            {
                _customerPriceWorker.CancelAsync();
            }
        }

        /// <summary>
        /// The snapshot is reused while it is non-null and is only cleared at the start of
        /// UpdateTheWorld. The data access is cloned on every call, so the worker thread gets its
        /// own object rather than the one the UI uses.
        /// </summary>
        private void RefreshWindowGroupCloneSnapshot()
        {
            if (_currentWindowGroupCloneSnapshot == null)
            {
                _currentWindowGroupCloneSnapshot = this.WindowGroup.GetSnapshotForClone();
            }
            _dataAccessClone = (IAppDataAccess)((ICloneable)this.WindowGroup.DataAccess).Clone();
        }

        /// <summary>
        /// Resets the displayed customer price and starts a calculation from the current snapshot,
        /// cloned data access and state. If the worker is busy, the request is parked and the
        /// running job is cancelled. A later call while still busy overwrites the parked request,
        /// so only the newest one restarts.
        /// </summary>
        private void RefreshCustomerPricing(ParadigmPlus.BusinessLogic.CurrentConfiguratorState currentState)
        {
            _currentCustomerPricing = null;
            _customerPricingRestartWG = null;
            _customerPricingRestartArgs = null;
            stepsPricingControl.SetCustomerPricingOutput(null);

            var workerArgs = new CustomerPriceWorkerParameters
            {
                DataAccess = _dataAccessClone,
                WindowGroupSnapShot = _currentWindowGroupCloneSnapshot,
                CurrentConfiguratorState = currentState
            };

            if (_customerPriceWorker != null &&
                _customerPriceWorker.IsBusy)
            {
                _customerPricingRestartArgs = workerArgs;
                _customerPricingRestartWG = this.WindowGroup;

                _customerPriceWorker.CancelAsync();

                // Returning here relies on CustomerPriceWorker_RunWorkerCompleted to start the
                // parked request once the cancelled job ends.
                return;
            }
            else if (_customerPriceWorker == null)
            {
                // The worker is created once and reused; both handlers are attached only at
                // creation, so later calls do not add duplicates.
                _customerPriceWorker = new System.ComponentModel.BackgroundWorker();
                _customerPriceWorker.WorkerSupportsCancellation = true;
                _customerPriceWorker.DoWork += new System.ComponentModel.DoWorkEventHandler(CustomerPriceWorker_DoWork);
                _customerPriceWorker.RunWorkerCompleted += new System.ComponentModel.RunWorkerCompletedEventHandler(CustomerPriceWorker_RunWorkerCompleted);
            }

            // The UI thread's culture and UI culture are captured so the worker thread can apply
            // them before pricing.
            ZALDETIA.CommonLibrary.ThreadCultureParameters threadCulture = new ZALDETIA.CommonLibrary.ThreadCultureParameters
            {
                ThreadCulture = System.Threading.Thread.CurrentThread.CurrentCulture,
                ThreadUICulture = System.Threading.Thread.CurrentThread.CurrentUICulture
            };


            // DoWork unpacks this array by position (arguments at 0, culture at 1), so both start
            // sites must keep that order.
            object argument = new object[] { workerArgs, threadCulture };
                _customerPriceWorker.RunWorkerAsync(argument);

        }

        /// <summary>
        /// Runs on the worker thread. For the DisplayProduct, DisplayQuestionsOverWholeWindow and
        /// DisplayPriceInformation states it returns an empty CustomerPricingOutput instead of
        /// calculating. The worker is passed to the calculation, and _customerPriceWorkerQuote is
        /// passed by ref, so the call can replace that field from this thread.
        /// </summary>
        private void CustomerPriceWorker_DoWork(object sender, System.ComponentModel.DoWorkEventArgs e)
        {
            System.ComponentModel.BackgroundWorker worker = (System.ComponentModel.BackgroundWorker)sender;
            if (worker != null && !worker.CancellationPending)
            {
                object[] arguments = (object[])e.Argument;
                CustomerPriceWorkerParameters args = (CustomerPriceWorkerParameters)arguments[0];
                ConfigurationSessionHelper.SetWorkerThreadCultureInfo((ZALDETIA.CommonLibrary.ThreadCultureParameters)arguments[1]);
                if (args.CurrentConfiguratorState == CurrentConfiguratorState.DisplayProduct ||
                    args.CurrentConfiguratorState == CurrentConfiguratorState.DisplayQuestionsOverWholeWindow ||
                    args.CurrentConfiguratorState == CurrentConfiguratorState.DisplayPriceInformation)
                {
                    e.Result = new BusinessLogic.CustomerPricingOutput();
                }
                else
                {
                    e.Result = BusinessLogicDEC.CalculateCustomerPrice(this._configInfo,
                                                            worker,
                                                            ref _customerPriceWorkerQuote,
                                                            args.DataAccess,
                                                            args.WindowGroupSnapShot);
                }
            }
            // If cancellation was requested at any point before the end, the run is marked
            // cancelled, and the completion handler discards whatever result was set.
            if(worker != null && worker.CancellationPending)
            {
                e.Cancel = true;
            }
        }

        /// <summary>
        /// Runs when a job ends, on the UI thread when the job was started from it. If a request
        /// was parked, it is started only if the parked window group is still the current one;
        /// otherwise it is dropped. Either way the restart fields are cleared.
        /// </summary>
        private void CustomerPriceWorker_RunWorkerCompleted(object sender, System.ComponentModel.RunWorkerCompletedEventArgs e)
        {
            if (_customerPricingRestartWG != null)
            {
                if (_customerPricingRestartWG == this.WindowGroup)
                {
                    var threadCulture = new ZALDETIA.CommonLibrary.ThreadCultureParameters
                    {
                        ThreadCulture = System.Threading.Thread.CurrentThread.CurrentCulture,
                        ThreadUICulture = System.Threading.Thread.CurrentThread.CurrentUICulture
                    };

                    object argument = new object[] { _customerPricingRestartArgs, threadCulture };
                    _customerPriceWorker.RunWorkerAsync(argument);
                }

                _customerPricingRestartArgs = null;
                _customerPricingRestartWG = null;
            }
            else
            {
                // A cancelled run, or one finished while a new job is already running, changes
                // nothing. An error or a null result is shown as pricing with PricingValid false.
                if (!e.Cancelled && !_customerPriceWorker.IsBusy)
                {
                    if (e.Error != null || e.Result == null)
                    {
                        _currentCustomerPricing = new BusinessLogic.CustomerPricingOutput() { PricingValid = false };
                    }
                    else
                    {
                        _currentCustomerPricing = (BusinessLogic.CustomerPricingOutput)e.Result;
                    }
                    stepsPricingControl.SetCustomerPricingOutput(_currentCustomerPricing);
                }
            }
        }

        /// <summary>
        /// Sets the finish, mull and copy buttons from the current mode. Unit-selection mode takes
        /// priority for the finish button, and contexts other than NewLine and EditLine leave its
        /// text unchanged.
        /// </summary>
        private void SetActionButtonsEnabledAndVisibilityAndTooltip()
        {
            if (CurrentSelectedUnits != null)
            {
                this.butFinish.Content = Strings.ReturnFromUnitSelectionModeButtonText;
                this.butFinish.ToolTip = Strings.ReturnFromUnitSelectionModeToolTip;
            }
            else if (Context == BusinessLogic.ConfigurationSessionContexts.NewLine) // add
            {
                this.butFinish.Content = Strings.AddToQuote;
                this.butFinish.ToolTip = Strings.AddToQuoteTooltip;
            }
            else if (Context == BusinessLogic.ConfigurationSessionContexts.EditLine)
            {
                this.butFinish.Content = Strings.SaveLine;
                this.butFinish.ToolTip = Strings.SaveLineTooltip;
            }

            Visibility mullingButtonVisibility = Visibility.Visible;
            string mullingButtonTooltip = null;
            bool mullingButtonIsEnabled = false;

            this.butMullUnit.Content = Strings.StepsMullUnit;

            // Mull is hidden inside a subconfigurator or when the config hides it. It is disabled
            // with an explanatory tooltip while the product is being changed or selected units are
            // being edited.
            if (SubconfiguratorContextInformation != null || this._configInfo.ConfiguratorAppConfig.HideMullUnit)
            {
                mullingButtonVisibility = Visibility.Collapsed;
            }
            else if (CurrentConfiguratorState == BusinessLogic.CurrentConfiguratorState.DisplayProduct)
            {
                mullingButtonTooltip = Strings.MullingIsNotAvailableWhenChangingTheProduct;
                mullingButtonIsEnabled = false;
            }
            else if (DisplayingQandAForSelectedUnits())
            {
                mullingButtonTooltip = Strings.MullingIsNotAvailableWhenEditingSelectedUnits;
                mullingButtonIsEnabled = false;
            }
            else
            {
                // In every other case, the mull button is enabled only if the allowed actions for
                // the DecAcfg workflow include a group or ungroup action.
                List<ParadigmPlus.BusinessLogic.MullingActions> allowedActions = BusinessLogicDEC.DetermineAllowedMullingActions(this.WindowGroup, this.WasBooked, this._configInfo.AddingStandard, this._configInfo.AddingWindowSetStandard, false, false, new List<MullingWorkflows> { MullingWorkflows.DecAcfg }, this._configInfo.TokenID);
                mullingButtonIsEnabled = MullingActionsContainsSupportedAction(allowedActions);
                mullingButtonTooltip = mullingButtonIsEnabled ? Strings.MullButtonMessage : Strings.DisabledMullButtonMessage;
            }

            butMullUnit.Visibility = mullingButtonVisibility;
            butMullUnit.ToolTip = mullingButtonTooltip;
            butMullUnit.IsEnabled = mullingButtonIsEnabled;

            Visibility copyButtonVisibility = Visibility.Visible;
            string copyButtonTooltip = null;
            bool copyButtonIsEnabled = false;
            // Copy is hidden inside a subconfigurator or without multiselect. It is enabled only
            // for a complete, writable unit that is not in selected-unit editing; in other states
            // it stays visible and disabled with no tooltip.
            if (SubconfiguratorContextInformation != null || !this._configInfo.AllowMultiselect)
            {
                copyButtonVisibility = Visibility.Collapsed;
            }
            else if (CurrentConfiguratorState == BusinessLogic.CurrentConfiguratorState.UnitComplete && !this._configInfo.ReadOnly)
            {
                if (DisplayingQandAForSelectedUnits())
                {
                    copyButtonTooltip = Strings.CopyingIsNotAvailableWhenEditingSelectedUnits;
                    copyButtonIsEnabled = false;
                }
                else
                {
                    copyButtonTooltip = Strings.FinishAndCopyTooltip;
                    copyButtonIsEnabled = true;
                }
            }

            butCopy.Visibility = copyButtonVisibility;
            butCopy.ToolTip = copyButtonTooltip;
            butCopy.IsEnabled = copyButtonIsEnabled;
        }

        /// <summary>
        /// Returns true only for a non-null list containing UngroupAll, UngroupSelectedWindows,
        /// GroupAll or GroupSelected; any other action does not enable mulling.
        /// </summary>
        private bool MullingActionsContainsSupportedAction(List<ParadigmPlus.BusinessLogic.MullingActions> allowedActions)
        {
            return allowedActions != null && allowedActions.Count > 0 && (
                       allowedActions.Contains(ParadigmPlus.BusinessLogic.MullingActions.UngroupAll) ||
                       allowedActions.Contains(ParadigmPlus.BusinessLogic.MullingActions.UngroupSelectedWindows) ||
                       allowedActions.Contains(ParadigmPlus.BusinessLogic.MullingActions.GroupAll) ||
                       allowedActions.Contains(ParadigmPlus.BusinessLogic.MullingActions.GroupSelected));
        }

        /// <summary>
        /// The photo border is shown only when a photo control could be built. Hidden keeps its
        /// layout space.
        /// </summary>
        private void UpdateProductPhotos()
        {
            var availableDrawings = BusinessLogicDEC.GetProductPhotos(this.WindowGroup);
            if (SetupProductPhotos(availableDrawings))
            {
                this.brdVisualization.Visibility = Visibility.Visible;
            }
            else
            {
                this.brdVisualization.Visibility = Visibility.Hidden;
            }
        }

        /// <summary>
        /// When no control is returned, the border's existing child is left in place, and the
        /// caller hides the border.
        /// </summary>
        private bool SetupProductPhotos(DrawingSectionList availableDrawings)
        {
            var productPhotoControl = ConfigurationHelper.SetupProductPhotos(availableDrawings, this.WindowGroup.DataAccess.CurrentBrandID, this._configInfo, this.SubconfiguratorContextInformation != null, null, this.Resources.MergedDictionaries);
            if (productPhotoControl != null)
            {
                this.brdVisualization.Child = productPhotoControl;
                return true;
            }
            return false;
        }

        /// <summary>
        /// Showing a preview requires _answerShowingPreview to be set. The answer's cursor becomes
        /// Wait until preview drawings are cached and Hand once they are. A zoom cursor, recognised
        /// by its filename at the end of the cursor text, is never replaced.
        /// </summary>
        private void SetShowingPreview(bool showingPreview)
        {
            if (showingPreview)
            {
                this.brdClickToSelect.Visibility = Visibility.Hidden;
                if (_answerShowingPreview.CachedPreviewDrawings == null)
                {
                    if (!_answerShowingPreview.Cursor.ToString().EndsWith(AnswerControlWPF.ZoomCursorFilename))
                    {
                        _answerShowingPreview.Cursor = Cursors.Wait;
                    }
                }
                else
                {
                    if (!_answerShowingPreview.Cursor.ToString().EndsWith(AnswerControlWPF.ZoomCursorFilename))
                    {
                        _answerShowingPreview.Cursor = Cursors.Hand;
                    }
                }
                this.ctrlDrawingContainer.ShowPreview(_answerShowingPreview.CachedPreviewDrawings);
            }
            else
            {
                // Hiding clears the previewed answer. The click-to-select hint comes back except
                // in the MasterDetail context, where it stays collapsed.
                this.ctrlDrawingContainer.HidePreview();
                this._answerShowingPreview = null;
                this.brdClickToSelect.Visibility = this.Context == BusinessLogic.ConfigurationSessionContexts.MasterDetail ? Visibility.Collapsed:Visibility.Visible;
            }
        }

        void ctrlDrawingContainer_ViewLargeImage()
        {
            this.ViewImageLarge();
        }

        private void SetActiveImageItems(List<Guid> unitsToSelect, bool forceRedraw)
        {
            // A null list becomes an empty one, so passing null clears the highlighted images
            // rather than being skipped.
            List<Guid> itemsToUse = unitsToSelect ?? new List<Guid>();
            ctrlDrawingContainer.SetSelectedImages(itemsToUse, forceRedraw, false);
        }

        /// <summary>
        /// Returns null while the drawing container is not initialised, which callers can tell
        /// apart from an empty selection.
        /// </summary>
        private List<Guid> GetCurrentlySelectedUnitsInDrawing()
        {
            if (!ctrlDrawingContainer.DrawingContainerInitialized)
            {
                return null;
            }

            return this.CurrentSelectedUnits;
        }

        /// <summary>
        /// Clears out the differs breakout questions.
        /// </summary>
        private void ClearDiffersBreakoutQuestions() {
            // Resets to empty lists rather than null, so later Contains or Add calls need no null
            // checks.
            ForceDiffersBreakoutsForQuestions = new List<Guid>();
            ForceCommonQuestions = new List<Guid>();
            CallWidthDimensionUsesDiffersBreakout = false;
            CallHeightDimensionUsesDiffersBreakout = false;
        }

        /// <summary>
        /// check to see if performance data can be recorded
        /// </summary>
        /// <value><c>true</c> if this instance can record performance data; otherwise, <c>false</c>.</value>
        private bool CanRecordPerformanceData {
            // False when _configInfo is null.
            get { return this._configInfo != null && this._configInfo.CanRecordPerformanceData; }
        }
        private void SetCurrentConfigurationBrandID(int BrandID)
        {
            // The comparison must happen before MainDataAccess is replaced; afterwards the brand
            // IDs would always match.
            bool changedBrand = BrandID != this._configInfo.MainDataAccess.CurrentBrandID;
            this._configInfo.MainDataAccess = this._configInfo.AllDataAccess.All[BrandID];

            // The token node ID is looked up again only when the brand actually changed and a
            // token is present, since node IDs are resolved per data access.
            if (changedBrand && !String.IsNullOrEmpty(this._configInfo.Token))
            {
                this._configInfo.TokenID = this._configInfo.MainDataAccess.GetTokenNodeID(this._configInfo.Token);
            }

            //need to reset the preference dictionary to get the correct preference control for the brand.
            ComputePreferenceLookupDictionaries();

            NumericDisplayParameters.BackendMeasurementType = this._configInfo.MainDataAccess.BackendMeasurementType;
        }
 
        /// <summary>
        /// For an edit, either directly or as a subconfigurator of an edit, preferences come from
        /// the quote's stored configurator preferences and the window group's brand. A missing
        /// quote passes null. Otherwise they come from the main data access.
        /// </summary>
        private void ComputePreferenceLookupDictionaries()
        {
            IDictionary<string, clsPreferences> dimensionPreferences;
            IDictionary<string, clsPreferences> nonDimensionPreferences;
            if (this.Context == BusinessLogic.ConfigurationSessionContexts.EditLine || (this.SubconfiguratorContextInformation != null && this.SubconfiguratorContextInformation.MainConfiguratorContext == BusinessLogic.ConfigurationSessionContexts.EditLine))
            {
                clsPreferencesList mainPreferences = null;
                if (this._configInfo.Quote != null)
                {
                    mainPreferences = this._configInfo.Quote.ConfiguratorPreferences;
                }

                AttributeDisplayData.GetPreferenceLookupDictionary(mainPreferences, out dimensionPreferences, out nonDimensionPreferences, this.WindowGroup.DataAccess.CurrentBrandID);
            }
            else
            {
                this._configInfo.MainDataAccess.GetPreferenceLookupDictionary(out dimensionPreferences, out nonDimensionPreferences);
            }

            this.DimensionPreferences = dimensionPreferences;
            this.NonDimensionPreferences = nonDimensionPreferences;
        }

        /// <summary>
        /// Keeps the control and _configInfo pointing at the same group. Drawing settings are
        /// applied only once the container is initialised, and the quantity box is refreshed from
        /// the new group.
        /// </summary>
        private void SetWindowGroup(AWindowGroup WindowGroup, bool ResetIDs)
        {
            this.WindowGroup = WindowGroup;
            this._configInfo.WindowGroup = WindowGroup;

            if (ResetIDs)
            {
                this.WindowGroup.ResetIDs(null, null);
            }

            if (ctrlDrawingContainer.DrawingContainerInitialized)
            {
                ctrlDrawingContainer.ApplyDrawingConfigurationSettings(this._configInfo, this.Context);
            }

            textBoxQuantity.Text = WindowGroup.Quantity.ToString();
        }

        #endregion

        #region Simple Events

        private void butMullUnit_Click(object sender, RoutedEventArgs e)
        {
            // The false argument is passed unchanged to MullUnitLogic.
            this.MullUnitLogic(false);
        }

        #endregion
    }
}
