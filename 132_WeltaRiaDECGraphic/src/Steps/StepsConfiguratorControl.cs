using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Input;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows;
using System.ComponentModel;
using System.Collections;
using WeltaRia.BusinessLogic;
using ZALDETIA.CommonLibrary;

namespace WeltaRia.DECGraphic.Steps
{
    /// <summary>
    /// Class for the Steps DEC configurator, showing the questions, drawing, limitations, etc.
    /// </summary>
    public partial class StepsConfiguratorControl : UserControl, IDisposable
    {
        /// <summary>
        /// Creates a Q&A wrapper and adds it to the question panel
        /// </summary>
        private void AddQuestionControlToWrapper(StepsQuestionDisplayType displayType, QuestionInformation question, Steps.Questions.StepsQuestionWrapper questionWrapper, List<Guid> unitIDsToDisplay = null)
        {
            bool displayQAndAForSelectedUnits = DisplayingQandAForSelectedUnits();

            if (displayType == StepsQuestionDisplayType.FreeTextNumeric)
            {
                Questions.StepsQuestionFreeText freeTextControl = new Questions.StepsQuestionFreeText(_configInfo, question, WindowGroup.DataAccess.CurrentBrandID, Resources.MergedDictionaries, unitIDsToDisplay, displayQAndAForSelectedUnits);
                freeTextControl.SelectAnswer += new SelectAnswerEventHandler(FreeTextControl_SelectAnswer);
                freeTextControl.UpdateDrawingClicked += new UpdateDrawingClickedEventHandler(QuestionWrapper_UpdateDrawing);
                questionWrapper.AddContentControl(freeTextControl);
            }
            else if (displayType == StepsQuestionDisplayType.MultiChoiceLargeIcons ||
                     displayType == StepsQuestionDisplayType.MultiChoiceSmallIcons)
            {
                Questions.StepsQuestionMultichoiceControl answerList = new Questions.StepsQuestionMultichoiceControl(_productSelectionSection, _configInfo, question,
                    NumericDisplayParameters, CurrentProductTree, _computedSizeInformation, true, displayType == StepsQuestionDisplayType.MultiChoiceSmallIcons, Resources.MergedDictionaries, ParentWindow);

                DimensionList pdDimensionListUsedForListingDifference = null;
                if (ShowCustomerPriceDifferenceOnAnswers)
                {
                    // The price difference against a dimension list is prepared only for mull
                    // increment questions. The list is cloned so that listing the answers cannot
                    // change the live list.
                    if ((question.QuestionClass == QuestionClass.WidthMullIncrementQuestion ||
                        question.QuestionClass == QuestionClass.HeightMullIncrementQuestion))
                    {
                        //default Unit #1 and price as the dimension to list difference on
                        pdDimensionListUsedForListingDifference = (DimensionList)BusinessLogicQandA.GetTipToTipDimensionListForCurrentQuestion(_questionSectionInformationListForEndUserDisplay, question).Clone();
                    }
                }

                //refresh the answers
                List<Guid> currentlySelectedUnitIDs = GetCurrentlySelectedUnitsInDrawing();
                // Answers are refreshed before the handlers are attached, so any events raised
                // while refreshing are not handled here.
                answerList.RefreshQuestionAnswers(question, null, true, _clonedQuote, _currentCustomerPricing, pdDimensionListUsedForListingDifference, _currentWindowGroupCloneSnapshot, _dataAccessClone, ShowCustomerPriceDifferenceOnAnswers, currentlySelectedUnitIDs, _questionSectionInformationListForEndUserDisplay);

                answerList.SelectAnswer += new SelectAnswerEventHandler(AnswerList_SelectAnswer);
                answerList.AnswerListLostFocus += new AnswerListLostFocusEventHandler(AnswerList_AnswerListLostFocus);
                answerList.QuoteCloned += new QuoteClonedEventHandler(AnswerList_QuoteCloned);
                questionWrapper.AddContentControl(answerList);
            }
            else if (displayType == StepsQuestionDisplayType.MultiChoiceDropDown)
            {
                Questions.StepsQuestionDropDown dropDown = new Questions.StepsQuestionDropDown(question, NumericDisplayParameters, WindowGroup, _configInfo.AllDataAccess, Resources.MergedDictionaries, unitIDsToDisplay, displayQAndAForSelectedUnits);
                dropDown.SelectAnswer += new SelectAnswerEventHandler(AnswerList_SelectAnswer);
                dropDown.UpdateDrawingClicked += new UpdateDrawingClickedEventHandler(QuestionWrapper_UpdateDrawing);
                questionWrapper.AddContentControl(dropDown);
            }
            else if (displayType == StepsQuestionDisplayType.MultiChoiceRadioButtons)
            {
                Questions.StepsQuestionRadioButtons radioButtons = new Questions.StepsQuestionRadioButtons(question, NumericDisplayParameters, WindowGroup, _configInfo.AllDataAccess, Resources.MergedDictionaries, unitIDsToDisplay, displayQAndAForSelectedUnits);
                radioButtons.SelectAnswer += new SelectAnswerEventHandler(AnswerList_SelectAnswer);
                radioButtons.UpdateDrawingClicked += new UpdateDrawingClickedEventHandler(QuestionWrapper_UpdateDrawing);
                radioButtons.IsEnabled = !question.IsLocked;
                questionWrapper.AddContentControl(radioButtons);
            }
        }

