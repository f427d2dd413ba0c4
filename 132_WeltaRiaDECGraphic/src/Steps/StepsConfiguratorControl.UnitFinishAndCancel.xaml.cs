/*
 * Ends a configuration session in the steps configurator. It handles cancelling, turning a
 * finished unit into a line item master, resetting per-line state for the next line and validating
 * before a finish, and it builds the additional-options button and its context menu. Cancel
 * decides an accepted or rejected result from whether the control runs as a subconfigurator,
 * inside a sunroom configurator or on its own, then records timing data and closes the host after
 * detaching drawing handlers. PerformUnitFinish converts the window group, appends the result to
 * the session's output list, and then runs filtering, preference and metric updates in that order.
 * ResetForNextLine clears per-line fields so the same control can configure another line, and
 * PassesFinishValidationChecks returns false to stop a finish.
 */
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.PerformanceData;
using ZALDETIA.CommonLibrary.Quotation;
using DorroTo.RenderControl;
using WeltaRia.BusinessLogic;
using WeltaRia.DEC;
using WeltaRia.DECGraphic.DecGraphicResources;
using WeltaRia.DECGraphic.Steps.Questions;
using WeltaRia.Data;
using WeltaRia.ProgrammingPoints;
using ZALDETIA.User;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Diagnostics;
using System.Runtime.CompilerServices;
using System.Text;
using System.Windows;
using System.Windows.Automation;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Markup;
using Threading = System.Threading;

