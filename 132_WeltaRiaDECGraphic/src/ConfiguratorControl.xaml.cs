/*
 * Finishes the unit being configured and turns it into a line item master, which is appended to
 * Configuration.OutputLineItemMasters; also handles the finish buttons, window teardown and the
 * BOM, pricing and rating views. Each finish button runs RevertControlClickMode,
 * HandleSaveTextEntryWhenTryPerformAction and PassesFinishValidationChecks before
 * PerformUnitFinish. PerformUnitFinish adjusts change tracking, then takes the parts path, the
 * sunroom path or the window-group conversion chosen by Context, and ends with filtering,
 * preference and metrics updates. Finish-and-copy hands the finish to a threaded dialog and then
 * clones the last output line into NextLIM for the next unit. Per-line fields such as NextLIM,
 * IsAcceptAndCopyLine and the preference-used counters are shared between these steps and reset
 * after each finish.
 */
using System;
using System.ComponentModel;
using System.IO;
using System.Linq;
using System.Threading;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using ZALDETIA.CommonLibrary;
using WeltaRia.BusinessLogic;

namespace WeltaRia.DECGraphic {
    /// <summary>
    /// Software dealer order configurator WPF implementation.
    /// </summary>
    public partial class UXConfiguratorControl :
        UserControl,
        IUnitIsCompleteDisplayHost {
        #region Methods
        /// <summary>
        /// Central finish step shared by all finish buttons and the copy worker. Change tracking is
        /// adjusted before any branch, so the parts and sunroom paths see it too. Only the
        /// window-group path reaches the convertor, the output list and the filtering and
        /// preference updates. The parts path does none of these things and skips metrics. The
        /// sunroom path records metrics only.
        /// </summary>
        private void PerformUnitFinish(FinishTypes finishType) {
            // Cleared first, so every finish path drops it, including the early-return ones.
            m_oOriginalEditWindowGroup = null;

            if (Configuration.UserConfigurationChanges != null) {
                // FinishAndProcess closes the configurator afterwards (see butFinish_Click), so
                // tracking is simply finished. Any other finish type leads to another line, so
                // tracking is rolled over instead.
                if (finishType == FinishTypes.FinishAndProcess) {
                    Configuration.UserConfigurationChanges.FinishAndProcessTracking();
                }
                else {
                    // The order matters: the Configurator workflow is cancelled, pending
                    // ProductChanged changes are processed, and ProductChanged tracking is
                    // restarted so edits to the next line are still tracked.
                    Configuration.UserConfigurationChanges.CancelTracking(
                        UserConfigurationChangeWorkflows.Configurator);
                    Configuration.UserConfigurationChanges.FinishAndProcessTracking(
                        UserConfigurationChangeWorkflows.ProductChanged);
                    Configuration.UserConfigurationChanges.StartTracking(
                        UserConfigurationChangeWorkflows.ProductChanged);
                }
            }

            // Parts lines are built by PerformPartFinish from the accepted part, not from
            // WindowGroup, and the method returns before soft stops, conversion or metrics.
            if (CurrentConfiguratorState == CurrentConfiguratorState.PartsConfigurator) {
                PerformPartFinish(finishType);
                return;
            }

            // The sunroom path supports only FinishAndProcess. Any other finish type throws after
            // change tracking has already been adjusted above. No line item master is added on
            // this path.
            if (Configuration.MainDataAccess.InSunRoomConfigurator) {
                if (finishType != FinishTypes.FinishAndProcess) {
                    throw new NotImplementedException(
                        "Attempting to finish a sunroom configuration with action " + finishType + ".");
                }
                PerformUnitFinishMetrics(finishType);
                return;
            }

            WeltaRia.BusinessLogic.BusinessLogicDEC.ClearSoftStops(WindowGroup);

            // Marks the feature-search method as completed before the value is handed to the
            // convertor, so the converted line records the completed state.
            if (ParentForm.FeatureSearch &&
                CompletedInitialConfigurationMethod == ZALDETIA.CommonLibrary.Quotation.InitialConfigurationMethods.FeatureSearch) {
                CompletedInitialConfigurationMethod = ZALDETIA.CommonLibrary.Quotation.InitialConfigurationMethods.FeatureSearchCompleted;
            }

            // When the mull assessment was cancelled, the stacked-unit assessment on NextLIM is
            // cleared before conversion, so it is not carried onto the line.
            if (CanceledMullAssessment) {
                NextLIM.TouchQuote.AssessmentStackedUnitConfigurationNative = null;
            }

            // A new convertor is created for every finish; see GetConvertor.
            var convertor =
                GetConvertor();

            ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster lim;
            // New quote line: ShowSpecialOrderForm is passed as a callback, and it marshals to the
            // UI thread because this method can also run from the copy worker.
            if (Context == ConfigurationSessionContexts.Quote) {
                lim =
                    convertor.ConvertWGToLIMForNewLine(
                        NextLIM,
                        WindowGroup,
                        ZALDETIA.CommonLibrary.ConfigurationStatus.CompletedNormally,
                        Configuration.CenterpointAppConfig,
                        Configuration.IsDealerQuoteLine,
                        Configuration.KeepOverrideDealerPricing,
                        Configuration.KeepOverrideCustomerPricing,
                        Configuration.VersionInfo,
                        ShowSpecialOrderForm,
                        DecGraphicResources.Strings.SpecialDescription,
                        Configuration.NextMinorLineNumber,
                        CompletedInitialConfigurationMethod,
                        true);

                // Forces the converted line to carry the ID already assigned to NextLIM, whatever
                // ID the convertor set.
                lim.LineItemMasterID = NextLIM.LineItemMasterID;

                convertor.SaveAssessmentToConfiguredLine(
                    lim,
                    AssessmentWindowGroup,
                    Configuration.VersionInfo,
                    WindowGroup,
                    Configuration.UpdateAssessmentBasedOnConfiguration);
                convertor.SaveTouchQuoteGridToConfiguredLine(
                    lim,
                    WindowGroup,
                    NumericDisplayParameters);

                // The preference-used counters are stored only on new quote lines. Both branches
                // zero them afterwards.
                lim.GrillePrefsUsed = m_iGrillePreferencesUsed;
                lim.WindowPrefsUsed = m_iWindowPreferencesUsed;
            }
            else if (Context == ConfigurationSessionContexts.QuoteLineEdit ||
                     Context == ConfigurationSessionContexts.QuoteSpecialOrderLineEdit ||
                     Context == ConfigurationSessionContexts.UnitBrowserEdit) {
                // Edit contexts use the edit conversion, pass DisplayWarrantyInfo as a callback
                // and do not store the preference counters. They also copy the window group's
                // special-order approval flag back to Configuration.
                lim =
                    convertor.ConvertWGToLIMForEditLine(
                        NextLIM,
                        WindowGroup,
                        ZALDETIA.CommonLibrary.ConfigurationStatus.CompletedNormally,
                        Configuration.CenterpointAppConfig,
                        Configuration.KeepOverrideDealerPricing,
                        Configuration.KeepOverrideCustomerPricing,
                        Configuration.VersionInfo,
                        ShowSpecialOrderForm,
                        DecGraphicResources.Strings.SpecialDescription,
                        Configuration.NextMinorLineNumber,
                        CompletedInitialConfigurationMethod,
                        DisplayWarrantyInfo);

                convertor.SaveAssessmentToConfiguredLine(
                    lim,
                    AssessmentWindowGroup,
                    Configuration.VersionInfo,
                    WindowGroup,
                    Configuration.UpdateAssessmentBasedOnConfiguration);
                convertor.SaveTouchQuoteGridToConfiguredLine(
                    lim,
                    WindowGroup,
                    NumericDisplayParameters);
                Configuration.ForceQuoteSpecialOrderApproval = WindowGroup.ForceQuoteSpecialOrderApproval;
            }
            else {
                // Any other context throws. At this point change tracking and the feature-search
                // state have already been changed.
                throw new NotImplementedException(
                    "Attempting to finish a configuration under context " + Context + ".");
            }
            // now that we are done with their used value, clear it out
            m_iGrillePreferencesUsed = 0;
            // This reset happens for edit lines as well, so the counts of one line never carry
            // over to the next.
            m_iWindowPreferencesUsed = 0;

            // IsAcceptAndCopyLine is set only after a copy's own finish has run, so this reset
            // applies when the copied line is later finished, not to the line it was copied from.
            if (IsAcceptAndCopyLine) {
                lim.ResetPOID();
            }

            ConfigurationSessionHelper.UpdateNextMinorLineNumber(Configuration,
                lim);

            // DoAcceptAndCopyInBackground reads the last element of this list as the line just
            // finished, so this append must remain the last one in the method.
            Configuration.OutputLineItemMasters.Add(lim);

            // Runs after the line is in the output list and the minor line number is updated, and
            // before preferences and metrics.
            PerformUnitFinishFilteringUpdates(lim);

            PerformUnitFinishPreferenceUpdates(finishType);

            PerformUnitFinishMetrics(finishType);
        }

        private void PerformUnitFinishFilteringUpdates(ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster completedLIM) {
            // Clear out the ProductTree so it is recreated for any subsequent operations.
            var fullTreeReset = false;
            // A full reset reported by the helper drops FullProductTree, so it is rebuilt the next
            // time it is needed.
            ConfigurationSessionHelper.PerformUnitFinishFilteringUpdates(
                Configuration,
                completedLIM,
                out fullTreeReset);
            if (fullTreeReset) {
                FullProductTree = null;
            }
        }

        /// <summary>
        /// Only a non-process finish in QuoteLineEdit makes quote preferences available, because
        /// that context continues to another line.
        /// </summary>
        private void PerformUnitFinishPreferenceUpdates(FinishTypes finishType) {
            if (finishType != FinishTypes.FinishAndProcess &&
                Context == ConfigurationSessionContexts.QuoteLineEdit) {
                MakeQuotePreferencesAvailable();
            }

            var preferencesUpdated = false;
            // The compound OR can only set the app object's flag, never clear it.
            Configuration.ConfiguratorAppObject.UpdateConfigurationPreferences |= preferencesUpdated;

            if (preferencesUpdated) {
                // When entered, the changes are saved first and the lookup dictionaries are
                // rebuilt afterwards, so lookups reflect the saved preferences.
                BusinessLogicQandA.SavePreferenceChanges(
                    WindowGroup,
                    Configuration.ConfiguratorAppObject,
                    Configuration.PreferenceGroupsConfiguration,
                    Configuration.PreferenceGroupsConfigurationXML);

                ComputePreferenceLookupDictionaries();
            }
        }

        /// <summary>
        /// Does nothing unless performance data may be recorded. The helper reports three usage
        /// flags through ref arguments, and these are copied to ParentForm.
        /// </summary>
        private void PerformUnitFinishMetrics(FinishTypes finishType) {
            if (!CanRecordPerformanceData) {
                return;
            }

            var pickingNomenclature = false;
            var featureSearch = false;
            var usedGuidedProductSelection = false;

            // m_bUseMyFavoriteToConfigureLine is passed by ref, so the helper can read and change
            // it before it is cleared below.
            ConfigurationSessionHelper.PerformUnitFinishMetrics(
                finishType,
                WindowGroup,
                ConfigurationStartTime,
                Context,
                Configuration,
                m_numAnswerClicks,
                m_numNavClicks,
                m_numAnswerKeyStrokes,
                m_numNavKeyStrokes,
                CompletedInitialConfigurationMethod,
                ref m_bUseMyFavoriteToConfigureLine,
                ref pickingNomenclature,
                ref featureSearch,
                ref usedGuidedProductSelection);

            ParentForm.PickingNomenclature = pickingNomenclature;
            ParentForm.FeatureSearch = featureSearch;
            ParentForm.UsedGuidedProductSelection = usedGuidedProductSelection;

            // Guided product selection is recorded once as an operation total, and the flag is
            // cleared straight away so the next line does not count it again.
            if (ParentForm.UsedGuidedProductSelection) {
                ZALDETIA.CommonLibrary.PerformanceData.AddPerformanceDataStatic
                  .AddPerformanceDataObject
                  .InsertPerformanceRecordOperationTotals(
                    ZALDETIA.CommonLibrary.PerformanceData.OperationType.GuidedProductSelectionUsed,
                    true,
                    ZALDETIA.CommonLibrary.ConfiguratorTypes.NoConfigurator,
                    1,
                    true);
                ParentForm.UsedGuidedProductSelection = false;
            }
            m_bUseMyFavoriteToConfigureLine = false;

            // only refresh the guid if it is a true finish
            if (finishType != FinishTypes.FinishAndProcess) {
                // Despite the comment above, a new session ID is created for every finish except
                // FinishAndProcess, that is for new, next and copy. The chained assignment gives
                // the app object and the performance info the same Guid.
                Configuration.ConfiguratorAppObject.ConfiguratorSessionID =
                    Configuration.ConfigurationSessionPerformanceInfo.ConfigurationSessionID = Guid.NewGuid();
                // Restarts the timer, so the next line's metrics are measured from this point.
                ConfigurationStartTime = DateTime.Now;
            }
        }

        /// <summary>
        /// Applies only when unique minor numbers are configured, and keeps the counter from moving
        /// backwards. Example: GreatestMinorNumber 4 and NextMinorLineNumber 3 give 5; with
        /// NextMinorLineNumber 7 it stays 7.
        /// </summary>
        private void UpdateNextMinorLineNumber(ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster completedLIM) {
            if (Configuration.CenterpointAppConfig.UniqueMinorLineNumber) {
                Configuration.NextMinorLineNumber =
                    Math.Max(completedLIM.GreatestMinorNumber + 1, Configuration.NextMinorLineNumber);
            }
        }

        /// <summary>
        /// The flag makes the helper run at most once while it stays true; later calls return at
        /// once.
        /// </summary>
        private void MakeQuotePreferencesAvailable() {
            if (m_bDataAccessHasPreferences) {
                return;
            }
            m_bDataAccessHasPreferences = true;
            ConfigurationSessionHelper.MakeQuotePreferencesAvailable(Configuration);
        }

        /// <summary>
        /// Builds a line from the part accepted in the parts selector, using NextLIM's number. The
        /// quantity comes from txtQuantity only when it is visible. int.Parse throws
        /// FormatException on text that is not an integer.
        /// </summary>
        private void PerformPartFinish(FinishTypes FinishType) {
            var oPart = PartsSelectionControl.AcceptedPart;

            var locQuote = Configuration.Quote;
            var locLIM = NextLIM;
            var Qty = txtQuantity.Visibility == Visibility.Visible
                          ? int.Parse(txtQuantity.Text)
                          : 1;

            // locQuote is passed by ref, so the convertor may replace the local reference.
            // Configuration.Quote is not reassigned here.
            locLIM = GetPartsConvertor().ConvertPartToLIM(
                oPart,
                locLIM.Number,
                null,
                Configuration.KeepOverrideDealerPricing,
                false,
                ref locQuote,
                Qty,
                Configuration.CenterpointApplicationObject,
                Configuration.ProgrammingPoints);

            UpdateNextMinorLineNumber(locLIM);

            Configuration.OutputLineItemMasters.Add(locLIM);

            // A configurable part asks the caller to continue with configuration, and the part is
            // named in the supplement. Example: part number 1234 gives "Part#1234".
            if (oPart.Configurable) {
                Configuration.ReturnCode = ConfiguratorReturnCode.FinishAndConfigure;
                Configuration.ReturnCodeSupplement = string.Format("Part#{0}", oPart.PartNumber);
            }
            else {
                Configuration.ReturnCode = ConfiguratorReturnCode.FinishedConfigurator;
            }
        }

        /// <summary>
        /// A new parts convertor is built on each call, taking NextMinorLineNumber as it is at that
        /// moment.
        /// </summary>
        private WeltaRia.DecGraphic.PartsConfigurator.Convertor GetPartsConvertor() {
            return new WeltaRia.DecGraphic.PartsConfigurator.Convertor(Configuration.PartsDA,
                Configuration.NextMinorLineNumber,
                Configuration.VersionInfo.ConfiguratorID,
                Guid.Empty,
                0,
                Configuration.PartsImagesPath,
                Configuration.PartsAppConfigObject);
        }

        #endregion Methods

        #region Event Handlers

        /// <summary>
        /// The opening handler is called directly, with null arguments, so the menu is prepared
        /// before it is opened by code. Nothing happens if the menu is already open.
        /// </summary>
        private void butAdditional_Click(object sender, RoutedEventArgs e) {
            RevertControlClickMode();
            if (!butAdditionalContextMenu.IsOpen) {
                butAdditionalContextMenu_ContextMenuOpening(null, null);
                butAdditionalContextMenu.PlacementTarget = butAdditional;
                butAdditionalContextMenu.IsOpen = true;
            }
        }

        /// <summary>
        /// The previous override cursor is restored in finally, so an exception during the finish
        /// still clears the wait cursor.
        /// </summary>
        private void butFinishAndNew_Click(object sender, RoutedEventArgs e) {
            var originalCursor = Mouse.OverrideCursor;
            Mouse.OverrideCursor = Cursors.Wait;
            try {
                DoFinishAndNewOrNext(FinishTypes.FinishAndNew);
            }
            finally {
                Mouse.OverrideCursor = originalCursor;
            }
        }

        private void butFinishAndNext_Click(object sender, RoutedEventArgs e) {
            var originalCursor = Mouse.OverrideCursor;
            Mouse.OverrideCursor = Cursors.Wait;
            try {
                DoFinishAndNewOrNext(FinishTypes.FinishAndNext);
            }
            finally {
                Mouse.OverrideCursor = originalCursor;
            }
        }

        /// <summary>
        /// The finish runs on the UI thread. After it, per-line state is cleared and the
        /// configuration is re-initialised for the following line. FinishAndNext keeps the current
        /// context, while FinishAndNew switches back to a new quote line.
        /// </summary>
        private void DoFinishAndNewOrNext(FinishTypes finishType) {
            // reset back to a single line mode, in case we are in any other mode
            RevertControlClickMode();
            // Commits any pending text entry before validation, so validation and the finish see
            // the typed value.
            HandleSaveTextEntryWhenTryPerformAction(null);
            if (!PassesFinishValidationChecks(finishType)) {
                return;
            }

            // Layout preferences are saved only while the drawing is shown.
            if (brdUnitDrawing.Visibility == Visibility.Visible) {
                SaveLayoutPreferencesToConfiguratorPreferencesObject();
            }

            PerformUnitFinish(finishType);
            // These per-line fields are cleared after PerformUnitFinish has used them, including
            // the copy flag that decides ResetPOID.
            Configuration.InitialProductListSelections = null;
            CompletedInitialConfigurationMethod = ZALDETIA.CommonLibrary.Quotation.InitialConfigurationMethods.Undefined;
            IsAcceptAndCopyLine = false;
            ProductSelectionIsForChangeWorkflow = false;
            ChangeWorkflowProductTree = null;
            NomenclatureSection = null;
            _nomenclatureWindowGroup = null;
            AssessmentWindowGroup = null;

            if (finishType == FinishTypes.FinishAndNew) {
                Context = ConfigurationSessionContexts.Quote;
            }

            RemoveAllSections(false);
            CollapseDrawingSection();
            CollapseTabs();
            UsedLegendIcons = LegendIcons.None;
            UpdateLegendIcons();

            if (UnitIsCompleteDisplayControl != null) {
                UnitIsCompleteDisplayControl.Visibility = Visibility.Collapsed;
            }
            IsUnitComplete = false;

            NomenclatureSectionExpanded = false;

            // Configuration.WindowGroup is cleared before InitializeConfiguration runs for the
            // following line.
            Configuration.WindowGroup = null;

            InitializeConfiguration();

            RunPostInitializationWorkflow();
        }

        /// <summary>
        /// Same checks as the other finishes, but the finish itself is handed to a modal threaded
        /// dialog, and this handler then loads a clone of the finished line as the next unit.
        /// </summary>
        private void butFinishAndCopy_Click(object sender, RoutedEventArgs e) {
            SetNomenclatureSectionExpanded();

            // reset back to a single line mode, in case we are in any other mode
            RevertControlClickMode();
            HandleSaveTextEntryWhenTryPerformAction(null);
            if (!PassesFinishValidationChecks(FinishTypes.FinishAndCopy)) {
                return;
            }

            if (brdUnitDrawing.Visibility == Visibility.Visible) {
                SaveLayoutPreferencesToConfiguratorPreferencesObject();
            }

            // Captures the UI thread's culture and UI culture, so the worker can apply them before
            // finishing.
            var parameters = new ZALDETIA.CommonLibrary.ThreadCultureParameters {
                ThreadCulture = Thread.CurrentThread.CurrentCulture,
                ThreadUICulture = Thread.CurrentThread.CurrentUICulture
            };

            var threadedDialog = new UXConfiguratorThreadedDialog(
                DoAcceptAndCopyInBackground,
                parameters,
                CurrentStyles,
                DecGraphicResources.Strings.ThreadedDialogCopyingUnitCaption,
                DecGraphicResources.Strings.ThreadedDialogCopyingUnitText);

            threadedDialog.Owner = ParentForm;
            // ShowDialog is modal, so the code below runs only after the copy work has ended.
            threadedDialog.ShowDialog();

            // On a worker error the error is displayed and the session is cancelled through
            // butCancel_Click. No next unit is loaded.
            if (threadedDialog.Error != null) {
                ParentForm.DisplayErrorHandlerForm(threadedDialog.Error);
                butCancel_Click(null, null);
                return;
            }

            if (UnitIsCompleteDisplayControl != null) {
                UnitIsCompleteDisplayControl.Visibility = Visibility.Collapsed;
            }
            IsUnitComplete = false;

            NomenclatureSection = null;
            _nomenclatureWindowGroup = null;
            AssessmentWindowGroup = null;
            scrollViewerAccordion.ScrollToTop();

            var acceptAndCopyFinishResults = (AcceptAndCopyBackgroundResults)threadedDialog.Result;

            var cloneWasBooked = false;
            var specialOrderStatus = ZALDETIA.CommonLibrary.Quotation.SpecialOrderStatus.undefined;

            // The helper derives the top info text and the booked and special-order states from
            // the cloned line. The text is replaced only when the helper returns non-blank text.
            var tbTopInfoText = ConfigurationSessionHelper.SetNextLIM(
                acceptAndCopyFinishResults.NextLIM,
                true,
                out cloneWasBooked,
                out specialOrderStatus,
                SubconfiguratorContextInformation != null,
                m_strTopInfo);
            if (!string.IsNullOrWhiteSpace(tbTopInfoText)) {
                tbTopInfo.Text = tbTopInfoText;
            }
            WasBooked = cloneWasBooked;
            SpecialOrderStatus = specialOrderStatus;
            NextLIM = acceptAndCopyFinishResults.NextLIM;

            // The assessment is initialized before SetWindowGroup loads the cloned window group.
            // The brand is switched when the clone's data access uses a different brand.
            InitializeAssessment();
            SetWindowGroup(acceptAndCopyFinishResults.NextWindowGroup, false);
            if (CurrentConfigurationBrandID != WindowGroup.DataAccess.CurrentBrandID) {
                SetCurrentConfigurationBrandID(WindowGroup.DataAccess.CurrentBrandID);
            }
            SetInDECMode(false);
        }

        /// <summary>
        /// Written as a DoWork handler. It applies the passed culture when present, finishes the
        /// current unit as FinishAndCopy, and returns the cloned line and window group in e.Result.
        /// </summary>
        private void DoAcceptAndCopyInBackground(object sender, DoWorkEventArgs e) {
            if (e.Argument != null) {
                ConfigurationSessionHelper.SetWorkerThreadCultureInfo(
                    e.Argument as ZALDETIA.CommonLibrary.ThreadCultureParameters);
            }

            PerformUnitFinish(FinishTypes.FinishAndCopy);

            // Set after the finish so that only the copy's later finish calls ResetPOID.
            IsAcceptAndCopyLine = true;
            var lineItemMaster = Configuration.OutputLineItemMasters[
                Configuration.OutputLineItemMasters.Count - 1];

            // The clone takes a new base number from the helper. Copy-reset fields and overridden
            // dealer and customer pricing are then removed, so the copy does not keep them.
            var acceptAndCopyFinishResults = new AcceptAndCopyBackgroundResults
            {
                NextLIM = lineItemMaster
                              .SmartClone(ConfigurationSessionHelper.GetBaseNumberForNewLine(Configuration))
            };
            acceptAndCopyFinishResults.NextLIM.ResetFieldsForCopy(true, false, false, true, true);
            acceptAndCopyFinishResults.NextLIM.RemoveOverriddenDealerPricing();
            acceptAndCopyFinishResults.NextLIM.RemoveOverriddenCustomerPricing();

            string productTreeErrorMessage = null;
            acceptAndCopyFinishResults.NextWindowGroup =
                ConfigurationSessionHelper.ConvertExistingLIMToWG(Configuration,
                    acceptAndCopyFinishResults.NextLIM,
                    true, // Don't clone - it was created as a clone of the line item master being duplicated
                    out productTreeErrorMessage);
            // A product tree error is shown, but the results are still returned.
            if (!string.IsNullOrWhiteSpace(productTreeErrorMessage)) {
                MessageBox.Show(productTreeErrorMessage);
            }
            e.Result = acceptAndCopyFinishResults;

            // The copy is always finished later as a new quote line, whatever the context of the
            // original was.
            Context = ConfigurationSessionContexts.Quote;
        }

        /// <summary>
        /// FormIsFinished blocks a second finish once one has succeeded. Any exception is shown,
        /// and the finished time is set to DateTime.MinValue.
        /// </summary>
        private void butFinish_Click(object sender, RoutedEventArgs e) {
            if (FormIsFinished) {
                return;
            }

            try {
                RevertControlClickMode();
                HandleSaveTextEntryWhenTryPerformAction(null);
                if (!PassesFinishValidationChecks(FinishTypes.FinishAndProcess)) {
                    return;
                }

                PerformUnitFinish(FinishTypes.FinishAndProcess);
                // The flags are set before CloseConfigurator, and the finished time and brand are
                // recorded after it.
                FormIsFinished = true;
                FormWasAccepted = true;
                CloseConfigurator();
                Configuration.ConfigurationSessionPerformanceInfo.ConfigurationFinishedTime = DateTime.Now;
                Configuration.ConfigurationSessionPerformanceInfo.BrandID = WindowGroup.DataAccess.CurrentBrandID;
            }
            catch (Exception err) {
                Configuration.ConfigurationSessionPerformanceInfo.ConfigurationFinishedTime = DateTime.MinValue;
                ParentForm.DisplayErrorHandlerForm(err);
            }
        }

        /// <summary>
        /// Moves focus to the quick code box when it is shown. A timed record from launch to now is
        /// written only when recording is allowed, a launch time exists and no change-product
        /// workflow is active. ForEdit chooses the operation type.
        /// </summary>
        public void HandleFirstLoad() {
            if (gridQuickCode.Visibility == Visibility.Visible) {
                Keyboard.Focus(cboQuickCode);
            }

            if (CanRecordPerformanceData &&
                Configuration.ConfigurationSessionPerformanceInfo.ConfiguratorLaunchedTime !=
                DateTime.MinValue && Configuration.ChangeProductOriginalWindowGroup == null) {
                if (!ForEdit) {
                    ZALDETIA.CommonLibrary.PerformanceData.AddPerformanceDataStatic
                      .AddPerformanceDataObject
                      .InsertConfiguratorPerformanceRecordTimed(
                        Configuration.ConfigurationSessionPerformanceInfo.ConfiguratorLaunchedTime,
                        DateTime.Now,
                        ZALDETIA.CommonLibrary.PerformanceData.TimedInfoOperation.HandleFirstLoad,
                        true,
                        ZALDETIA.CommonLibrary.ConfiguratorTypes.WindowAndDoor,
                        string.Empty,
                        Configuration.ConfiguratorAppObject.ConfiguratorSessionID,
                        true,
                        WindowGroup.DataAccess.CurrentBrandID);
                }
                else {
                    ZALDETIA.CommonLibrary.PerformanceData.AddPerformanceDataStatic
                      .AddPerformanceDataObject
                      .InsertConfiguratorPerformanceRecordTimed(
                        Configuration.ConfigurationSessionPerformanceInfo.ConfiguratorLaunchedTime,
                        DateTime.Now,
                        ZALDETIA.CommonLibrary.PerformanceData.TimedInfoOperation.FirstLoadForEdit,
                        true,
                        ZALDETIA.CommonLibrary.ConfiguratorTypes.WindowAndDoor,
                        string.Empty,
                        Configuration.ConfiguratorAppObject.ConfiguratorSessionID,
                        true,
                        WindowGroup.DataAccess.CurrentBrandID);
                }
            }
        }

        /// <summary>
        /// CancelAsync only requests cancellation of the busy workers; it does not wait for them.
        /// Preferences from the drawing and the tabs are saved before quick code events are
        /// unwired.
        /// </summary>
        public void HandleWindowClosing() {
            if (m_oProductMatchPricingWorker != null && m_oProductMatchPricingWorker.IsBusy) {
                m_oProductMatchPricingWorker.CancelAsync();
            }

            if (m_oImageLoadingBackgroundWorker != null && m_oImageLoadingBackgroundWorker.IsBusy) {
                m_oImageLoadingBackgroundWorker.CancelAsync();
            }

            AbortCustomerPricing();
            AbortAnswerPredictions();

            //save the drawingControl's layout preferences
            if (brdUnitDrawing.Visibility == Visibility.Visible) {
                SaveLayoutPreferencesToConfiguratorPreferencesObject();
            }

            if (TabsAndMessagesControl != null) {
                TabsAndMessagesControl.UpdateConfiguratorPreferences();
            }

            UnwireQuickCodeUILogic();
        }

        /// <summary>
        /// Detaches this control's handlers, then lets QuickCodeUILogic unwire its own events.
        /// </summary>
        private void UnwireQuickCodeUILogic() {
            if (QuickCodeUILogic != null) {
                // Quick Code Wire Up Logic.
                QuickCodeUILogic.QuickCodePreviewControlLoaded -= QuickCodeUILogic_QuickCodePreviewControlLoaded;
                QuickCodeUILogic.QuickCodeSelected -= PerformQuickCode;
                QuickCodeUILogic.UnwireEvents();
            }
        }

        /// <summary>
        /// Releases the drawing container, the tabs control and the static images, each only when
        /// present.
        /// </summary>
        public void Destroy() {
            if (ctrlDrawingContainer != null) {
                ctrlDrawingContainer.Dispose();
            }

            if (TabsAndMessagesControl != null) {
                TabsAndMessagesControl.Destroy();
            }

            if (m_oStaticImages != null) {
                m_oStaticImages.Dispose();
            }
        }

        /// <summary>
        /// MouseLeave handlers are detached before the children are cleared. The foreach casts in
        /// the wrap and stack panels require every child to be of that type, otherwise
        /// InvalidCastException is thrown. The dimension grid uses OfType to skip other children.
        /// </summary>
        public void HandleWindowClosed() {
            RemoveAllSections(false);

            if (wrapPanelItems.Children != null) {
                foreach (BaseAnswerControlWPF oAnswerControl in wrapPanelItems.Children) {
                    oAnswerControl.MouseLeave -= oAnswerControl_MouseLeave;
                }
                wrapPanelItems.Children.Clear();
            }

            if (stackPanelItems.Children != null) {
                if (m_oProductMatchPricingWorker != null && m_oProductMatchPricingWorker.IsBusy) {
                    m_oProductMatchPricingWorker.CancelAsync();
                }

                foreach (AdvancedAnswerControlWPF oAnswerControl in stackPanelItems.Children) {
                    oAnswerControl.MouseLeave -= oAnswerControl_MouseLeave;
                }
                stackPanelItems.Children.Clear();
            }

            if (gridDimensionAnswers.Children != null) {
                foreach (var control in gridDimensionAnswers.Children.OfType<BaseAnswerControlWPF>()) {
                    control.MouseLeave -= oAnswerControl_MouseLeave;
                }
                gridDimensionAnswers.Children.Clear();
            }

            PartsSelectionControl = null;
        }

        /// <summary>
        /// Runs on the UI thread through Dispatcher.Invoke. A programming-point override is used
        /// first when it claims the form. Otherwise the standard form uses the app config of the
        /// line's own brand from AllDataAccess, and the form is disposed after its modal display.
        /// </summary>
        private void ShowSpecialOrderForm(ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster lineItemMaster) {
            Dispatcher.Invoke(() => {
                // first see if the programming point handled this separately
                WeltaRia.ProgrammingPoints.SpecialOrderFormOverrideParameters parameters =
                    new WeltaRia.ProgrammingPoints.SpecialOrderFormOverrideParameters(
                        lineItemMaster,
                        WindowGroup.ParadigmPlusAppConfig.AllowCustomSpecialOrderDrawings,
                        WindowGroup.ParadigmPlusAppConfig.SetSpecialOrderCommentsOnLineItemChildLines,
                        Configuration.CenterpointApplicationObject,
                        Configuration.Quote,
                        Configuration.CenterpointAppConfig);
                if (Configuration.ProgrammingPoints.UseSpecialOrderFormOverride(parameters)) {
                    Configuration.ProgrammingPoints.SpecialOrderFormOverride(parameters);
                }
                else {
                    var oApp =
                        Configuration.AllDataAccess.All[lineItemMaster.BrandID].ParadigmPlusAppConfig;
                    using (var specialOrderForm =
                        new FormSpecialOrder(Configuration.FormIcon,
                            lineItemMaster,
                            oApp.AllowCustomSpecialOrderDrawings,
                            oApp.SetSpecialOrderCommentsOnLineItemChildLines)) {
                        specialOrderForm.Initialize();
                        specialOrderForm.ShowInTaskbar = false;
                        specialOrderForm.ShowDialog();
                    }
                }
            });
        }

        /// <summary>
        /// Does nothing when no warranty display callback is configured. Otherwise the callback
        /// runs on the UI thread.
        /// </summary>
        private void DisplayWarrantyInfo(ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster lim) {
            if (Configuration.DisplayWarrantyInfo == null) {
                return;
            }

            Dispatcher.Invoke(() => Configuration.DisplayWarrantyInfo(lim));
        }

        /// <summary>
        /// Builds the convertor used by PerformUnitFinish from the no-client stock units and the
        /// configurator app object.
        /// </summary>
        private WeltaRia.BusinessLogic.Convertor GetConvertor() {
            return new WeltaRia.BusinessLogic.Convertor(
                            Configuration.NoClientStockUnits,
              Configuration.ConfiguratorAppObject,
              true);
        }
        private void mnuFlatBOM_Click(object sender, RoutedEventArgs e) {
            DisplayFlatBOM();
        }

        /// <summary>
        /// The wait cursor is restored before the modal viewer opens, so the BOM text is computed
        /// under the wait cursor but the viewer is not.
        /// </summary>
        private void DisplayFlatBOM() {
            RevertControlClickMode();
            var originalCursor = Mouse.OverrideCursor;
            Mouse.OverrideCursor = Cursors.Wait;
            string strBomText;
            try {
                strBomText = BusinessLogicDEC.GetBOM(WindowGroup);
            }
            finally {
                Mouse.OverrideCursor = originalCursor;
            }
            var viewBomForm = new WeltaRia.DEC.ViewBom(
                strBomText,
                DecGraphicResources.Strings.ViewFlatBOMCaption);
            viewBomForm.ShowInTaskbar = false;
            viewBomForm.ShowDialog();
        }

        private void mnuMultiLevelBOMText_Click(object sender, RoutedEventArgs e) {
            DisplayMultiLevelBOMText();
        }

        /// <summary>
        /// Same pattern as DisplayFlatBOM, using the multi-level BOM text and its own caption.
        /// </summary>
        private void DisplayMultiLevelBOMText() {
            RevertControlClickMode();
            var originalCursor = Mouse.OverrideCursor;
            Mouse.OverrideCursor = Cursors.Wait;
            string bomText;
            try {
                bomText = BusinessLogicDEC.GetMultiLevelBOM(WindowGroup);
            }
            finally {
                Mouse.OverrideCursor = originalCursor;
            }
            var viewBomForm = new WeltaRia.DEC.ViewBom(
                bomText,
                DecGraphicResources.Strings.ViewBOMTextCaption);
            viewBomForm.ShowInTaskbar = false;
            viewBomForm.ShowDialog();
        }

        /// <summary>
        /// Passed as a callback to the DECFormShared viewers. The previous cursor is handed back as
        /// an object and later given to RestoreMouseCursor.
        /// </summary>
        private void SetMouseCursorToWait(out object MouseCursor) {
            MouseCursor = Mouse.OverrideCursor;
            Mouse.OverrideCursor = Cursors.Wait;
        }

        /// <summary>
        /// Casts the saved object back to Cursor. A null saved value clears the override.
        /// </summary>
        private void RestoreMouseCursor(object MouseCursor) {
            Mouse.OverrideCursor = (Cursor)MouseCursor;
        }

        private void mnuMultiLevelBOMForm_Click(object sender, RoutedEventArgs e) {
            RevertControlClickMode();
            WeltaRia.DEC.DECFormShared.DisplayMultiLevelBOMViewer(
              WindowGroup,
              Configuration.ConfiguratorAppConfig,
              Configuration.ConfiguratorAppObject,
              true,
              SetMouseCursorToWait,
              RestoreMouseCursor);
        }

        /// <summary>
        /// Uses the WinForms save dialog. OpenFile creates the chosen file, and closing the writer
        /// flushes the multi-level BOM XML to it.
        /// </summary>
        private void mnuMultiLevelBOMXML_Click(object sender, RoutedEventArgs e) {
            RevertControlClickMode();
            System.Windows.Forms.SaveFileDialog saveBOMDialog = new System.Windows.Forms.SaveFileDialog();

            saveBOMDialog.InitialDirectory = ".";
            saveBOMDialog.Filter = "All files (*.*)|*.*";
            saveBOMDialog.FilterIndex = 0;
            saveBOMDialog.OverwritePrompt = true;
            saveBOMDialog.RestoreDirectory = true;

            if (saveBOMDialog.ShowDialog() == System.Windows.Forms.DialogResult.OK) {
                Stream fileStream = null;
                if ((fileStream = saveBOMDialog.OpenFile()) != null) {
                    StreamWriter streamWriter = new StreamWriter(fileStream);
                    streamWriter.Write(BusinessLogicDEC.GetMultiBOMXML(WindowGroup));
                    streamWriter.Close();
                    fileStream.Close();
                }
            }
        }

        private void mnuPricingViewPrice_Click(object sender, RoutedEventArgs e) {
            DisplayPriceForm();
        }

        private void DisplayPriceForm() {
            RevertControlClickMode();
            WeltaRia.DEC.DECFormShared.DisplayViewPricingForm(
              WindowGroup,
              Configuration.ConfiguratorAppConfig,
              Configuration.ConfiguratorAppObject,
              true,
              SetMouseCursorToWait,
              RestoreMouseCursor);
        }

        /// <summary>
        /// GetDPValues fills the U-factor and then the DAE value through ref; both start at 0. They
        /// are shown as "U/DAE", for example 0.3 and 25 give "0.3/25".
        /// </summary>
        private void mnuDPRating_Click(object sender, RoutedEventArgs e) {
            RevertControlClickMode();
            var dRtgDAE = 0f;
            var dRtgUFactor = 0f;
            BusinessLogicDEC.GetDPValues(WindowGroup, ref dRtgUFactor, ref dRtgDAE);
            MessageBox.Show(ParentForm, dRtgUFactor + "/" + dRtgDAE);
        }

        private void mnuWindowGroupInformation_Click(object sender, RoutedEventArgs e) {
            DisplayWindowGroupInformation();
        }

        #endregion Event Handlers

    }
}