        /// <summary>
        /// Handles when a new quote has been created to allow difference calculations by the listing colors
        /// </summary>
        private void AnswerList_QuoteCloned(object sender, QuoteClonedEventArgs e)
        {
            if (e.Quote != null)
            {
                // A null quote is ignored so that the last cloned quote stays in use for price
                // differences.
                _clonedQuote = e.Quote;
            }
        }

        /// <summary>
        /// Handles when the differs button is clicked on the QA wrapper
        /// </summary>
        private void QuestionWrapper_DiffersClicked(object sender, DiffersClickedEventArgs e)
        {
            //first update the differs settings
            if (e.DiffersMode == DiffersModeEnum.SetPerUnit)
            {
                // Per unit adds the question to the forced breakouts once and removes it from the
                // forced common set, so a question is never forced both ways at once.
                if (!ForceDiffersBreakoutsForQuestions.Contains(e.CurrentQuestion.UniqueIdentifier))
                {
                    ForceDiffersBreakoutsForQuestions.Add(e.CurrentQuestion.UniqueIdentifier);
                }
                ForceCommonQuestions.Remove(e.CurrentQuestion.UniqueIdentifier);

                // A per-unit width or height dimension also switches the call dimension for that
                // measurement to the breakout. Other kinds leave both flags alone.
                if (e.CurrentQuestion.Dimension != null)
                {
                    if (e.CurrentQuestion.Dimension.MeasurementKind == MeasurementTypes.Width)
                    {
                        CallWidthDimensionUsesDiffersBreakout = true;
                    }
                    else if (e.CurrentQuestion.Dimension.MeasurementKind == MeasurementTypes.Height)
                    {
                        CallHeightDimensionUsesDiffersBreakout = true;
                    }
                }
            }
            else if (ForceDiffersBreakoutsForQuestions.Contains(e.CurrentQuestion.UniqueIdentifier))
            {
                ForceDiffersBreakoutsForQuestions.Remove(e.CurrentQuestion.UniqueIdentifier);
            }
            else
            {
                ForceCommonQuestions.Add(e.CurrentQuestion.UniqueIdentifier);
            }

            //repaint the answers
            RefreshAllQuestions(true);
        }

        /// <summary>
        /// Looks at the question and other factors to determine which questions display type to use.
        /// </summary>
        /// <param name="question"></param>
        /// <returns></returns>
        private StepsQuestionDisplayType GetDisplayTypeForQuestion(QuestionInformation question, KeyValuePair<string, string>[] extraFields)
        {
            StepsQuestionDisplayType displayType = StepsQuestionDisplayType.FreeTextNumeric;

            // Width position questions always use radio buttons, even when entry by text box or an
            // answer style would say otherwise.
            if (question.QuestionClass == QuestionClass.WidthPositionQuestion)
            {
                displayType = StepsQuestionDisplayType.MultiChoiceRadioButtons;
            }
            else if (question.EnteredViaTextBox)
            {
                displayType = StepsQuestionDisplayType.FreeTextNumeric;
            }
            else
            {
                //for all other types, look at the extra fields and what the user has set
                displayType = StepsQuestionDisplayType.MultiChoiceLargeIcons;
                // Large icons are the default. When WebCPAnswerStyle appears more than once, the
                // last matching value wins. Keys and values are compared without regard to case,
                // and unknown values keep the default.
                if (extraFields != null && extraFields.Length > 0)
                {
                    foreach (KeyValuePair<string, string> extraField in extraFields)
                    {
                        if (string.Compare(extraField.Key, "WebCPAnswerStyle", true) == 0)
                        {
                            if (string.Compare(extraField.Value, "SmallIcons", true) == 0)
                            {
                                displayType = StepsQuestionDisplayType.MultiChoiceSmallIcons;
                            }
                            else if (string.Compare(extraField.Value, "TextOnlyDropDown", true) == 0)
                            {
                                displayType = StepsQuestionDisplayType.MultiChoiceDropDown;
                            }
                            else if (string.Compare(extraField.Value, "TextOnlyRadioButtons", true) == 0)
                            {
                                displayType = StepsQuestionDisplayType.MultiChoiceRadioButtons;
                            }
                        }
                    }
                }
            }

            return displayType;
        }

        #region Limitations

        private void ClearLimitationEventHanlders()
        {
            // Handlers are detached before the panel is cleared so the discarded limitation
            // controls do not stay subscribed to this control.
            if (dockPanelLimitations.Children != null && dockPanelLimitations.Children.Count > 0)
            {
                foreach (UIElement control in dockPanelLimitations.Children)
                {
                    if (control is StepsLimitation)
                    {
                        ((StepsLimitation)control).LimitationClicked -= new LimitationClickedEventHandler(LimitationControl_LimitationClicked);
                    }
                }
            }
        }