namespace WeltaRia.DECGraphic.Steps
{
    public partial class StepsConfiguratorControl :
      System.Windows.Controls.UserControl,
      IDisposable,
      System.Windows.Markup.IComponentConnector
    {
        private void butCancel_Click(object sender, System.Windows.RoutedEventArgs e)
        {
            // A repeated cancel does nothing once FormIsFinished has been set, for example by an
            // earlier cancel when the brand config turns off the unsaved-changes prompt.
            if (this.FormIsFinished)
                return;
            // The result has three states: true for a subconfigurator cancel, false for a
            // standalone cancel, and no value when the click is handed to the finish handler.
            bool? nullable = new bool?();
            if (this.SubconfiguratorContextInformation != null)
            {
                // A side-by-side stack that created a new windowset is undone through the business
                // logic before the subconfigurator reports back.
                if (this._sideBySideParams != null && this._sideBySideParams.NewWindowset != null)
                    AddFormBusinessLogic.PerformUserCanceledSideBySideStack(this._sideBySideParams);
                // FormWasAccepted ends up true for a subconfigurator cancel, not false.
                nullable = new bool?(true);
            }
            else if (((IDataAccess)this._configInfo.MainDataAccess).InSunRoomConfigurator)
                this.butFinish_Click((object)null, (System.Windows.RoutedEventArgs)null);
            else
                nullable = new bool?(false);
            // Only the sunroom path leaves the result empty. The finish handler has already run
            // there, so the cancel bookkeeping, timing records and close below are skipped.
            if (!nullable.HasValue)
                return;
            // FormIsFinished is set only when the window group and its config exist and the config
            // says not to prompt about unsaved changes. Otherwise it is left as it was.
            if (this.WindowGroup != null && this.WindowGroup.ParadigmPlusAppConfig != null && !this.WindowGroup.ParadigmPlusAppConfig.PromptUserAboutUnsavedChangesWhenCancellingConfiguration)
                this.FormIsFinished = true;
            this.FormWasAccepted = nullable;
            if (this.CanRecordPerformanceData)
            {
                DateTime now = DateTime.Now;
                // DateTime.MinValue marks a session with no recorded start time, so no timed
                // record is written for it. Both records below share the same start and end times.
                if (this.ConfigurationStartTime != DateTime.MinValue)
                {
                    AddPerformanceDataStatic.AddPerformanceDataObject.InsertConfiguratorPerformanceRecordTimed(this.ConfigurationStartTime, now, TimedInfoOperation.Configurator, true, ConfiguratorTypes.WindowAndDoor, Windowset.GetIdentifierForWindowSetList(this.WindowGroup.WindowSets), this._configInfo.ConfiguratorAppObject.ConfiguratorSessionID, true, new int?(this.WindowGroup.DataAccess.CurrentBrandID));
                    // An edit-quote session gets a second record under the edit-line operation in
                    // addition to the general configurator record.
                    if (this.Context == ConfigurationSessionContexts.EditQuote)
                        AddPerformanceDataStatic.AddPerformanceDataObject.InsertConfiguratorPerformanceRecordTimed(this.ConfigurationStartTime, now, TimedInfoOperation.ConfiguratorEditLine, true, ConfiguratorTypes.WindowAndDoor, Windowset.GetIdentifierForWindowSetList(this.WindowGroup.WindowSets), this._configInfo.ConfiguratorAppObject.ConfiguratorSessionID, true, new int?(this.WindowGroup.DataAccess.CurrentBrandID));
                }
            }
            this.CloseConfigurator();
        }
        private void butFinishAndNew_Click(object sender, System.Windows.RoutedEventArgs e)
        {
            // The previous override cursor is saved and put back in finally, so it is restored
            // even if the finish throws.
            Cursor overrideCursor = Mouse.OverrideCursor;
            Mouse.OverrideCursor = Cursors.Wait;
            try
            {
                this.DoFinishAndNewOrNext(FinishTypes.FinishAndNew);
            }
            finally
            {
                Mouse.OverrideCursor = overrideCursor;
            }
        }
        /// <summary>
        /// Lets an access key through only when Alt is held, or when the event is already handled
        /// or scoped and has a target. Otherwise it clears the target and marks the event handled,
        /// so no element reacts. Example: pressing F with no Alt, Handled false and Scope null
        /// means the first test is false and Alt is not down, so Target becomes null and Handled
        /// becomes true.
        /// </summary>
        private void RequireAltKey(object sender, System.Windows.Input.AccessKeyPressedEventArgs e)
        {
            if ((e.Handled || e.Scope != null) && e.Target != null || (System.Windows.Input.Keyboard.IsKeyDown(System.Windows.Input.Key.LeftAlt) || System.Windows.Input.Keyboard.IsKeyDown(System.Windows.Input.Key.RightAlt)))
                return;
            e.Target = (UIElement)null;
            e.Handled = true;
        }
        private void tbTopInfo_ToolTipOpening(object sender, ToolTipEventArgs e) => ZALDETIA.CommonLibrary.UIHelper.TextBlock_ToolTipOpening(this.tbTopInfo, e);

        /// <summary>
        /// Detaches the four drawing-container handlers before closing, so the container stops
        /// calling into this control and _configInfo. A subconfigurator asks its parent window to
        /// close only the unit configurator instead of closing the whole window.
        /// </summary>
        private void CloseConfigurator()
        {
            this.ctrlDrawingContainer.BeforeDXFGeneration -= new RenderControl.DXFGenerationHandler(this._configInfo.DrawingRenderControl_BeforeDXFGeneration);
            this.ctrlDrawingContainer.AfterDXFGeneration -= new RenderControl.DXFGenerationHandler(this._configInfo.DrawingRenderControl_AfterDXFGeneration);
            this.ctrlDrawingContainer.ViewLargeImage -= new DrawingContainer.ViewLargeImageHandler(this.ctrlDrawingContainer_ViewLargeImage);
            this.ctrlDrawingContainer.BeforeSelectedOrUnselectedImage -= new RenderControl.BeforeSelectedOrUnselectedImageHandler(this.CtrlDrawingContainer_BeforeSelectedOrUnselectedImage);
            if (this.IsSubconfigurator)
            {
                this.ParentWindow.CloseUnitConfigurator();
            }
            else
            {
                this.ParentWindow.Close();
            }
        }
        /// <summary>
        /// Clears per-line state after a finish. FinishAndCopy keeps the initial product list
        /// selections and the completed initial configuration method, and every other finish type
        /// clears them. CancelModifications keeps the current Context, while every other finish
        /// type switches to NewLine.
        /// </summary>
        private void ResetForNextLine(FinishTypes finishType)
        {
            if (finishType != FinishTypes.FinishAndCopy)
            {
                _configInfo.InitialProductListSelections = (ProductListSelections)null;
                CompletedInitialConfigurationMethod = InitialConfigurationMethods.Unknown;
            }
            // PerformUnitFinish reads this flag to reset the POID on a line that was started from
            // a copy.
            IsAcceptAndCopyLine = finishType == FinishTypes.FinishAndCopy;
            _productSelectionIsForChangeWorkflow = false;
            ChangeWorkflowProductTree = null;
            _assessmentWindowGroup = null;
            _questionBeingAnswered = null;
            _questionThatTriggeredConflictNotifications = null;
            QuestionLimitationList.Clear();
            ConflictNotificationMessages.Clear();
            LimitationMessages.Clear();
            AllMessages.Clear();
            _mullVisualIndicators = null;
            _windowVisualIndicators = null;
            _windowsetVisualIndicators = null;
            // A new list replaces the old one instead of clearing it, so anything still holding
            // the old list keeps its entries.
            SelectableUnits = new List<SelectableUnitInformation>();
            if (finishType != FinishTypes.CancelModifications)
                Context = ConfigurationSessionContexts.NewLine;
            IsUnitComplete = false;
        }
        /// <summary>
        /// Turns the configured window group into a line item master, appends it to
        /// OutputLineItemMasters, and then updates filtering, preferences and metrics. Only the
        /// NewLine, EditQuote, AddOrderOptions and EditOrderOptions contexts are supported; any
        /// other context throws.
        /// </summary>
        private void PerformUnitFinish(FinishTypes finishType)
        {
            _originalEditWindowGroup = null;
            // With change tracking on, a save-project finish only processes the pending tracking.
            // Every other finish type cancels the configurator workflow, processes the
            // product-changed workflow and then restarts product-changed tracking for the next
            // line.
            if (_configInfo.UserConfigurationChanges != null)
            {
                if (finishType == FinishTypes.FinishAndSaveProject)
                {
                    this._configInfo.UserConfigurationChanges.FinishAndProcessTracking();
                }
                else
                {
                    this._configInfo.UserConfigurationChanges.CancelTracking(UserConfigurationChangeWorkflows.Configurator);
                    this._configInfo.UserConfigurationChanges.FinishAndProcessTracking(UserConfigurationChangeWorkflows.ProductChanged);
                    this._configInfo.UserConfigurationChanges.StartTracking(UserConfigurationChangeWorkflows.ProductChanged);
                }
            }
            BusinessLogicDEC.ClearSoftStops(this.WindowGroup);
            clsLineItemMaster lineItemMaster;
            if (this.Context == ConfigurationSessionContexts.NewLine)
            {
                Convertor convertor = this.GetConvertor();
                lineItemMaster = convertor.ConvertWGToLIMForNewLine(this.NextLIM, this.WindowGroup, ConfigurationStatus.CompletedNormally, this._configInfo.CenterpointAppConfig, this._configInfo.IsDealerQuoteLine, this._configInfo.KeepOverrideDealerPricing, this._configInfo.KeepOverrideCustomerPricing, this._configInfo.VersionInfo, new Action<clsLineItemMaster>(this.ShowSpecialOrderForm), DecGraphicResources.Strings.SpecialDescription, this._configInfo.NextMinorLineNumber, this.CompletedInitialConfigurationMethod, true);
                // The converted master takes its ID from NextLIM, so the finished line keeps the
                // ID of the line object it was configured against.
                lineItemMaster.LineItemMasterID = this.NextLIM.LineItemMasterID;
                convertor.SaveAssessmentToConfiguredLine(lineItemMaster, this._assessmentWindowGroup, this._configInfo.VersionInfo, this.WindowGroup, this._configInfo.UpdateAssessmentBasedOnConfiguration);
                convertor.SaveTouchQuoteGridToConfiguredLine(lineItemMaster, this.WindowGroup, this.NumericDisplayParameters);
                // The preference-use counters are copied only on new lines. Both counters are
                // zeroed after either branch, so the next line counts from zero.
                lineItemMaster.GrillePrefsUsed = this._grillePreferencesUsed;
                lineItemMaster.WindowPrefsUsed = this._windowPreferencesUsed;
            }
            else if (this.Context == ConfigurationSessionContexts.EditQuote || this.Context == ConfigurationSessionContexts.AddOrderOptions || this.Context == ConfigurationSessionContexts.EditOrderOptions)
            {
                Convertor convertor = this.GetConvertor();
                // Unlike the new-line path, the edit path passes DisplayWarrantyInfo as a callback
                // and copies the group's special-order approval flag to the session. It does not
                // copy the preference counters.
                lineItemMaster = convertor.ConvertWGToLIMForEditLine(this.NextLIM, this.WindowGroup, ConfigurationStatus.CompletedNormally, this._configInfo.CenterpointAppConfig, this._configInfo.KeepOverrideDealerPricing, this._configInfo.KeepOverrideCustomerPricing, this._configInfo.VersionInfo, new Action<clsLineItemMaster>(this.ShowSpecialOrderForm), DecGraphicResources.Strings.SpecialDescription, this._configInfo.NextMinorLineNumber, this.CompletedInitialConfigurationMethod, new Action<clsLineItemMaster>(this.DisplayWarrantyInfo));
                convertor.SaveAssessmentToConfiguredLine(lineItemMaster, this._assessmentWindowGroup, this._configInfo.VersionInfo, this.WindowGroup, this._configInfo.UpdateAssessmentBasedOnConfiguration);
                convertor.SaveTouchQuoteGridToConfiguredLine(lineItemMaster, this.WindowGroup, this.NumericDisplayParameters);
                this._configInfo.ForceQuoteSpecialOrderApproval = this.WindowGroup.ForceQuoteSpecialOrderApproval;
            }
            else
                throw new NotImplementedException("Attempting to finish a configuration under context " + this.Context.ToString() + ".");
            _grillePreferencesUsed = 0;
            _windowPreferencesUsed = 0;
            // IsAcceptAndCopyLine is set by ResetForNextLine for FinishAndCopy, so a line started
            // from a copy drops its POID.
            if (IsAcceptAndCopyLine)
                lineItemMaster.ResetPOID();
            // The next minor line number is advanced from this line before the line is added to
            // OutputLineItemMasters.
            ConfigurationSessionHelper.UpdateNextMinorLineNumber((ConfigurationSessionParameters)_configInfo, lineItemMaster);
            _configInfo.OutputLineItemMasters.Add((object)lineItemMaster);
            // Metrics run last because, for finishes other than save-project,
            // PerformUnitFinishMetrics replaces the session ID and restarts ConfigurationStartTime
            // after reporting the old values.
            PerformUnitFinishFilteringUpdates(lineItemMaster);
            PerformUnitFinishPreferenceUpdates(finishType);
            PerformUnitFinishMetrics(finishType);
        }
        /// <summary>
        /// Adds the keystroke counts of the question controls currently in stackPanelQuestions to
        /// running totals. Only multichoice controls add navigation keystrokes, and children of
        /// other types are ignored. The totals only grow, so a second call adds the same controls'
        /// counts again.
        /// </summary>
        private void UpdateClickMetrics()
        {
            if (stackPanelQuestions.Children == null || stackPanelQuestions.Children.Count <= 0)
                return;
            foreach (UIElement child in stackPanelQuestions.Children)
            {
                if (child is StepsQuestionFreeText)
                {
                    StepsQuestionFreeText stepsQuestionFreeText = (StepsQuestionFreeText)child;
                    _numAnswerKeyStrokes += stepsQuestionFreeText.NumberAnswerKeyStrokes;
                }
                else if (child is StepsQuestionMultichoiceControl)
                {
                    StepsQuestionMultichoiceControl questionMultchoiceControl = (StepsQuestionMultichoiceControl)child;
                    _numAnswerKeyStrokes += questionMultchoiceControl.NumberAnswerKeyStrokes;
                    _numNavKeyStrokes += questionMultchoiceControl.NumberNavKeyStrokes;
                }
                else if (child is StepsQuestionDropDown)
                {
                    StepsQuestionDropDown stepsQuestionDropDown = (StepsQuestionDropDown)child;
                    _numAnswerKeyStrokes += stepsQuestionDropDown.NumberAnswerKeyStrokes;
                }
                else if (child is StepsQuestionRadioButtons)
                {
                    StepsQuestionRadioButtons stepsQuestionRadioButtons = (StepsQuestionRadioButtons)child;
                    _numAnswerKeyStrokes += stepsQuestionRadioButtons.NumberAnswerKeyStrokes;
                }
            }
        }

        /// <summary>
        /// Does nothing unless performance data can be recorded. The answer-click count, a literal
        /// zero, and both keystroke totals go to the shared helper. The helper may update
        /// _useMyFavoriteToConfigureLine by ref, while the other three ref flags are locals that
        /// are dropped afterwards.
        /// </summary>
        private void PerformUnitFinishMetrics(FinishTypes finishType)
        {
            if (!this.CanRecordPerformanceData)
                return;
            this.UpdateClickMetrics();
            bool useLastUsedProduct = false;
            bool useQuoteWindowPref = false;
            bool useOrderWindowPref = false;
            ConfigurationSessionHelper.PerformUnitFinishMetrics(finishType, this.WindowGroup, this.ConfigurationStartTime, this.Context, (ConfigurationSessionParameters)this._configInfo, this._numAnswerClicks, 0, this._numAnswerKeyStrokes, this._numNavKeyStrokes, this.CompletedInitialConfigurationMethod, ref this._useMyFavoriteToConfigureLine, ref useLastUsedProduct, ref useQuoteWindowPref, ref useOrderWindowPref);
            if (finishType != FinishTypes.FinishAndSaveProject)
            {
                // The same new Guid is written to both the app object and the session performance
                // info, so later records for the next line share one session ID.
                this._configInfo.ConfiguratorAppObject.ConfiguratorSessionID = this._configInfo.ConfigurationSessionPerformanceInfo.ConfigurationSessionID = Guid.NewGuid();
                this.ConfigurationStartTime = DateTime.Now;
            }
        }

        private void PerformUnitFinishPreferenceUpdates(FinishTypes finishType)
        {
            // Quote preferences are made available only for edit-quote finishes that are not
            // save-project.
            if (finishType != FinishTypes.FinishAndSaveProject && this.Context == ConfigurationSessionContexts.EditQuote)
                this.MakeQuotePreferencesAvailable();
            bool processedAnyPreferenceChanges = false;
            this._configInfo.ConfiguratorAppObject.UpdateConfigurationPreferences |= processedAnyPreferenceChanges;
            if (!processedAnyPreferenceChanges)
                return;
            BusinessLogicQandA.SavePreferenceChanges(this.WindowGroup, this._configInfo.ConfiguratorAppObject, this._configInfo.PreferenceGroupsConfiguration, this._configInfo.PreferenceGroupsConfigurationXML);
            this.ComputePreferenceLookupDictionaries();
        }
        private void MakeQuotePreferencesAvailable()
        {
            // The flag is set before the helper call, so the helper runs at most once per control,
            // even if that first call throws.
            if (this.m_bDataAccessHasPreferences)
                return;
            this.m_bDataAccessHasPreferences = true;
            ConfigurationSessionHelper.MakeQuotePreferencesAvailable((ConfigurationSessionParameters)this._configInfo);
        }

        private void PerformUnitFinishFilteringUpdates(clsLineItemMaster completedLIM)
        {
            bool allLinesChanged = false;
            // If the helper reports that all lines changed, FullProductTree is set to null.
            ConfigurationSessionHelper.PerformUnitFinishFilteringUpdates((ConfigurationSessionParameters)this._configInfo, completedLIM, out allLinesChanged);
            if (!allLinesChanged)
                return;
            this.FullProductTree = null;
        }
        /// <summary>
        /// The edit-line conversion calls this as a callback. It does nothing when no warranty
        /// display delegate is set. Otherwise it runs the delegate synchronously on this control's
        /// dispatcher, so the caller waits for it to return.
        /// </summary>
        private void DisplayWarrantyInfo(clsLineItemMaster lim)
        {
            if (this._configInfo.DisplayWarrantyInfo == null)
                return;
            this.Dispatcher.Invoke((Action)(() => this._configInfo.DisplayWarrantyInfo(lim)));
        }
        /// <summary>
        /// Both conversions call this callback. On the dispatcher thread it builds override
        /// parameters from the window group's config and lets programming points show their own
        /// form. Otherwise it shows the built-in special order form modally.
        /// </summary>
        private void ShowSpecialOrderForm(clsLineItemMaster lineItemMaster)
        {
            Action action = (Action)(() =>
           {
               WeltaRia.ProgrammingPoints.SpecialOrderFormOverrideParameters overrideParameters = new WeltaRia.ProgrammingPoints.SpecialOrderFormOverrideParameters(lineItemMaster, this.WindowGroup.ParadigmPlusAppConfig.AllowCustomSpecialOrderDrawings, this.WindowGroup.ParadigmPlusAppConfig.SetSpecialOrderCommentsOnLineItemChildLines, this._configInfo.CenterpointApplicationObject, this._configInfo.Quote, this._configInfo.CenterpointAppConfig);
               if (this._configInfo.ProgrammingPoints.UseSpecialOrderFormOverride(overrideParameters))
               {
                   this._configInfo.ProgrammingPoints.SpecialOrderFormOverride(overrideParameters);
               }
               else
               {
                   // The built-in form is configured from the line's own brand, looked up by
                   // BrandID, not from the window group's config used for the override parameters.
                   ParadigmPlusAppConfig appConfig = this._configInfo.AllDataAccess.All[lineItemMaster.BrandID].ParadigmPlusAppConfig;
                   using (FormSpecialOrder formSpecialOrder = new FormSpecialOrder(this._configInfo.FormIcon, lineItemMaster, appConfig.AllowCustomSpecialOrderDrawings, appConfig.SetSpecialOrderCommentsOnLineItemChildLines))
                   {
                       formSpecialOrder.Initialize();
                       formSpecialOrder.ShowInTaskbar = false;
                       formSpecialOrder.ShowDialog();
                   }
               }
           });
            this.Dispatcher.Invoke(action);
        }
        /// <summary>
        /// A new Convertor is made on each call, so both finish branches work with a fresh
        /// instance.
        /// </summary>
        private Convertor GetConvertor() => new Convertor(this._configInfo.NoClientStockUnits, this._configInfo.ConfiguratorAppObject, true);

        /// <summary>
        /// Returns false after showing a message, after the user cancels the limitations dialog, or
        /// when post-processing fails. True lets the finish go ahead. The checks run in order:
        /// custom mull permission, window-set-standard rules, post-process, limitations and hard
        /// stops, and the first failure skips the rest.
        /// </summary>
        private bool PassesFinishValidationChecks(FinishTypes finishType)
        {
            // Finishing while Q&A is shown for selected units is treated as a caller error and
            // throws instead of returning false.
            if (this.DisplayingQandAForSelectedUnits())
                throw new InvalidOperationException();

            // Custom mulled units block the finish unless the user may create them or debug mode
            // is on.
            if (!BusinessLogicDEC.CanCreateCustomMulledUnit(((IAppDataAccess)this._configInfo.MainDataAccess), this._configInfo.User, this._configInfo.Debug) && !this._configInfo.Debug && this.WindowGroup.HasCustomMullUnits())
            {
                System.Windows.MessageBox.Show(Strings.ConfigurationHasCustomMulledUnitsMessage, Strings.ConfigurationHasCustomMulledUnitsCaption);
                return false;
            }
            // For a window set standard, only the first window set is checked. None of its windows
            // may have the status "Custom", and all the standards must share the same wrapping
            // questions.
            if (this._configInfo.AddingWindowSetStandard)
            {
                foreach (AWindow window in (ArrayList)this.WindowGroup.WindowSets[0].Windows)
                {
                    if (window.WhatIsTheStandardStatus() == "Custom")
                    {
                        System.Windows.MessageBox.Show(DecGraphicResources.Strings.AllUnitsInAWindowsetStandardMustBeWindowStandards);
                        return false;
                    }
                }
                if (!BusinessLogicDEC.AllStandardsHaveSameWrapping((IDataAccess)this._configInfo.MainDataAccess, this.WindowGroup))
                {
                    System.Windows.MessageBox.Show(Strings.AllWindowStandardsInAWindowsetStandardMustHaveTheSameWrappingQuestionsDefined);
                    return false;
                }
            }
            // A failed post-process stops the finish here without a message from this method.
            if (!ConfigurationHelper.DoPostProcess(this.WindowGroup, this._configInfo.FormIcon, this._configInfo.ConfiguratorAppConfig.PostProcessAssembly, this._configInfo.ConfiguratorAppConfig.PostProcessClass, this._configInfo.ConfiguratorAppConfig.PostProcessAssemblyLocation))
                return false;
            // flag1 stays true only if every limitation is at the LimitAccepted level after the
            // dialog closes.
            bool flag1 = true;
            ArrayList limitations = this.WindowGroup.CalcAllLimitations(false, true, this.ForEdit);
            bool haveCustomLine = BusinessLogicDEC.HaveCustomLine(this.WindowGroup);
            if (limitations.Count > 0)
            {
                BusinessLogicDEC.CalculateLimitationLocation(limitations, this.WindowGroup, false, ref this._mullVisualIndicators, ref this._windowVisualIndicators, ref this._windowsetVisualIndicators);
                // Special order is offered in the dialog only when the unit config shows it and
                // the limitations form does not hide it. When the checkbox is disabled on orders,
                // it is offered only if there is no quote or the quote has no first order date.
                // Example: disable-on-order set and FirstOrderDate later than MinValue gives
                // false.
                bool enableSpecialOrder = this._configInfo.ConfiguratorAppConfig.ShowSpecialOrderUnit && !this._configInfo.ConfiguratorAppConfig.HideSpecialOrderOnLimitationsForm && (!this._configInfo.ConfiguratorAppConfig.DisableSpecialOrderCheckboxOnOrder || this.WindowGroup.Quote == null || !(this.WindowGroup.Quote.FirstOrderDate > DateTime.MinValue));
                AWindowGroup other = this.WindowGroup;
                QuestionInformation specialOrderQuestion = BusinessLogicQandA.CheckForSpecialOrderQuestion(this._questionSectionInformationListForEndUserDisplay);
                // The current special-order state comes from the special order question's answer
                // when there is one. Otherwise it comes from CustomProcess on the first mull
                // window group.
                bool flag2 = specialOrderQuestion != null ? specialOrderQuestion.IsSpecialOrder.Value : this.WindowGroup.mullWindowGroups[0].CommonDLL.CustomProcess;
                LimitationsForm formLimitations = new LimitationsForm(limitations, ref other, enableSpecialOrder, this._configInfo.User, this.SpecialOrderStatus, flag2, true);
                formLimitations.ShowInTaskbar = false;
                if (formLimitations.ShowDialog() == System.Windows.Forms.DialogResult.Cancel)
                    return false;
                // Changes are applied only when the dialog's choice differs from the current
                // state. Custom process is set, the question's answer becomes Yes or No with its
                // override text cleared, and haveCustomLine is recomputed from the updated group.
                if (enableSpecialOrder && flag2 != formLimitations.SpecialOrderSelected)
                {
                    BusinessLogicDEC.SetCustomProcess(this.WindowGroup, formLimitations.SpecialOrderSelected);
                    if (specialOrderQuestion != null)
                    {
                        specialOrderQuestion.IsSpecialOrder = new bool?(formLimitations.SpecialOrderSelected);
                        specialOrderQuestion.AnswerText = specialOrderQuestion.IsSpecialOrder.Value ? BusinessLogic.Resources.Strings.Yes : BusinessLogic.Resources.Strings.No;
                        specialOrderQuestion.AnswerOverrideDisplayText = string.Empty;
                    }
                    haveCustomLine = BusinessLogicDEC.HaveCustomLine(this.WindowGroup);
                }
                foreach (Limitations limitations1 in limitations)
                {
                    if (limitations1.LimitationLevel != LimitationLevels.LimitAccepted)
                        flag1 = false;
                }
                // With no user, or without the AllowHardLimitations right, any limitation not at
                // LimitAccepted blocks the finish unless the line is custom. Example: one
                // unaccepted limitation and no custom line gives false.
                if (this._configInfo.User == null || !UserSecurityParser.ValidateSecurity(this._configInfo.User.SecurityXML, "AllowHardLimitations"))
                {
                    if (!flag1 && !haveCustomLine)
                        return false;
                }
            }
            // The message starts with a heading line. The builder is passed to CheckForHardStop
            // and shown in full only when a hard stop is reported.
            StringBuilder stringBuilder = new StringBuilder();
            stringBuilder.AppendLine(DecGraphicResources.Strings.HardStopNonSunroomConfigurator);
            bool onlyNotifyForRevisedOrDeleted;
            // Hard stops are checked only for users without the AllowHardLimitations right and
            // only for lines that are not custom.
            if ((this._configInfo.User == null || !this._configInfo.User.ValidateSecurity("AllowHardLimitations")) && !haveCustomLine && BusinessLogicDEC.CheckForHardStop(this.WindowGroup, false, out onlyNotifyForRevisedOrDeleted, stringBuilder))
            {
                ZALDETIABox.Show(stringBuilder.ToString(), Strings.QuestionValidation);
                return false;
            }
            return true;
        }

        /// <summary>
        /// The Handrail context always hides the button. Otherwise it shows in debug mode, when
        /// grille truncation and the more button are both on, when grille copy and mirror is
        /// enabled in a subconfigurator, or unless the user has HideConfiguratorOtherButton.
        /// Failing all of those, the view-data right plus a sizing-calculations or BOM setting can
        /// still show it.
        /// </summary>
        private void ShowOrHideAdditionalButton()
        {
            bool flag = false;
            if (this.Context != ConfigurationSessionContexts.Handrail)
            {
                if (this._configInfo.Debug || this._configInfo.ConfiguratorAppConfig.AllowGrilleBarTruncation && this._configInfo.ConfiguratorAppConfig.ShowMoreButton || this._configInfo.ConfiguratorAppConfig.EnableGrilleCopyMirror && this.SubconfiguratorContextInformation != null || !this._configInfo.User.ValidateSecurity("HideConfiguratorOtherButton"))
                    flag = true;
                if (!flag && !this._configInfo.User.ValidateSecurity("HideConfiguratorViewDataButton") && (this._configInfo.ConfiguratorAppConfig.ViewSizingCalculations || this._configInfo.ConfiguratorAppConfig.ViewBOM))
                    flag = true;
            }
            this.butAdditional.Visibility = flag ? Visibility.Visible : Visibility.Collapsed;
            this.butAdditional.ToolTip = (object)DecGraphicResources.Strings.AdditionalTooltip;
        }
        private void butAdditional_Click(object sender, RoutedEventArgs e)
        {
            // An already open menu is left as it is. Otherwise the opening handler is called by
            // hand so item visibility is refreshed before the menu is opened under the button
            // through IsOpen.
            if (this.butAdditionalContextMenu.IsOpen)
                return;
            this.butAdditionalContextMenu_ContextMenuOpening((object)null, (ContextMenuEventArgs)null);
            this.butAdditionalContextMenu.PlacementTarget = (UIElement)this.butAdditional;
            this.butAdditionalContextMenu.IsOpen = true;
        }
        /// <summary>
        /// Recomputes every item's visibility each time. Items appear only in the ViewConfiguration
        /// state, and most also need a config switch and the absence of a Hide security right, with
        /// debug mode often overriding both. The later blocks override the earlier results.
        /// </summary>
        private void butAdditionalContextMenu_ContextMenuOpening(
          object sender,
          ContextMenuEventArgs e)
        {
            bool flag = this.CurrentConfiguratorState == CurrentConfiguratorState.ViewConfiguration;
            this.mnuSizingCalculations.Visibility = !flag || !this._configInfo.ConfiguratorAppConfig.ViewSizingCalculations || this._configInfo.User.ValidateSecurity("HideSizingCalculationsInWindowConfigurator") ? Visibility.Collapsed : Visibility.Visible;
            this.mnuBOM.Visibility = !flag || !this._configInfo.Debug && (!this._configInfo.ConfiguratorAppConfig.ViewBOM || this._configInfo.User.ValidateSecurity("HideBOMInWindowConfigurator")) ? Visibility.Collapsed : Visibility.Visible;
            this.mnuViewAllQAHistoryRules.Visibility = !flag || !this._configInfo.ConfiguratorAppConfig.CanViewQAScriptHistory ? Visibility.Collapsed : Visibility.Visible;
            // Pricing shares the ViewBOM switch and also needs a user, unless debug mode is on.
            this.mnuPricing.Visibility = !flag || !this._configInfo.Debug && (!this._configInfo.ConfiguratorAppConfig.ViewBOM || this._configInfo.User == null || this._configInfo.User.ValidateSecurity("HidePricingInWindowConfigurator")) ? Visibility.Collapsed : Visibility.Visible;
            this.mnuExportUnit.Visibility = !flag || !this._configInfo.Debug && (this._configInfo.ConfiguratorAppConfig.HideImportExportButton || this._configInfo.User.ValidateSecurity("HideExportUnitInWindowConfigurator")) ? Visibility.Collapsed : Visibility.Visible;
            // Import is offered only for a new line outside a subconfigurator. Outside debug mode
            // it also needs import enabled and the import/export button not hidden.
            this.mnuImportUnit.Visibility = !flag || this.Context != ConfigurationSessionContexts.NewLine || this.SubconfiguratorContextInformation != null || !this._configInfo.Debug && (this._configInfo.ConfiguratorAppConfig.HideImportExportButton || !this._configInfo.ConfiguratorAppConfig.ImportUnit || this._configInfo.User.ValidateSecurity("HideImportUnitInWindowConfigurator")) ? Visibility.Collapsed : Visibility.Visible;
            this.mnuPerformanceCounters.Visibility = !flag || !this._configInfo.Debug && this._configInfo.ParadigmPerformanceList == null ? Visibility.Collapsed : Visibility.Visible;
            this.mnuDPRating.Visibility = flag && this._configInfo.Debug ? Visibility.Visible : Visibility.Collapsed;
            this.mnuDescription.Visibility = !flag || this._configInfo.User.ValidateSecurity("HideDescriptionInWindowConfigurator") ? Visibility.Collapsed : Visibility.Visible;
            this.mnuWindowGroupInformation.Visibility = !flag || this._configInfo.User.ValidateSecurity("HideWindowGroupInformationInWindowConfigurator") ? Visibility.Collapsed : Visibility.Visible;
            this.mnuSavePricingRule.Visibility = flag ? Visibility.Visible : Visibility.Collapsed;
            // Outside debug mode, HideConfiguratorOtherButton hides export and import even if they
            // were made visible above.
            if (!this._configInfo.Debug && this._configInfo.User.ValidateSecurity("HideConfiguratorOtherButton"))
            {
                this.mnuExportUnit.Visibility = Visibility.Collapsed;
                this.mnuImportUnit.Visibility = Visibility.Collapsed;
            }
            // Outside debug mode, HideConfiguratorViewDataButton hides all the data views,
            // matching the rule that hides the additional button itself.
            if (!this._configInfo.Debug && this._configInfo.User.ValidateSecurity("HideConfiguratorViewDataButton"))
            {
                this.mnuBOM.Visibility = Visibility.Collapsed;
                this.mnuPricing.Visibility = Visibility.Collapsed;
                this.mnuSizingCalculations.Visibility = Visibility.Collapsed;
                this.mnuPerformanceCounters.Visibility = Visibility.Collapsed;
                this.mnuDPRating.Visibility = Visibility.Collapsed;
                this.mnuWindowGroupInformation.Visibility = Visibility.Collapsed;
                this.mnuDescription.Visibility = Visibility.Collapsed;
            }
            if (!this._configInfo.Debug)
                this.mnuSavePricingRule.Visibility = Visibility.Collapsed;
            this.mnuCombineGrilleBars.Visibility = !flag || !this._configInfo.Debug && (!this._configInfo.ConfiguratorAppConfig.AllowGrilleBarTruncation || !this._configInfo.ConfiguratorAppConfig.ShowMoreButton || this._configInfo.User.ValidateSecurity("HideCombineGrilleBarsInWindowConfigurator")) ? Visibility.Collapsed : Visibility.Visible;
            Visibility copyMirrorGrillesVisibility = Visibility.Collapsed;
            // Copy and mirror grilles needs a subconfigurator with the feature enabled, a grille
            // engine, a context other than SideBySide and no hide right, as well as the
            // single-window check below.
            if (flag && this.SubconfiguratorContextInformation != null && this._configInfo.ConfiguratorAppConfig.EnableGrilleCopyMirror && this.WindowGroup.GrilleEngine != null && this.Context != ConfigurationSessionContexts.SideBySide && !this._configInfo.User.ValidateSecurity("HideCopyMirrorGrillesInWindowConfigurator"))
            {
                List<Guid> selectedUnits = this.GetCurrentlySelectedUnitsInDrawing();
                // Copy/mirror grilles is offered only when exactly one unit is selected and that
                // unit is a window in the group.
                if (selectedUnits != null && selectedUnits.Count == 1)
                {
                    Guid selectedUnitID = selectedUnits[0];
                    foreach (AWindow window in (ArrayList)this.WindowGroup.GetAllWindows())
                    {
                        if (window.ID == selectedUnitID)
                        {
                            copyMirrorGrillesVisibility = Visibility.Visible;
                            break;
                        }
                    }
                }
            }
            this.mnuCopyMirrorGrilles.Visibility = copyMirrorGrillesVisibility;
            // NFRC history appears only in debug mode while viewing a configuration.
            this.mnuNFRCHistory.Visibility = !flag || !this._configInfo.Debug ? Visibility.Collapsed : Visibility.Visible;
        }
        private void mnuFlatBOM_Click(object sender, RoutedEventArgs e) => this.DisplayFlatBOM();

        /// <summary>
        /// The wait cursor covers only building the BOM text and is restored before the view form
        /// opens. If GetBOM throws, the cursor is still restored and no form is shown.
        /// </summary>
        private void DisplayFlatBOM()
        {
            Cursor overrideCursor = Mouse.OverrideCursor;
            Mouse.OverrideCursor = Cursors.Wait;
            string bom;
            try
            {
                bom = this.BusinessLogicDEC.GetBOM(WindowGroup);
            }
            finally
            {
                Mouse.OverrideCursor = overrideCursor;
            }
            this.DisplayViewBOMForm(bom, DecGraphicResources.Strings.ViewFlatBOMCaption);
        }
    }
}
