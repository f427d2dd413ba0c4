/*
 * Moves a configuration from product selection, or a quick code, into the DEC configurator state,
 * and handles unit selection in the drawing once there. Quick codes and product selection answers
 * produce a windowset. PerformChangeWorkflow either merges it into the current window group
 * through stacking logic or builds a new group for its brand. SetInDECMode then resets the
 * per-configuration caches, runs UpdateTheWorld and moves to the first step. Much of this rests on
 * shared fields. TentativeInitialConfigurationMethod is promoted to
 * CompletedInitialConfigurationMethod and then reset. ChangeWorkflowIsForClearAnswers,
 * _sideBySideParams and ProductSelectionWindowset carry state between calls. Clicks in the drawing
 * edit CurrentSelectedUnits, which decides which questions are refreshed.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;

using ZALDETIA;
using DorroTo;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.PerformanceData;
using ZALDETIA.CommonLibrary.Quotation;
using PerformanceData = ZALDETIA.CommonLibrary.PerformanceData;
using RenderControl = DorroTo.RenderControl;
using WeltaRia;
using WeltaRia.BusinessLogic;
using WeltaRia.Data;
using WeltaRia.UI;


namespace WeltaRia.DECGraphic.Steps
{
    /// <summary>
    /// A UI configurator that employs steps.
    /// </summary>
    public partial class StepsConfiguratorControl : UserControl
    {
        /// <summary>
        /// Deserializes the message into a PKConversionErrorList and turns each entry into an
        /// Info-level limitation in m_MyFavoritePKUpdateMessage. Entries are appended to what is
        /// already there, so repeated calls accumulate. An empty list leaves the field as it was,
        /// which may still be null.
        /// </summary>
        private void BuildLimitationMessageFromPKUpdateMessage(string sPKUpdateMessage)
        {
            PKConversionErrorList ErrorList = new PKConversionErrorList();
            ErrorList.LoadSerialization(sPKUpdateMessage);

            foreach (PKConversionErrors PKConversionError in ErrorList)
            {
                Limitations FavoritesFailureLimitation = new Limitations();

                FavoritesFailureLimitation.Message = PKConversionError.ErrorMessage;
                FavoritesFailureLimitation.LimitationType = LimitationTypes.Limitation;
                FavoritesFailureLimitation.LimitationLevel = LimitationLevels.Info;
                // Only Tooling errors get the Tooling source. MissingField and every other error
                // type get the Question source.
                if (PKConversionError.PKConversionError == PKConversionErrorsType.Tooling)
                {
                    FavoritesFailureLimitation.LimitationSource = LimitationSources.Tooling;
                }
                else if (PKConversionError.PKConversionError == PKConversionErrorsType.MissingField)
                {
                    FavoritesFailureLimitation.LimitationSource = LimitationSources.Question;
                }
                else
                {
                    FavoritesFailureLimitation.LimitationSource = LimitationSources.Question;
                }

                // The list is created lazily on the first error, so readers must allow for null
                // when no error was ever converted.
                if (m_MyFavoritePKUpdateMessage == null)
                {
                    m_MyFavoritePKUpdateMessage = new ArrayList();
                }
                m_MyFavoritePKUpdateMessage.Add(FavoritesFailureLimitation);
            }
        }

        /// <summary>
        /// Applies a quick code to the current window group. DEC mode is entered only when the
        /// showWaitCursorAfterQuickCode flag ends up true.
        /// </summary>
        private void PerformQuickCode(QuickCode c)
        {
            StandardList newStandardList = null;

            bool showWaitCursorAfterQuickCode = false;
            try
            {
                // The group is passed by ref because the business logic may swap in a new one.
                // SetWindowGroup is called only when it reports a replacement, so the control and
                // the local copy stay in step.
                AWindowGroup currentWindowGroup = this.WindowGroup;
                bool windowGroupReplaced;
                PerformQuickCodeResult quickCodeResult = AddFormBusinessLogic.PerformQuickCode(c, ref currentWindowGroup, out windowGroupReplaced);
                if (windowGroupReplaced)
                {
                    SetWindowGroup(currentWindowGroup, false /* not the initial setting */);
                }

                // Any result other than the three handled cases leaves the flag false, so the
                // configurator stays where it was.
                switch (quickCodeResult)
                {
                    case PerformQuickCodeResult.OK:
                        showWaitCursorAfterQuickCode = true;
                        break;
                    case PerformQuickCodeResult.InvalidQuickCode:
                        ZALDETIABox.Show(UIResourcesAccess.InvalidCode(), UIResourcesAccess.QuickCode());
                        showWaitCursorAfterQuickCode = false;
                        break;
                    case PerformQuickCodeResult.NormalQuickCode:

                        AWindowset windowSetFromQuickCode = AddFormBusinessLogic.ApplyLayoutQuestionsForNormalQuickCode(c, out newStandardList);
                        if (windowSetFromQuickCode == null)
                        {
                            // A normal quick code whose layout questions yield no windowset is
                            // reported exactly like an invalid code, reusing that branch's message
                            // and false flag.
                            goto case PerformQuickCodeResult.InvalidQuickCode;
                        }

                        // StopAtLayout shows the UnitInformation dialog so the user picks the unit
                        // type and standard before the code is applied. Any result other than OK
                        // leaves the flag false and nothing is applied.
                        if (c.StopAtLayout)
                        {
                            UnitInformation tempUI = new UnitInformation(windowSetFromQuickCode, newStandardList, _configInfo.AddingStandard, true, _configInfo.FormIcon, _configInfo.ConfiguratorAppObject,null);
                            tempUI.ShowInTaskbar = false;
                            tempUI.ShowDialog();
                            if (tempUI.DialogResult == System.Windows.Forms.DialogResult.OK)
                            {
                                bool wg = false;
                                AddFormBusinessLogic.ApplyQuickCode(c, windowSetFromQuickCode, ref currentWindowGroup, tempUI.UnitType, tempUI.StandardID, out wg);
                                if (wg)
                                {
                                    SetWindowGroup(currentWindowGroup, true);
                                }
                                showWaitCursorAfterQuickCode = true;
                            }
                        }
                        else
                        {
                            bool wg = false;
                            AddFormBusinessLogic.ApplyQuickCode(c, ref currentWindowGroup, windowSetFromQuickCode, out wg);
                            if (wg)
                            {
                                SetWindowGroup(currentWindowGroup, true);
                            }
                            showWaitCursorAfterQuickCode = true;
                        }

                        break;
                }
            }
            catch (Exception exception)
            {
                // Every assignment of true comes after the business calls of its branch. An
                // exception from those calls therefore leaves the flag false, and DEC mode is
                // skipped after the error form.
                ParentWindow.DisplayErrorHandlerForm(exception);
            }

            if (showWaitCursorAfterQuickCode)
            {
                SetCurrentConfigurationBrandID(c.BrandID);

                // Only Normal quick codes pass ApplyLineDefaults. Other types pass null, which
                // makes SetInDECMode skip the performance record and the suggested user changes.
                bool newLine = c.QuickCodeType == QuickCodeTypes.Normal;
                SetInDECMode(true, true, false, false, newLine ? (bool?)c.ApplyLineDefaults : null);
            }
        }

        /// <summary>
        /// Applies one product selection answer and advances the workflow when the section is
        /// complete. It returns ProductSelectionWhereCurrentTreeIsNull only when a windowset was
        /// added from the DisplayingQandAForProductSelection state, and Undefined in every other
        /// case.
        /// </summary>
        private TimedInfoOperation HandleProductSelectionSelected(ISelectedAnswerWPF sourceAnswer, string answerText, bool clearAnswers, QuestionInformation question)
        {
            // Product selection answers are not accepted while the questions for selected units
            // are shown.
            if (DisplayingQandAForSelectedUnits())
            {
                throw new InvalidOperationException();
            }

            TimedInfoOperation infoOperationToRecord = TimedInfoOperation.Undefined;

            ClearControlsForProductSelection();

            // IndexOf gives -1 when the question is not one of the section's sub-questions, and
            // that value is passed on unchanged.
            int productSelectionSectionQuestionIndex = _productSelectionSection.SubQuestions.IndexOf(question);
            //if no subconfigurator, and the current product select step is not modifying, then the initial configuration method is PS
            if (!IsSubconfigurator && question.QuestionClass != QuestionClass.ModifyingProductSelect)
            {
                // This is only tentative. PerformChangeWorkflow or SetInDECMode later promotes it
                // to CompletedInitialConfigurationMethod.
                TentativeInitialConfigurationMethod = InitialConfigurationMethods.GuidedProductSelection;
            }

            AnswerTag tempTag = null;
            if (sourceAnswer != null)
            {
                tempTag = sourceAnswer.AnswerTag;
            }

            SelectProductSelectionAnswerParams parameters = new SelectProductSelectionAnswerParams(
                AddFormBusinessLogic,
                _configInfo.AllDataAccess,
                true,
                CurrentConfiguratorState,
                CurrentProductTree,
                productSelectionSectionQuestionIndex,
                question,
                BusinessLogicLayoutQuestions,
                NumericDisplayParameters,
                _productSelectionIsForChangeWorkflow,
                _productSelectionSection,
                ProductSelectionWindowset,
                true /* its already a copy */,
                tempTag,
                answerText, _selectedWindowset, this.WindowGroup);

            parameters.IsStepsConfigurator = true;

            if (SubconfiguratorContextInformation == null)
            {
                // Part data is supplied only at top level, when there is no subconfigurator
                // context.
                parameters.PartDataParams = new ProductSelectionPartDataParams(m_lsAllPartTreeNodesByAdditionalDatabaseID, _configInfo.CanAddParts, _configInfo.PartsDA);
            }

            //Update the parameters object with takeoff data for any takeoff window
            if (_configInfo.TouchQuoteParameters != null && _configInfo.TouchQuoteParameters.TakeOffData != null && _configInfo.TouchQuoteParameters.TakeOffData.Count > 0)
            {
                parameters.TakeoffData = _configInfo.TouchQuoteParameters.TakeOffData;
            }
            if (Context == ConfigurationSessionContexts.Assessment)
            {
                parameters.AssessmentWindowGroup = _assessmentWindowGroup;
            }
            if (clearAnswers)
            {
                // Clearing answers turns off restoring and auto-advance and sets
                // ChangeWorkflowIsForClearAnswers. Outside a subconfigurator,
                // PerformChangeWorkflow treats that flag as differing brands and builds a new
                // window group.
                parameters.RestoreProductSelectionAnswers = false;
                parameters.AutoAdvance = false;
                ChangeWorkflowIsForClearAnswers = true;
            }

            parameters.UserConfigurationChanges = _configInfo.UserConfigurationChanges;
            parameters.ChangeWorkflowIsForClearAnswers = ChangeWorkflowIsForClearAnswers;

            if (_sideBySideParams != null)
            {
                parameters.SideBySideParams = _sideBySideParams;
            }

            //fixed a bug where the product was not being added to classic, fix for this bug moved it from SelectProductSelectionAnswer to here. Used
            //to be in productSelectinControl.Answer_Selected.
            parameters.ProductListSelections = _configInfo.ProductListSelections;
            parameters.UsingProductList = _configInfo.UsingProductList;

            SelectProductSelectionAnswerReturn returnInfo = ItemBusinessLogic.SelectProductSelectionAnswer(parameters, AnsweredBy.User);

            // The side-by-side parameters are read back after the call because the business logic
            // may change them. The field carries them into the next answer.
            _sideBySideParams = parameters.SideBySideParams;

            if (CurrentConfiguratorState == CurrentConfiguratorState.DEC)
            {
                // Answering while already in DEC starts a change of unit. Finish and both drawings
                // are hidden or disabled until the change workflow returns to DEC mode.
                CurrentConfiguratorState = CurrentConfiguratorState.DisplayingQandAForSpecifyingUnits;

                butFinish.IsEnabled = false;
                brdVisualization.Visibility = System.Windows.Visibility.Hidden;
                brdUnitDrawing.Visibility = System.Windows.Visibility.Hidden;
                SetActionButtonsEnabledAndVisibilityAndTooltip();
            }

            // In mulling, a windowset different from the one passed in disables Accept Mull. It is
            // enabled again below once every question in the section is answered.
            if (CurrentConfiguratorState == CurrentConfiguratorState.DisplayingQandAForMulling && parameters.ProductSelectionWindowset != null && parameters.ProductSelectionWindowset != returnInfo.ProductSelectionWindowset)
            {
                buttonAcceptMull.IsEnabled = false;
            }

            ProductSelectionWindowset = returnInfo.ProductSelectionWindowset;

            UpdateDrawing();

            RefreshQuestionsDuringProductSelection();
            // Selection is complete when the business logic returns a negative next-question
            // index. In mulling it is also complete once a windowset exists and the whole section
            // is answered.
            if (returnInfo.NewQuestionIndex < 0 || (CurrentConfiguratorState == CurrentConfiguratorState.DisplayingQandAForMulling && ProductSelectionWindowset != null && BusinessLogicQandA.AllQuestionsInSectionAnswered(_productSelectionSection)))
            {
                //This will ensure we don't recalculate whether a product select should occur or not
                if (ProductSelectionWindowset != null)
                {
                    if (CurrentConfiguratorState == CurrentConfiguratorState.DisplayingQandAForSpecifyingUnits)
                    {
                        // Specifying units means an existing unit is being changed, so the change
                        // workflow merges or replaces it.
                        PerformChangeWorkflow(returnInfo.ApplyLineDefaults);
                    }
                    else if (CurrentConfiguratorState == CurrentConfiguratorState.DisplayingQandAForMulling)
                    {
                        buttonAcceptMull.IsEnabled = true;
                    }
                    else if (CurrentConfiguratorState == CurrentConfiguratorState.DisplayingQandAForProductSelection)
                    {
                        bool windowGroupReplaced;
                        AWindowGroup tempWindowGroup = this.WindowGroup;
                        // For a fresh product selection the windowset is added to a copy of the
                        // group reference. The copy is written back only if the add replaced the
                        // group.
                        AddFormBusinessLogic.RunLogicForWindowSetAdd(out windowGroupReplaced, ref tempWindowGroup, ProductSelectionWindowset, EUnitType.DEC, null, Guid.Empty, _originalEditWindowGroup);
                        if (windowGroupReplaced)
                        {
                            SetWindowGroup(tempWindowGroup, false /* its date added */);
                        }

                        AddFormBusinessLogic.PerformMullValidation(this.WindowGroup, ProductSelectionWindowset);

                        // After a replacement tempWindowGroup is the new group, so the brand is
                        // read from the group actually in use.
                        SetCurrentConfigurationBrandID(tempWindowGroup.DataAccess.CurrentBrandID);

                        // Takeoff data goes to the first windowset (index 0). It is then cleared
                        // so later selections in this session do not apply it again.
                        if (_configInfo.TouchQuoteParameters != null && _configInfo.TouchQuoteParameters.TakeOffData != null)
                        {
                            FromTakeoffAfterProductSelectionParameters fromTakeoffAfterProductSelectionParameters = new FromTakeoffAfterProductSelectionParameters();
                            fromTakeoffAfterProductSelectionParameters.WindowGroup = tempWindowGroup;
                            fromTakeoffAfterProductSelectionParameters.TakeoffData = _configInfo.TouchQuoteParameters.TakeOffData;
                            fromTakeoffAfterProductSelectionParameters.WindowSetIndex = 0;
                            ((MIREVELLibrary)_configInfo.MainDataAccess.GetLibrary()).FromTakeoffAfterProductSelection(fromTakeoffAfterProductSelectionParameters);
                            _configInfo.TouchQuoteParameters.TakeOffData = null;
                        }

                        // This is treated as a new line and the first DEC entry for the
                        // configuration, so the tentative configuration method is promoted there.
                        SetInDECMode(true, true, false, false, returnInfo.ApplyLineDefaults);

                        infoOperationToRecord = TimedInfoOperation.ProductSelectionWhereCurrentTreeIsNull;
                    }
                }
            }
            return infoOperationToRecord;
        }

        /// <summary>
        /// Finishes a change of unit. It either changes the selected windowset in place, or builds
        /// a new window group for the selected product's brand, and then returns to DEC mode. If
        /// the in-place stacking makes no change, nothing after the merge runs and the state is
        /// left as it was.
        /// </summary>
        private void PerformChangeWorkflow(bool? applyLineDefaults)
        {
            bool productListFinalStepExecuted = false;
            bool considerProductListTemplateSwitch = false;
            if (TentativeInitialConfigurationMethod != InitialConfigurationMethods.None)
            {
                if (TentativeInitialConfigurationMethod == InitialConfigurationMethods.GuidedProductSelection)
                {
                    // A guided selection that ends on a nonzero leaf node is recorded as
                    // QuickLayout. A zero leaf node, which includes having no selection section,
                    // keeps GuidedProductSelection.
                    m_iSelectedGuidedProductSelectionNodeID = GetCurrentGuidedProductSelectionLeafNodeID();
                    if (m_iSelectedGuidedProductSelectionNodeID != 0)
                    {
                        TentativeInitialConfigurationMethod = InitialConfigurationMethods.QuickLayout;
                    }
                }

                CompletedInitialConfigurationMethod = TentativeInitialConfigurationMethod;
            }

            // This flag is not a brand comparison. A clear-answers change outside a
            // subconfigurator forces the new-group branch even when both brand IDs match.
            bool differingBrands = ChangeWorkflowIsForClearAnswers && !IsSubconfigurator;

            // The in-place change requires the change workflow, no forced brand difference, and
            // the same current brand ID on the product selection windowset and the group.
            if (_productSelectionIsForChangeWorkflow && !differingBrands && ProductSelectionWindowset.DataAccess.CurrentBrandID == this.WindowGroup.DataAccess.CurrentBrandID)
            {
                bool windowSetChangesMade = false;

                // The Standard mulling workflow uses the side-by-side stacking helper, and other
                // workflows use the stacking-case logic below. Both return true only when the
                // windowsets were changed.
                if (this.WindowGroup.MullingWorkflow == MullingWorkflows.Standard)
                {
                    if (ConfigurationHelper.PerformSideBySideStackingLogic(ProductSelectionWindowset, true, _selectedWindowsetIndex, CurrentProductTree.SelectedMullingSites, false, null, BeforeStackingRulesDisplayedParameters.StackingRulesMode.Normal, AddFormBusinessLogic, this.WindowGroup, _configInfo, NumericDisplayParameters))
                    {
                        windowSetChangesMade = true;
                    }
                }
                else if (PerformChangeLogicForStandardStackingCase())
                {
                    windowSetChangesMade = true;
                }

                if (windowSetChangesMade)
                {
                    // The width check is done on the whole window group, while the height check
                    // looks only at the selected windowset. Both also need AllowSyncingByCallSize.
                    bool syncCallsByWidth = _configInfo.ConfiguratorAppConfig.AllowSyncingByCallSize && SyncWindowSetObjects.CanSyncByCallWidth(this.WindowGroup, _configInfo.ConfiguratorAppConfig.CustomDimensionNameWidth, false);
                    bool syncCallsByHeight = _configInfo.ConfiguratorAppConfig.AllowSyncingByCallSize && SyncWindowSetObjects.CanSyncByCallHeight(_selectedWindowset, _configInfo.ConfiguratorAppConfig.CustomDimensionNameHeight);
                    AWindowset tempProductSelectionWindowset = ProductSelectionWindowset;

                    // Data from the previously selected windowset is synced onto the new product
                    // selection windowset. Only after that is ChangingUnit cleared.
                    SyncWindowSetObjects.SyncWindowSetData(this.WindowGroup, _selectedWindowset, ref tempProductSelectionWindowset, false, _configInfo.ConfiguratorAppConfig.CustomDimensionNameWidth, _configInfo.ConfiguratorAppConfig.CustomDimensionNameHeight, syncCallsByWidth, syncCallsByHeight, SynchronizationContext.AfterChangeUnitApplySet);
                    this.WindowGroup.ChangingUnit = false;
                    considerProductListTemplateSwitch = true;
                }
            }
            else
            {
                // A new group is built from the data access for the selected product's brand,
                // seeded from the current group, and line item information is copied from the
                // originally edited group. After that the windowset is added as in a fresh product
                // selection.
                SetWindowGroup(AddFormBusinessLogic.GetNewWindowGroupFromExistingGroup(_configInfo.AllDataAccess.All[ProductSelectionWindowset.DataAccess.CurrentBrandID], this.WindowGroup), false /*initial setting*/);
                this.WindowGroup.CopyLineItemInfoOnBrandChange(_originalEditWindowGroup);
                bool windowGroupReplaced;
                AWindowGroup tempWindowGroup = this.WindowGroup;
                AddFormBusinessLogic.RunLogicForWindowSetAdd(out windowGroupReplaced, ref tempWindowGroup, ProductSelectionWindowset, EUnitType.DEC, null, Guid.Empty, _originalEditWindowGroup);
                if (windowGroupReplaced)
                {
                    SetWindowGroup(tempWindowGroup, false /* its date added */);
                }

                AddFormBusinessLogic.PerformMullValidation(this.WindowGroup, ProductSelectionWindowset);

                SetCurrentConfigurationBrandID(tempWindowGroup.DataAccess.CurrentBrandID);

                considerProductListTemplateSwitch = true;
                // Marks the new-group path. The product list AfterProductSelection call is
                // skipped, tracking is cleared, and DEC mode is entered as a new line.
                productListFinalStepExecuted = true;
            }

            if (considerProductListTemplateSwitch)
            {
                //if the brands were differing, and the non-workflow branch was performed, then the new workwindowgroup was created
                //so any current process should run on that new workwindowgroup.
                if (!productListFinalStepExecuted)
                {
                    // Only the in-place path runs this call, against the group the windowset was
                    // merged into.
                    BusinessLogicProductLists.AfterProductSelection(this.WindowGroup, ProductSelectionWindowset, true);
                }
                if (ChangeWorkflowIsForClearAnswers)
                {
                    ChangeWorkflowIsForClearAnswers = false;
                }

                if (_configInfo.UserConfigurationChanges != null)
                {
                    // Tracking is cancelled when DEC tracking of product selection changes is off.
                    // It is also cleared when a whole new group was built.
                    if (!_configInfo.ConfiguratorAppConfig.TrackProductSelectionChangesForDec)
                    {
                        _configInfo.UserConfigurationChanges.CancelTracking(UserConfigurationChangeWorkflows.ProductSelection);
                    }

                    if (productListFinalStepExecuted)
                    {
                        _configInfo.UserConfigurationChanges.ClearTracking(UserConfigurationChangeWorkflows.ProductSelection);
                    }
                }

                if (TentativeInitialConfigurationMethod != InitialConfigurationMethods.None)
                {
                    // TentativeInitialConfigurationMethod was promoted at the top of this method
                    // too. SetInDECMode then resets it to None, because it is called with
                    // firstTimeForConfiguration false.
                    CompletedInitialConfigurationMethod = TentativeInitialConfigurationMethod;
                }

                //switch to DEC mode, only show Qs for selected unit(s)
                SwitchToDisplayQandAForCommonOverAllUnits();
                // forNewLine equals productListFinalStepExecuted. A rebuilt group gets the
                // new-line processing, while an in-place change keeps its existing answers.
                SetInDECMode(productListFinalStepExecuted, false /* since nothing needs to happen before the switch to dec mode */, false, false, applyLineDefaults);
            }
        }

        /// <summary>
        /// Logic when it is known that a Unit is being changed into a Unit that can be stacked with or stacks with
        /// the Unit it is replacing
        /// </summary>
        /// <returns>Whether the change Unit workflow was cancelled or not</returns>
        private bool PerformChangeLogicForStandardStackingCase()
        {
            // The previous override cursor is saved and restored in finally, so an exception
            // during the change does not leave the wait cursor showing.
            Cursor previousCursor = Mouse.OverrideCursor;
            Mouse.OverrideCursor = Cursors.Wait;

            try
            {
                bool changeUnitWorkflowApplied = true;

                //use the class-scoped selected index
                AWindowset windowSetToChange;
                AWindowset oldWindowSet;
                // PerformChangeUnitStart gives both the windowset to change and the old windowset.
                // The old one is kept so PerformChangeUnitCancel can put it back at the same
                // index.
                AddFormBusinessLogic.PerformChangeUnitStart(this.WindowGroup, _selectedWindowsetIndex, 
                    ProductSelectionWindowset, out windowSetToChange, out oldWindowSet);

                //stressing the case where the selection is the first windowset
                //this is the only case stacking rules need be displayed

                Mull otherMull = null;

                // At index 0 there is no preceding windowset to stack on, so the change runs
                // without stacking rules.
                if (_selectedWindowsetIndex > 0) //if the first windowset is selected, stacking rules need never be displayed
                {
                    // The windowset just before the selected one is the one the new product stacks
                    // with.
                    AWindowset preceedingWindowSet = this.WindowGroup.WindowSets[_selectedWindowsetIndex - 1];

                    BeforeStackingRulesDisplayedParameters stackingRulesParams;
                    AddFormBusinessLogic.PerformChangeUnitStackingStart(this.WindowGroup, _selectedWindowsetIndex,
                        ProductSelectionWindowset, preceedingWindowSet, windowSetToChange, out otherMull, out stackingRulesParams);

                    StackingRules stackingRules = new StackingRules(ProductSelectionWindowset, otherMull, _configInfo.ConfiguratorAppConfig,
                        new NumericDisplayParameters(_configInfo.DisplayMeasurementType, NumericDisplayParameters.BackendMeasurementType,
                            CommonFunctions.GetTolerance(MeasurementTypesFractionTolerance.Sixteen)), stackingRulesParams);

                    //pop stacking rules dialog only if there are choices to be made
                    if (!_configInfo.ConfiguratorAppConfig.HideStackingRules && stackingRules.UserHasChoices())
                    {
                        // The WinForms cursor is reset to Default while the modal dialog is open
                        // and set back to wait afterwards.
                        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default;
                        stackingRules.ShowInTaskbar = false;
                        stackingRules.ShowDialog();
                        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;
                    }

                    // Only a Cancel result abandons the change. Any other result, including that
                    // of a dialog that was not displayed, goes on to the stacking logic.
                    if (stackingRules.DialogResult != System.Windows.Forms.DialogResult.Cancel)
                    {
                        StackingTypes stackingLogicFlow = AddFormBusinessLogic.GetStackingLogicFlow(ProductSelectionWindowset, stackingRules.eWideType);
                        switch (stackingLogicFlow)
                        {
                            case StackingTypes.StackToDefinedSize:
                            case StackingTypes.StackToMiscUnit:
                                // StackToMiscUnit mulls across one unit, and StackToDefinedSize
                                // across the preceding windowset's NumberWide. For example, a
                                // preceding set three wide is mulled three wide. Stacking types
                                // not listed fall through with the change still counted as
                                // applied.
                                AddFormBusinessLogic.DoMullXWide(this.WindowGroup, preceedingWindowSet,
                                    (stackingLogicFlow == StackingTypes.StackToMiscUnit) ? 1 : preceedingWindowSet.NumberWide,
                                    ProductSelectionWindowset, otherMull, stackingRulesParams, true, AnsweredBy.User);
                                break;
                            case StackingTypes.Custom:
                                // A custom stack that DoCustom does not complete is treated like a
                                // Cancel, and the old windowset is restored.
                                if (!ConfigurationHelper.DoCustom(_configInfo, AddFormBusinessLogic, stackingRulesParams, NumericDisplayParameters, false))
                                {
                                    changeUnitWorkflowApplied = false;
                                }
                                break;
                        }
                    }
                    else
                    {
                        changeUnitWorkflowApplied = false;
                    }
                }
                else
                {
                    AddFormBusinessLogic.PerformChangeUnitNotStacking(ProductSelectionWindowset);
                }

                // The return is false after PerformChangeUnitCancel and true after
                // PerformChangeUnitFinish. PerformChangeWorkflow treats true as changes made.
                if (!changeUnitWorkflowApplied)
                {
                    AddFormBusinessLogic.PerformChangeUnitCancel(this.WindowGroup, _selectedWindowsetIndex, oldWindowSet);
                    return false;
                }
                else
                {
                    AddFormBusinessLogic.PerformChangeUnitFinish(this.WindowGroup, ProductSelectionWindowset, _selectedWindowsetIndex);
                    return true;
                }
            }
            finally
            {
                Mouse.OverrideCursor = previousCursor;
            }
        }

        /// <summary>
        /// Returns 0 when there is no product selection section. Callers read 0 as no guided leaf
        /// node.
        /// </summary>
        private int GetCurrentGuidedProductSelectionLeafNodeID()
        {
            if (_productSelectionSection != null)
            {
                return ItemBusinessLogic.GetSelectedGuidedProductSelectionLeafNodeID(_productSelectionSection);
            }
            else
            {
                return 0;
            }
        }

        /// <summary>
        /// Puts the configurator into the DEC state. For a new line it first runs the
        /// between-selection-and-DEC logic, and it can leave early for an empty custom-process
        /// group. It then resets the caches, refreshes everything, and may move to the first step.
        /// </summary>
        private void SetInDECMode(bool forNewLine, bool firstTimeForConfiguration, bool isFinishAndCopy, bool applyingFavorite, bool? applyLineDefaults = null)
        {
            //reset the product lists no matter what, because when doing a normal change/new line, a productlist should not
            //be put in m_configInfo.ProductListSelections, but used and then reset.
            _configInfo.ProductListSelections = null;

            // The step set is recalculated from the window group, and the previous set is passed
            // in.
            _possibleStepSet = BusinessLogicDEC.GetStepsForConfiguration(_configInfo.WindowGroup, _possibleStepSet);

            // The tentative method is promoted only on the first entry for a configuration. It is
            // reset to None on every call either way.
            if (firstTimeForConfiguration && TentativeInitialConfigurationMethod != InitialConfigurationMethods.None)
            {
                if (TentativeInitialConfigurationMethod == InitialConfigurationMethods.GuidedProductSelection)
                {
                    m_iSelectedGuidedProductSelectionNodeID = GetCurrentGuidedProductSelectionLeafNodeID();
                    if (m_iSelectedGuidedProductSelectionNodeID != 0)
                    {
                        TentativeInitialConfigurationMethod = InitialConfigurationMethods.QuickLayout;
                    }
                }

                CompletedInitialConfigurationMethod = TentativeInitialConfigurationMethod;
            }

            TentativeInitialConfigurationMethod = InitialConfigurationMethods.None;

            // The list starts empty. The new-line call replaces it through its out parameter, and
            // stored change-product failure messages can replace it again below.
            LimitationList failureLimitations = new LimitationList();

            if (forNewLine)
            {
                try
                {
                    AWindowGroup windowGroupToDeleteNullFieldsFrom = null;
                    NomenclatureRoles nomenclatureRole = NomenclatureRoles.Manufacturing;
                    // In Assessment context, null fields are removed from the assessment group and
                    // the RFQAssessment nomenclature role is used. Otherwise no group is passed
                    // and Manufacturing is used.
                    if (Context == ConfigurationSessionContexts.Assessment)
                    {
                        windowGroupToDeleteNullFieldsFrom = _assessmentWindowGroup;
                        nomenclatureRole = NomenclatureRoles.RFQAssessment;
                    }

                    GlobalChangeList globalChanges = new GlobalChangeList();
                    // With null, no performance record and no global changes are made. True
                    // records BuildFromDefaults and adds the suggested user changes. False records
                    // CompleteQuickly only.
                    if (applyLineDefaults != null)
                    {
                        if (CanRecordPerformanceData)
                        {
                            PerformanceData.OperationType operationType = applyLineDefaults.Value ? PerformanceData.OperationType.BuildFromDefaults : PerformanceData.OperationType.CompleteQuickly;
                            PerformanceData.AddPerformanceDataStatic.AddPerformanceDataObject.InsertPerformanceRecordOperationTotals(operationType, true, ConfiguratorTypes.WindowAndDoor, 1, true, this.WindowGroup.DataAccess.CurrentBrandID);
                        }
                        if (applyLineDefaults.Value && _configInfo.UserConfigurationChanges != null)
                        {
                            List<UserConfigurationChange> userConfigChangeForBrand = _configInfo.UserConfigurationChanges.GetSuggestedChanges(UserConfigurationChangeWorkflows.ProductSelection);
                            foreach (UserConfigurationChange change in userConfigChangeForBrand)
                            {
                                // Only suggestions for the current brand are kept. Each becomes a
                                // global change that applies only to unanswered questions.
                                if (this.WindowGroup.DataAccess.CurrentBrandID == change.BrandID)
                                {
                                    globalChanges.Add(new GlobalChange() { MatchUnanswered = true, Name = change.Question, ReplacementValue = change.Answer });
                                }
                            }
                        }
                    }
                    BusinessLogicDEC.BetweenInitialProductSelectionAndDEC(this.WindowGroup, windowGroupToDeleteNullFieldsFrom, out failureLimitations, _configInfo.SpecialOrderUnitByDefault, ref _windowPreferencesUsed, ref _grillePreferencesUsed, nomenclatureRole, globalChanges, null, applyingFavorite);
                }
                catch (Exception exception)
                {
                    // Errors are shown and processing goes on, so the configurator still reaches
                    // DEC mode.
                    ParentWindow.DisplayErrorHandlerForm(exception);
                }

                // When empty groups count as a custom process, the group is finished and flagged
                // as a custom process. The method then returns before the state is set to DEC.
                if (_configInfo.ConfiguratorAppConfig.EmptyWindowGroupsAreCustomProcess && WeltaRia.WindowGroup.IsWindowGroupEmpty(this.WindowGroup))
                {
                    //fake out the process, or else the custom process will be exited by calling butFinish_Click
                    butFinish_Click(null, null);

                    //this should be done by DEC in general, but if a custom process is empty, and configurable qas is not on, then mull windowgroups
                    //are not created for the template. This cannot be fixed in the database, because the same template must work for multiple configurators
                    //that need different empty program behavior; wouldn't work for block vs. empty and custom process and program behaviors differ.
                    if (this.WindowGroup.mullWindowGroups.Count == 0)
                    {
                        // When no mull window group exists, one is created with an empty question
                        // group list so the custom-process flags below have somewhere to go.
                        MullWindowGroups mwg = new MullWindowGroups();
                        mwg.CommonDLL = new VSACommon();
                        mwg.WrappingDLL = new VSAWrapping();
                        mwg.WrappingDLL.QuestionGroups = new QuestionGroupList();
                        this.WindowGroup.mullWindowGroups.Add(mwg);
                    }

                    foreach (AMullWindowGroup amwg in this.WindowGroup.mullWindowGroups)
                    {
                        amwg.CommonDLL.CustomProcess = true;
                        amwg.CommonDLL.UserSelectedCustomProcess = true;
                    }
                    //return out of the dec process, the above is all that needs to be done
                    return;
                }
            }

            // Stored change-product failure messages replace, rather than merge with, those from
            // the new-line step. The field is then cleared so they are shown only once.
            if (_configInfo.ChangeProductFailureMessages != null)
            {
                //if we had failure messages from a change product workflow (switching manufactures), those failure messages should not
                //be lost. Note that these failure messages could have been output by BetweenInitialProductSelectionAndDEC, so they
                //should be applied after that method was called. If we don't put these limitations back then they are lost.
                failureLimitations = _configInfo.ChangeProductFailureMessages;
                _configInfo.ChangeProductFailureMessages = null;
            }

            // The state is set to DEC before the caches are reset and the world update runs.
            CurrentConfiguratorState = CurrentConfiguratorState.DEC;

            //If the user/role SecurityParameter for the conifgurator gadget is set to read only, butFinish should be disabled.
            //This will overwrite the set made in SetActionButtonsEnabledAndVisibilityAndTooltip().
            if (!_configInfo.ReadOnly)
            {
                // Finish is enabled only when not read-only. It is never disabled here, so a
                // disabled state set elsewhere remains.
                butFinish.IsEnabled = true;
            }

            // These ID caches are recreated on every entry so entries from an earlier
            // configuration or unit are not reused.
            WindowGroupTipToTipDimensionIDs = new Dictionary<int, Guid>();
            WindowSetStaticPropIDs = new Dictionary<Guid, Dictionary<int, Guid>>(0);
            WindowSetDimensionCache = new Dictionary<Guid, Dictionary<Guid, Guid>>();

            HorizontalMullExtensibleQuestionsCache = new Dictionary<int, Guid>(0);
            VerticalMullExtensibleQuestionsCache = new Dictionary<int, Guid>(0);
            WrappingQuestionCache = new Dictionary<Guid, Dictionary<Guid, Guid>>();
            WrappingCategoryCache = new Dictionary<Guid, Dictionary<Guid, Guid>>();

            ClearDiffersBreakoutQuestions();

            if (OldQASnapshots != null)
            {
                OldQASnapshots.Clear();
            }

            //NQ not answered mode comes from this call
            UpdateTheWorld(false, false, firstTimeForConfiguration, true, null, failureLimitations, null);

            //reset applied question count, action questions executed, and initial question count that was kept track of when conifgurator was first
            //created, this is the only place that new info about the DEC and the product can be kept track of. These members need to be reset or
            //else it counts previous stuff into the current analytics.
            if (forNewLine)
            {
                // Only whether any preference exists for the current brand is passed. The count of
                // product selection sub-questions stays null when the section or its list is
                // missing.
                int favoritesCount = this.WindowGroup.DataAccess.GetPreferences(new List<int> { this.WindowGroup.DataAccess.CurrentBrandID }).Count;
                int? listq = null;
                if (_productSelectionSection != null && _productSelectionSection.SubQuestions != null)
                {
                    listq = _productSelectionSection.SubQuestions.Count;
                }
                BusinessLogicDEC.CalculateInitalQuestionMetrics(this.WindowGroup.DataAccess.CurrentBrandID, listq, _questionSectionInformationListForEndUserDisplay, favoritesCount > 0);
            }

            // The step changes only for finish-and-copy, or for the first entry of a new-line
            // session.
            if (isFinishAndCopy || (firstTimeForConfiguration && Context == ConfigurationSessionContexts.NewLine))
            {
                //the second (far) question in the first step should be visible when dec practices a changed workflow of automatically going to a question part of a list
                StepInformation nextStep = _stepsForEndUserDisplay.GetNextStep(0);
                // When GetNextStep(0) finds nothing, the first step is used, as long as any steps
                // exist.
                if (nextStep == null && _stepsForEndUserDisplay.Steps.Count != 0)
                {
                    nextStep = _stepsForEndUserDisplay.Steps[0];
                }

                // The current step is not selected again.
                if (nextStep != null && nextStep.ID != _currentStepID)
                {
                    SelectStep(nextStep.ID, nextStep.DisplayName, true);
                }
            }
        }

        /// <summary>
        /// The drawing container is set up and its handlers attached only once. Later calls do
        /// nothing, so handlers are never subscribed twice.
        /// </summary>
        private void InitializeDrawingControl()
        {
            if (!ctrlDrawingContainer.DrawingContainerInitialized)
            {
                RenderControl.RenderControlConstructionParameters renderControlConstructionParams = GetRenderControlConstructionParams(_configInfo, true, Context, this.SubconfiguratorContextInformation);
                // The expand button is shown only when there is a user and the
                // HideExpandImageButton security check returns false. With no user it is hidden.
                bool expandImageButtonVisible = _configInfo.User != null && !_configInfo.User.ValidateSecurity("HideExpandImageButton");
                ctrlDrawingContainer.InitializeDrawingControl(renderControlConstructionParams, expandImageButtonVisible, true, CanRecordPerformanceData);
                ctrlDrawingContainer.ApplyDrawingConfigurationSettings(_configInfo, Context);

                ctrlDrawingContainer.BeforeDXFGeneration += new RenderControl.RenderControl.DXFGenerationHandler(_configInfo.DrawingRenderControl_BeforeDXFGeneration);
                ctrlDrawingContainer.AfterDXFGeneration += new RenderControl.RenderControl.DXFGenerationHandler(_configInfo.DrawingRenderControl_AfterDXFGeneration);
                ctrlDrawingContainer.BeforeSelectedOrUnselectedImage +=CtrlDrawingContainer_BeforeSelectedOrUnselectedImage;

                ctrlDrawingContainer.ViewLargeImage += new DrawingContainer.ViewLargeImageHandler(ctrlDrawingContainer_ViewLargeImage);

                ctrlDrawingContainer.ShowSimpleUnitDimensions = ParentWindow.ConfiguratorPreferences.ShowSimpleUnitDimensions;
            }
        }

        /// <summary>
        /// Updates CurrentSelectedUnits when a window or mull in the drawing is clicked. It always
        /// returns false and sets no additional items to select.
        /// </summary>
        private bool CtrlDrawingContainer_BeforeSelectedOrUnselectedImage(Guid LatestSelection, bool WasSelected, bool CtrlClick, out List<Guid> AdditionalItemsToSelect)
        {
            // Clicks are ignored while only the questions for newly mulled units are displayed.
            if (!DisplayOnlyQAndAWithLimitationsOrHardStopsForNewlyMulledUnits)
            {
                AWindowset tempWindowset;
                // The clicked ID is looked up as a window first and as a mull only when no window
                // matches. IDs matching neither change nothing.
                AWindow clickedWindow = WindowGroup.FindWindowByID(LatestSelection, out tempWindowset);

                Mull clickedMull = null;

                if (clickedWindow == null)
                {
                    clickedMull = this.WindowGroup.FindMullByID(LatestSelection, out tempWindowset);
                }

                if (clickedWindow != null || clickedMull != null)
                {
                    bool isValidSelection = true;

                    if (DisplayingQandAForCommonOverAllUnits())
                    {
                        // In common mode a click replaces the selection with the clicked item
                        // plus, for a window, its sub-units. With one selectable unit or fewer,
                        // the click is rejected and nothing is refreshed.
                        if (SelectableUnits.Count > 1)
                        {
                            CurrentSelectedUnits = new List<Guid>() { LatestSelection };
                            if (clickedWindow != null)
                            {
                                CurrentSelectedUnits.AddRange(BusinessLogicQandA.GetSubUnitIDs(clickedWindow));
                            }
                        }
                        else
                        {
                            isValidSelection = false;
                        }
                    }
                    else
                    {
                        // Outside common mode a click toggles the item. Removing drops only the
                        // clicked ID, and may return to common mode when the list becomes empty.
                        // Adding also adds the window's sub-units, skipping any already present.
                        if (CurrentSelectedUnits.Contains(LatestSelection))
                        {
                            CurrentSelectedUnits.Remove(LatestSelection);

                            SwitchToDisplayQandAForCommonOverAllUnitsIfThereAreNoSelectedUnitsRemaining();
                        }
                        else
                        {

                            CurrentSelectedUnits.Add(LatestSelection);

                            if (clickedWindow != null)
                            {
                                foreach (Guid subUnitID in BusinessLogicQandA.GetSubUnitIDs(clickedWindow))
                                {
                                    if (!CurrentSelectedUnits.Contains(subUnitID))
                                    {
                                        CurrentSelectedUnits.Add(subUnitID);
                                    }
                                }
                            }
                        }
                    }

                    if (isValidSelection)
                    {
                        UpdateAfterChangeSelectedUnits();
                    }
                }
            }

            AdditionalItemsToSelect = null;

            return false;
        }

        private void btnRemoveSelectedUnit_Click(object sender, RoutedEventArgs e)
        {
            // The refresh runs only when the sender's ID was actually in the selection.
            if (CurrentSelectedUnits.Remove(((StepsSelectedUnit)sender).ID))
            {
                SwitchToDisplayQandAForCommonOverAllUnitsIfThereAreNoSelectedUnitsRemaining();
                UpdateAfterChangeSelectedUnits();
            }
        }

        private void btnClearSelectedUnits_Click(object sender, RoutedEventArgs e)
        {
            // Clearing always returns to common mode and then refreshes highlighting and
            // questions.
            SwitchToDisplayQandAForCommonOverAllUnits();
            UpdateAfterChangeSelectedUnits();
        }

        private void SetImageHighlightingForCurrentlySelectedUnits()
        {
            // The highlight list is a copy, so later edits to CurrentSelectedUnits do not change
            // it. A null selection passes null.
            List<Guid> windowIDsToHighightInWG = CurrentSelectedUnits == null ? null : new List<Guid>(CurrentSelectedUnits);

            SetActiveImageItems(windowIDsToHighightInWG, true);
        }

        private void UpdateAfterChangeSelectedUnits()
        {
            // Highlighting is set before all questions are refreshed for the new selection.
            SetImageHighlightingForCurrentlySelectedUnits();
            RefreshAllQuestions(true);
        }

        private void EnterConfigurationModeAfterMulling()
        {
            // The selected units are set from the mulling result before DEC mode is entered. DEC
            // mode is entered with no new-line processing, not as a first entry, and without line
            // defaults.
            SetSelectedUnitsAfterMulling();
            SetInDECMode(false, false, false, false);
        }
    }
}