        /// <summary>
        /// When response have come back from the system, updates the limitations to the user to show the latest messages,
        /// both for limitations and hard-stops
        /// </summary>
        private void UpdateLimitations()
        {
            ClearLimitationEventHanlders();
            dockPanelLimitations.Children.Clear();
            bool hasRegularLimitations = false;
            bool hasHardStopLimitations = false;

            if (AllMessages != null && ((ArrayList)AllMessages).Count > 0)
            {
                List<StepsLimitation> regularLimitationControls = new List<StepsLimitation>();
                List<StepsLimitation> hardstopLimitationControls = new List<StepsLimitation>();

                ////clear duplicates
                HashSet<string> setSoftLimitationMessages = new HashSet<String>();
                HashSet<string> setHardLimitationMessages = new HashSet<String>();

                //loop through the messages and create the limitation controls
                foreach (Limitations limitation in (ArrayList)AllMessages)
                {
                    // Unconfigurable and unconfigurable mulling levels count as hard stops. Every
                    // other level is treated as a regular limitation.
                    if (limitation.LimitationLevel == LimitationLevels.LevelUnconfigurableMulling || limitation.LimitationLevel == LimitationLevels.LevelUnconfigurable)
                    {
                        hasHardStopLimitations = true;

                        if (!setHardLimitationMessages.Contains(limitation.Message))
                        {
                            StepsLimitation control = new StepsLimitation(limitation, false);
                            hardstopLimitationControls.Add(control);
                            setHardLimitationMessages.Add(limitation.Message);
                            control.LimitationClicked += new LimitationClickedEventHandler(LimitationControl_LimitationClicked);
                        }
                    }
                    else
                    {
                        hasRegularLimitations = true;

                        if (!setSoftLimitationMessages.Contains(limitation.Message))
                        {
                            StepsLimitation control = new StepsLimitation(limitation, false);
                            regularLimitationControls.Add(control);
                            setSoftLimitationMessages.Add(limitation.Message);
                            control.LimitationClicked += new LimitationClickedEventHandler(LimitationControl_LimitationClicked);
                        }
                    }
                }

                //now put the controls in order:
                //first the regular limitations
                if (hasRegularLimitations)
                {
                    foreach (StepsLimitation control in regularLimitationControls)
                    {
                        dockPanelLimitations.Children.Add(control);
                        DockPanel.SetDock(control, Dock.Top);
                    }
                    imageHardLimitationIcon.Visibility = Visibility.Visible;
                }
                else
                {
                    imageHardLimitationIcon.Visibility = Visibility.Collapsed;
                }

                //now the hard stops
                if (hasHardStopLimitations)
                {
                    foreach (StepsLimitation control in hardstopLimitationControls)
                    {
                        dockPanelLimitations.Children.Add(control);
                        DockPanel.SetDock(control, Dock.Top);
                    }
                    imageSoftLimitationIcon.Visibility = Visibility.Visible;
                }
                else
                {
                    imageSoftLimitationIcon.Visibility = Visibility.Collapsed;
                }
            }

            // The expander is hidden when there are no messages, including when AllMessages is
            // null or empty.
            if (hasRegularLimitations || hasHardStopLimitations)
            {
                expanderLimitations.Visibility = Visibility.Visible;
            }
            else
            {
                expanderLimitations.Visibility = Visibility.Collapsed;
            }
        }

        /// <summary>
        /// Handles when a limitation is clicked to focus to the offending question
        /// </summary>
        private void LimitationControl_LimitationClicked(object sender, LimitationClickedEventArgs e)
        {
            //get the source questions
            List<QuestionInformation> sourceQuestions = BusinessLogicDEC.FindLimitationSourceQuestions(e.Limitation, WindowGroup, _questionSectionInformationListForEndUserDisplay);

            // Only the first source question is shown. If it does not belong to a displayed step,
            // nothing happens.
            if (sourceQuestions != null && sourceQuestions.Count > 0)
            {
                //show the step associated with the first question
                StepInformation step = _stepsForEndUserDisplay.FindStepForQuestion(sourceQuestions[0]);
                if (step != null)
                {
                    // The step is selected first so that its question wrappers exist before the
                    // question is searched for.
                    SelectStep(step.ID, step.DisplayName, false);

                    //select the question
                    SelectQuestion(sourceQuestions[0]);
                }
            }
        }

        #endregion Limitations

        /// <summary>
        /// selects the specified question, then scrolls to it
        /// </summary>
        private void SelectQuestion(QuestionInformation questionToSelect)
        {
            // This flag is raised for the whole walk over the wrappers so that scroll handling can
            // tell these programmatic scrolls from user scrolls. It is lowered again at the end of
            // the walk.
            _scrollingFromAutoAdvance = true;
            foreach (UIElement control in stackPanelQuestions.Children)
            {
                if (control is Steps.Questions.StepsQuestionWrapper)
                {
                    Steps.Questions.StepsQuestionWrapper currentWrapper = (Steps.Questions.StepsQuestionWrapper)control;

                    // Questions are matched by reference, not by identifier. The instance passed
                    // in must come from the same question list the wrappers display.
                    if (currentWrapper.CurrentQuestion == questionToSelect)
                    {
                        SelectQuestionWrapper(currentWrapper, null);
                    }
                    else if (currentWrapper.CurrentQuestion.HasDiffersBreakoutQuestions)
                    {
                        //check breakout questions to see if the question is there
                        foreach (QuestionInformation breakoutQuestion in currentWrapper.CurrentQuestion.SubQuestions)
                        {
                            // Breakout questions are also matched by reference. The loop stops at
                            // the first hit, but the outer loop keeps visiting the remaining
                            // wrappers.
                            if (breakoutQuestion == questionToSelect)
                            {
                                SelectQuestionWrapper(currentWrapper, breakoutQuestion);
                                break;
                            }
                        }
                    }
                }
            }
            _scrollingFromAutoAdvance = false;
        }

        /// <summary>
        /// Selects the questionwrapper at hand, making it visible, selecting it, and focusing its child control.
        /// </summary>
        private void SelectQuestionWrapper(Steps.Questions.StepsQuestionWrapper questionWrapper, QuestionInformation breakoutQuestion)
        {
            //scroll to the item at hand
            scrollViewerAnswerList.ScrollToBottom();
            questionWrapper.BringIntoView();
            // If the header is still not visible after the first attempt, the view is reset to the
            // top and brought into view again so that focusing works.
            if (!questionWrapper.borderQuestionHeader.IsVisible)
            {
                //need to set back to the top to get the focusing to work
                scrollViewerAnswerList.ScrollToTop();
                questionWrapper.BringIntoView();
            }

            //shift focus there
            questionWrapper.Focus();
            questionWrapper.SetFocusToControl();

            //if the question has breakouts, if we have a breakout, select it, otherwise check to see if another stop should be
            //shown
            if (questionWrapper.CurrentQuestion.HasDiffersBreakoutQuestions)
            {
                if (breakoutQuestion != null)
                {
                    questionWrapper.SelectBreakoutQuestion(breakoutQuestion);
                }
                else
                {
                    // With no breakout requested, the first sub-question is the fallback. The
                    // first sub-question that auto advance stops at wins over it. With no
                    // sub-questions, null is passed on.
                    QuestionInformation selectedQuestion = null;
                    foreach (QuestionInformation subQuestion in questionWrapper.CurrentQuestion.SubQuestions)
                    {
                        if (selectedQuestion == null)
                        {
                            selectedQuestion = subQuestion;
                        }
                        if (BusinessLogicQandA.StopAtQuestionForAutoAdvance(subQuestion, true, false))
                        {
                            selectedQuestion = subQuestion;
                            break;
                        }
                    }
                    questionWrapper.SelectBreakoutQuestion(selectedQuestion);
                }
            }

            //even if we are selecting a breakout, it really is part of the main control now (since the main question is the connection point
            questionWrapper.IsAutoAdvanceQuestion = true;
        }

        /// <summary>
        /// Sets our render control back to showing the current one and not the answer one.
        /// </summary>
        private void AnswerList_AnswerListLostFocus(object sender, EventArgs e)
        {
            if (_answerShowingPreview != null)
            {
                // The timer is created once, on first use, and reused afterwards. Each start
                // restarts the 200 ms wait rather than adding another handler, so Tick is wired to
                // RedrawDefaultRenderControl only once.
                if (_previewResetTimer == null)
                {
                    // This is a Windows Forms timer, so Tick is raised on the UI thread that
                    // started it. RedrawDefaultRenderControl can then touch WPF controls without
                    // dispatching.
                    _previewResetTimer = new System.Windows.Forms.Timer();
                    _previewResetTimer.Tick += new EventHandler(RedrawDefaultRenderControl);
                    _previewResetTimer.Interval = 200;  //timeout of .2 seconds
                }
                // This is cleared before every start so that a tick from this lost-focus path
                // resets the preview unless something sets the flag again before the 200 ms pass.
                _ignorePreviewResetTimer = false;
                _previewResetTimer.Start();
            }
        }

        /// <summary>
        /// On a free text control, this is called if the user clicks to select the text that was
        /// entered.   So we apply the text in the text box.
        /// Returns whether the text entry was successful or not.
        /// </summary>
        private bool FreeTextControl_SelectAnswer(object sender, SelectAnswerEventArgs e)
        {
            _numAnswerClicks += 1;

            return HandleAcceptTextEntry(e.Question, e.AnswerText);
        }

        /// <summary>
        /// Handles applying the text entered to the question at hand
        /// Returns whether the text was successfully entered or not
        /// </summary>
        private bool HandleAcceptTextEntry(QuestionInformation question, string answerText)
        {
            List<SelectableUnitInformation> startingUnits = null;
            // Selectable units are captured before the answer is applied so the update can compare
            // against the units that existed beforehand.
            if (DisplayingQandAForSelectedUnits() && !DisplayOnlyQAndAWithLimitationsOrHardStopsForNewlyMulledUnits)
            {
                startingUnits = BusinessLogicQandA.GetSelectableUnits(WindowGroup, CurrentSelectedUnits, false);
            }

            bool success = true;
            // Whether the question was unanswered is taken before the answer is applied.
            // Afterwards it would always read as answered. It decides whether auto advance may
            // jump to the end.
            bool questionWasUnanswered = question.IsUnanswered();
            try
            {
                // This snapshot lets auto advance find the question again after the update
                // rebuilds the list. It is reset to null in the finally block even when applying
                // fails.
                _questionBeingAnswered = new QuestionInformationForReselection(question, _questionSectionInformationListForEndUserDisplay);

                //track how long it takes to apply an answer
                using (ParadigmPerformanceDisposable performanceObject = new ParadigmPerformanceDisposable(_configInfo.ParadigmPerformanceList, "AcceptTextEntry:" + question.QuestionText, "How long it took to apply an answer for a question"))
                {
                    //now check business logic
                    DateTime functionStartTimeForPerformanceData = DateTime.Now;
                    ZALDETIA.CommonLibrary.PerformanceData.TimedInfoOperation boTimedInfoOperation = ZALDETIA.CommonLibrary.PerformanceData.TimedInfoOperation.noop;

                    //these are boolean values coming back that tell us what steps need to be taken
                    if (_configInfo.ConfiguratorAppConfig.CanViewQAScriptHistory)
                    {
                        ConfigurationSessionHelper.ClearAllQAHistoryLogs(WindowGroup);
                    }

                    //product Selections are handled by something different
                    if (question.QuestionClass == QuestionClass.ProductSelectionQuestion)
                    {
                        //Now handle the selections for the Non PNS questions
                        BaseAnswerControlWPF noAnswerControl = null;
                        HandleProductSelectionSelected(noAnswerControl, answerText, false, question);
                    }
                    else
                    {
                        bool replaceAllRenderGraphics;
                        string TargetDimension;
                        bool needScriptThingsCloned = AttemptSaveTextEntry(question, answerText, out replaceAllRenderGraphics, out TargetDimension, ref boTimedInfoOperation);

                        // Success is false only when the business logic reports nothing to
                        // reclone. Product selection answers always count as success unless they
                        // throw.
                        if (needScriptThingsCloned)
                            UpdateTheWorld(replaceAllRenderGraphics, true, false, true, TargetDimension, null, startingUnits);
                        else
                            success = false;
                    }
    
                    // Auto advance also runs when the text was not accepted. It is skipped only if
                    // an exception is thrown.
                    AutoAdvanceNextQuestion(questionWasUnanswered, _questionBeingAnswered);

                    //see if we need to track how long it took on the db
                    if (CanRecordPerformanceData && boTimedInfoOperation != ZALDETIA.CommonLibrary.PerformanceData.TimedInfoOperation.noop)
                    {
                        ZALDETIA.CommonLibrary.PerformanceData.AddPerformanceDataStatic.AddPerformanceDataObject.InsertConfiguratorPerformanceRecordTimed(functionStartTimeForPerformanceData, DateTime.Now, boTimedInfoOperation, true, ZALDETIA.CommonLibrary.ConfiguratorTypes.DECGraphic, "", _configInfo.ConfiguratorAppObject.ConfiguratorSessionID, true, WindowGroup.DataAccess.CurrentBrandID);
                    }
                }
               

            }
            catch (Exception ex)
            {
                // Exceptions are shown to the user and reported as a failed entry instead of
                // propagating to the text control.
                ParentWindow.DisplayErrorHandlerForm(ex);
                success = false;
            }
            finally
            {
                _questionBeingAnswered = null;
            }

            return success;
        }

        /// <summary>
        /// For a text answer, performs business logic to add the answer.
        /// Returns whether we are done applying business logic and need to replace all the render graphics, etc
        /// </summary>
        private bool AttemptSaveTextEntry(QuestionInformation question, string answerText, out bool ResetGrilleTruncation, out string TargetDimension, ref ZALDETIA.CommonLibrary.PerformanceData.TimedInfoOperation eTimedInfoOperation)
        {
            TargetDimension = null;
            bool needScriptThingsCloned = false;
            bool dimensionChanged = false;
            ResetGrilleTruncation = false;

            // Edits are tracked for a global change when this is a subconfigurator or when Q&A is
            // shown for the selected units only.
            bool trackingEditsForGlobalChange = IsSubconfigurator || DisplayingQandAForSelectedUnits();
            Cursor oldCursor = Mouse.OverrideCursor;

            // The wait cursor is put back in the finally block, so a failure in the business logic
            // does not leave the cursor stuck.
            Mouse.OverrideCursor = Cursors.Wait;
            try
            {
                //track edits for quotes
                if (question != null)
                {
                    // The edit is recorded before the answer is applied, so the tracked change
                    // reflects what the user entered even if applying it then throws.
                    ConfigurationSessionHelper.TrackEditsForGlobalChanges(_configInfo.UserConfigurationChanges, _configInfo.AllDataAccess, question, true, answerText, false, null, WindowGroup, trackingEditsForGlobalChange, false);
                }

                BusinessLogic.BusinessLogicQandA.ApplyTextNonProductSelectionAnswer(
                    question,
                    answerText,
                    ref needScriptThingsCloned,
                    ref ResetGrilleTruncation,
                    ref eTimedInfoOperation,
                    ref TargetDimension,
                    BusinessLogicQandA.GetTipToTipDimensionListForCurrentQuestion(_questionSectionInformationListForEndUserDisplay, question),
                    WindowGroup,
                    NumericDisplayParameters,
                    ForceDiffersBreakoutsForQuestions,
                    BusinessLogicWrapping,
                    GetWrappingIndexForQuestion(question),
                    ref dimensionChanged,
                    AnsweredBy.Configurator,
                    ForceCommonQuestions);

            }
            finally
            {
                Mouse.OverrideCursor = oldCursor;
            }
            // True means the business logic changed the configuration and the caller must rebuild
            // everything through UpdateTheWorld.
            return needScriptThingsCloned;
        }

        /// <summary>
        /// Hits an answer list control and seletects the answer.
        /// Returns whether the selection was successful.
        /// </summary>
        private bool AnswerList_SelectAnswer(object sender, SelectAnswerEventArgs e)
        {
            _numAnswerClicks += 1;

            SelectAnswer(e.SelectedAnswer, e.ClearAnswers, e.Question);

            return true;
        }

        /// <summary>
        /// Performs the BL to select an answer from the specified answerlist
        /// </summary>
        private void SelectAnswer(ISelectedAnswerWPF sourceAnswer, bool clearAnswers, QuestionInformation question)
        {
            try
            {
                List<SelectableUnitInformation> startingUnits = null;
                if (DisplayingQandAForSelectedUnits() && !DisplayOnlyQAndAWithLimitationsOrHardStopsForNewlyMulledUnits)
                {
                    startingUnits = BusinessLogicQandA.GetSelectableUnits(WindowGroup, CurrentSelectedUnits, false);
                }

                bool questionWasUnanswered = question.IsUnanswered();

                _questionBeingAnswered = new QuestionInformationForReselection(question, _questionSectionInformationListForEndUserDisplay);

                //track how long it takes to apply an answer
                ZALDETIA.CommonLibrary.ParadigmPerformance pp = null;
                // A performance counter is started only for a real answer that has a tag and when
                // there is a list to record it in. Clear-answers requests are not timed.
                if (_configInfo.ParadigmPerformanceList != null && !clearAnswers &&
                    question != null && sourceAnswer != null && sourceAnswer.AnswerTag != null)
                {
                    string operationString = "SelectAnswer:" + question.QuestionText + ":" + sourceAnswer.AnswerTag.AnswerText;
                    pp = _configInfo.ParadigmPerformanceList.AddCounter(operationString, "How long it took to apply an answer for a question");
                    pp.Start();
                }

                //manage the enabled state of the "Clear Answers" buttons
                ConfigurationHelper.SetupClearAnswersButton(new ClearAnswersButtonSetupParams(clearAnswers, IsSubconfigurator, false, Context, _configInfo.ReadOnly, _configInfo.UsingProductList), buttonClearAnswers);

                //now check business logic
                ZALDETIA.CommonLibrary.PerformanceData.TimedInfoOperation boTimedInfoOperation = ZALDETIA.CommonLibrary.PerformanceData.TimedInfoOperation.noop;
                DateTime functionStartTimeForPerformanceData = DateTime.Now;
                DateTime functionEndTimeForPerformanceData = DateTime.Now;

                //these are bools coming back that tell us what steps need to be taken
                bool needScriptThingsCloned = false;
                bool supersedingCAEsEncountered = false;
                bool dimensionChanged = false;
                bool trackingEditsForGlobalChange = IsSubconfigurator || DisplayingQandAForSelectedUnits();
                Cursor oldCursor = Mouse.OverrideCursor;
                Mouse.OverrideCursor = Cursors.Wait;
                bool answerSelected = false;
                if (sourceAnswer != null)
                {
                    // The selected state is read before the business logic runs. It is used later
                    // to choose whether UpdateTheWorld gets the flag that is passed as
                    // !answerSelected.
                    answerSelected = sourceAnswer.Selected;
                }
                string TargetDimension = null;
                //track edits for quotes
                if (sourceAnswer != null && question != null)
                {
                    ConfigurationSessionHelper.TrackEditsForGlobalChanges(_configInfo.UserConfigurationChanges, _configInfo.AllDataAccess, question, false, null, sourceAnswer.Selected, sourceAnswer.AnswerTag, WindowGroup, trackingEditsForGlobalChange, false);
                }

                if (_configInfo.ConfiguratorAppConfig.CanViewQAScriptHistory)
                {
                    ConfigurationSessionHelper.ClearAllQAHistoryLogs(WindowGroup);
                }

                try
                {
                    //see what was selected
                    if (clearAnswers)
                    {
                        boTimedInfoOperation = HandleProductSelectionSelected(sourceAnswer, null, true, question);
                    }
                    else if (sourceAnswer.AnswerTag.TreeNode != null ||
                            ((sourceAnswer.AnswerTag.ProductTreeImageKind.HasValue && sourceAnswer.AnswerTag.ProductTreeImageKind.Value == WeltaRia.Data.ProductTreeImageType.TreeNode) ||
                             (question.QuestionClass == QuestionClass.ProductSelectionQuestion ||
                              question.QuestionClass == QuestionClass.WindowGroupMenuQuestion ||
                              question.QuestionClass == QuestionClass.FavoritesQuestion ||
                              question.QuestionClass == QuestionClass.WidthPositionQuestion)))
                    {
                        boTimedInfoOperation = HandleProductSelectionSelected(sourceAnswer, null, false, question);
                    }
                    else if (sourceAnswer.AnswerTag.ProductTreeImageKind.HasValue && sourceAnswer.AnswerTag.ProductTreeImageKind.Value == WeltaRia.Data.ProductTreeImageType.QuickCode)
                    {
                        WeltaRia.Data.QuickCodeInTree quickCode = (WeltaRia.Data.QuickCodeInTree)sourceAnswer.AnswerTag.ProductTreeImage;
                        PerformQuickCode(quickCode.QuickCode);
                    }
                    else if (question.QuestionClass == QuestionClass.SetFavoritesForProductsQuestion)
                    {
                        // Only a positive favourite ID is loaded. A null or zero ID does nothing.
                        int? myFavoriteID = sourceAnswer.AnswerTag.IntID;
                        if (myFavoriteID != null && myFavoriteID > 0)
                        {
                            ZALDETIA.CommonLibrary.Favorite favorite = _configInfo.CenterpointApplicationObject.DataAccess.GetUserFavorite(myFavoriteID.Value, true);
                            ConvertMyFavoriteToWindowGroup(favorite);
                        }
                    }
                    else
                    {
                        BusinessLogic.BusinessLogicQandA.ApplyMultiChoiceNonProductSelectionAnswer(
                            sourceAnswer.AlternateQuestionSource == null ? question : sourceAnswer.AlternateQuestionSource,
                            sourceAnswer.AnswerTag,
                            ref needScriptThingsCloned,
                            ref supersedingCAEsEncountered,
                            ref dimensionChanged,
                            ref boTimedInfoOperation,
                            ref TargetDimension,
                            BusinessLogicQandA.GetTipToTipDimensionListForCurrentQuestion(_questionSectionInformationListForEndUserDisplay, question),
                            WindowGroup,
                            NumericDisplayParameters,
                            ForceDiffersBreakoutsForQuestions,
                            BusinessLogicWrapping,
                            GetWrappingIndexForQuestion(question),
                            AnsweredBy.Configurator,
                            ForceCommonQuestions);
                    }


                    if (sourceAnswer != null)
                    {
                        ConfigurationSessionHelper.PerformCustomLogicForAnswerSelection(sourceAnswer.AnswerTag, WindowGroup, question, _configInfo, ref needScriptThingsCloned);
                    }
                    // The end time is taken right after the business logic, so it covers only the
                    // business logic when TimeBusinessLogicOnlyForPerformanceData is set.
                    functionEndTimeForPerformanceData = DateTime.Now;
                }
                catch (Exception ex)
                {
                    // Errors from the business logic are shown, and the method goes on to reset
                    // the preview and run auto advance.
                    ParentWindow.DisplayErrorHandlerForm(ex);
                }
                finally
                {
                    Mouse.OverrideCursor = oldCursor;
                }

                //if we are done applying BL, then time to replace all the render graphics, etc
                if (needScriptThingsCloned)
                {
                    UpdateTheWorld(dimensionChanged, true, false, !answerSelected, TargetDimension, null, startingUnits);
                }
                else
                {
                    //regardless, we need to reset back the default render control as needed
                    if (_answerShowingPreview != null)
                        RedrawDefaultRenderControl(null, null);
                }

                //see if we need to track how long it took on the db
                if (CanRecordPerformanceData && boTimedInfoOperation != ZALDETIA.CommonLibrary.PerformanceData.TimedInfoOperation.noop)
                {
                    //in some configurators we don't want rendering, graphic replacing, etc. to get caught up in our tracking
                    if (!_configInfo.ConfiguratorAppObject.AppConfig.TimeBusinessLogicOnlyForPerformanceData)
                    {
                        functionEndTimeForPerformanceData = DateTime.Now;
                    }
                    ZALDETIA.CommonLibrary.PerformanceData.AddPerformanceDataStatic.AddPerformanceDataObject.InsertConfiguratorPerformanceRecordTimed(functionStartTimeForPerformanceData, functionEndTimeForPerformanceData, boTimedInfoOperation, true, ZALDETIA.CommonLibrary.ConfiguratorTypes.DECGraphic, "", _configInfo.ConfiguratorAppObject.ConfiguratorSessionID, true, WindowGroup.DataAccess.CurrentBrandID);
                }

                //If auto advance is enabled, advance to the next question.
                AutoAdvanceNextQuestion(questionWasUnanswered, _questionBeingAnswered);

                // The counter is stopped after auto advance, so it covers that time as well.
                if (pp != null)
                {
                    pp.Stop();
                }
            }
            finally
            {
                // The reselection snapshot lives only while this answer is being applied.
                _questionBeingAnswered = null;
            }
        }

        /// <summary>
        /// If auto advance is enabled, advance to the next question.
        /// </summary>
        private void AutoAdvanceNextQuestion(bool advanceToEndIfNoStops, QuestionInformationForReselection startingQuestion)
        {
            // Nothing happens unless step auto advance is turned on in the configurator settings.
            if (!_configInfo.ConfiguratorAppConfig.StepAutoAdvance)
                return;
            _scrollingFromAutoAdvance = true;

            // The question answered is looked up again in the display list, because answering can
            // rebuild the question objects. The original reference may no longer be on screen.
            QuestionInformationForReselection changedQuestion = QuestionSectionInformation.FindQuestionForReselect(startingQuestion, _questionSectionInformationListForEndUserDisplay);

            bool findSelectionBeforeAdvance = false;
            foreach (UIElement control in stackPanelQuestions.Children)
            {
                if (control is Steps.Questions.StepsQuestionWrapper)
                {
                    Steps.Questions.StepsQuestionWrapper currentWrapper = (Steps.Questions.StepsQuestionWrapper)control;


                    // This check comes before the end-of-panel check, so a real stop after the
                    // answered question wins over jumping to the end.
                    if (findSelectionBeforeAdvance && BusinessLogicQandA.StopAtQuestionForAutoAdvance(currentWrapper.CurrentQuestion, true, false))
                    {
                        //start at the first question after the selected question that auto advance stops at, and select it.
                        SelectQuestionWrapper(currentWrapper, null);
                        break;
                    }

                    //determine how many items at the bottom of the panel to look at for the
                    //end question
                    int bottomItemsToCheck = 1;
                    if (buttonNextStep.Visibility == Visibility.Visible || IsSubconfigurator)
                    {
                        bottomItemsToCheck++;
                    }

                    // This branch is for an answered breakout: its parent wrapper scans the
                    // sub-questions after the changed one for the next stop.
                    if (changedQuestion != null && changedQuestion.ParentQuestion != null && changedQuestion.ParentQuestion == currentWrapper.CurrentQuestion)
                    {
                        //If the altered question is a parent with differs breakouts other question could have stops
                        if (currentWrapper.CurrentQuestion.HasDiffersBreakoutQuestions)
                        {
                            bool findSelectedQuestionBeforeBreakoutAdvance = false;
                            foreach (QuestionInformation subQuestion in currentWrapper.CurrentQuestion.SubQuestions)
                            {
                                if (findSelectedQuestionBeforeBreakoutAdvance && BusinessLogicQandA.StopAtQuestionForAutoAdvance(subQuestion, true, false))
                                {
                                    //start at the first question after the selected question that auto advance stops at, and select it.
                                    SelectQuestionWrapper(currentWrapper, subQuestion);
                                    break;
                                }

                                //once we find the changed question, we'll start searching for stops
                                if (changedQuestion.SelectedQuestion == subQuestion)
                                {
                                    findSelectedQuestionBeforeBreakoutAdvance = true;
                                    findSelectionBeforeAdvance = true;
                                }
                            }
                        }

                        // If this parent was already the auto-advance wrapper, the search ends
                        // here so later wrappers are not selected.
                        if (currentWrapper.IsAutoAdvanceQuestion)
                            break;
                    }
                    else if (advanceToEndIfNoStops && stackPanelQuestions.Children.IndexOf(control) == stackPanelQuestions.Children.Count - bottomItemsToCheck)
                    {
                        //stop searching once we hit the last item that should be an auto advance
                        if (buttonNextStep.Visibility == Visibility.Visible)
                        {
                            buttonNextStep.BringIntoView();
                        }
                        else if (this.buttonCancelMull.Visibility == Visibility.Visible)
                        {
                            buttonCancelMull.BringIntoView();
                        }
                        else
                        {
                            SelectQuestionWrapper(currentWrapper, null);
                        }
                    }
                    else if (changedQuestion != null && changedQuestion.SelectedQuestion != null && changedQuestion.SelectedQuestion == currentWrapper.CurrentQuestion)
                    {
                        //if you have changed the REason, next questions should become the best choices and stops henceforth should be honored
                        findSelectionBeforeAdvance = true;
                    }

                }
            }
            _scrollingFromAutoAdvance = false;
        }

        /// <summary>
        /// Responsible for setting the drawingCanvas back to the _defaultRenderControl in
        /// the main window and hiding the answer preview control if needed.  Gets called when moving between
        /// answers that have previews (small tile icons) and when the users moves off the question at hand.
        /// </summary>
        private void RedrawDefaultRenderControl(object source, EventArgs e)
        {
            // The timer is stopped first so it fires at most once per start, whether the reset
            // came from the tick or from a direct call.
            if (_previewResetTimer != null)
                _previewResetTimer.Stop();

            if (_answerShowingPreview != null)
            {
                // A tick from the timer passes a non-null source, so it is ignored while
                // _ignorePreviewResetTimer is set. A direct call passes a null source, as
                // SelectAnswer does, and always resets the preview.
                if (!(source != null && _ignorePreviewResetTimer))
                {
                    //set back to our default render control
                    SetShowingPreview(false);				
                }
            }
        }

        private int GetWrappingIndexForQuestion(QuestionInformation question)
        {
            int wrappingIndex = 0;

            if (question.QuestionClass == QuestionClass.WidthMullSizerWrappingQuestion ||
                question.QuestionClass == QuestionClass.HeightMullSizerWrappingScreenAndGrilleQuestion ||
                question.QuestionClass == QuestionClass.HeightMullSizerWrappingGrilleQuestion)
            {
                // Wrapping sizer questions in a wrapping subconfigurator take the index from the
                // subconfigurator context. Otherwise they take the question's own index. Every
                // other question uses 0.
                if (Context == ConfigurationSessionContexts.SubconfigWrapping)
                {
                    wrappingIndex = SubconfiguratorContextInformation.WrappingIndex;
                }
                else if (question.WrappingIndex != null)
                {
                    wrappingIndex = question.WrappingIndex.Value;
                }
            }

            return wrappingIndex;
        }

        /// <summary>
        /// Convert my favorite to a window group and call set window group and remove the window group from my favorite
        /// </summary>
        private void ConvertMyFavoriteToWindowGroup(ZALDETIA.CommonLibrary.Favorite favorite)
        {
            if (_configInfo.CenterpointApplicationObject != null)
            {
                //get the window group for the favorite
                AWindowGroup tmpWindowGroup = WindowGroup;
                string limitationMessage = string.Empty;
                // A true result means the favourite is invalid. The window group is replaced only
                // when it is valid.
                bool favoriteInvalid = AddFormBusinessLogic.ConvertMyFavoriteToWindowGroup(favorite, ref tmpWindowGroup, ref limitationMessage, _configInfo.Token);
                if (favoriteInvalid == false)
                {
                    //set the current window group's base number
                    tmpWindowGroup.BaseNumber = NextLIM.Number;

                    //build the limitation message based on the update message that we got back.  We had to do this because we need to update the quote information which
                    //is stored in the windowgroup
                    BuildLimitationMessageFromPKUpdateMessage(limitationMessage);

                    //now set the new window group
                    SetWindowGroup(tmpWindowGroup, false);

                    //set the current brand ID to the favorite's brand id
                    SetCurrentConfigurationBrandID(favorite.BrandID);

                    //expand the quote to show all of the window groups
                    SetInDECMode(true, true, false, true, null);

                    _useMyFavoriteToConfigureLine = true;
                }

                // For an invalid favourite, the current window group is left as it was and the
                // user is told instead.
                if (favoriteInvalid)
                {
                    string strMyFavName = _configInfo.CenterpointApplicationObject.AppConfig.MyFavoritesNameSingular;
                    System.Windows.MessageBox.Show(string.Format(BusinessLogic.Resources.Strings.ThisFavoriteIsNotValidForTheCurrentQuote, strMyFavName), DecGraphicResources.Strings.Invalid + " " + strMyFavName, MessageBoxButton.OK);
                }
            }
        }
    }
}
