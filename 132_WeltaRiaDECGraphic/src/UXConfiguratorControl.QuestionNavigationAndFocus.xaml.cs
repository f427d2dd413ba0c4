/*
 * Runs the mulling flow that starts when a windowset is chosen, and moves keyboard and mouse focus
 * among question and answer controls. The mulling handler may first show a modal unit-information
 * dialog. It then runs either the left/right stacking path, which uses the stacking-rules form, or
 * the side-by-side stacking path. After either path it returns the control to post-stacking DEC
 * mode. Question navigation walks the top-level sections in stackPanelAccordion forward or
 * backward and asks BusinessLogicQandA where auto-advance should stop. The mouse and focus
 * handlers share the fields m_oMouseDownImage, m_oCurrentlyFocusedImage, m_oAnswerShowingPreview
 * and the preview reset timer, so a press, a focus change and a drawing preview each follow the
 * earlier event that set those fields.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.IO;
using System.Reflection;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Markup;
using System.Windows.Input;
using System.Windows.Media.Effects;

using WeltaRia.BusinessLogic;
using WeltaRia.UI;

using System.ComponentModel;
using System.Windows.Controls.Primitives;


namespace WeltaRia.DECGraphic
{
    using Point = System.Windows.Point;

    /// <summary>
    /// Interaction logic for UXConfiguratorControl.xaml
    /// </summary>
    public partial class UXConfiguratorControl : System.Windows.Controls.UserControl, IUnitIsCompleteDisplayHost
    {
        #region Event Handlers
        /// <summary>
        /// Adds the chosen windowset to the mull through the workflow set on
        /// CurrentProductTree.MullingWorkflow. Any workflow other than LHRHMulling or
        /// SideBySideStacking throws NotSupportedException. If the unit dialog or the
        /// stacking-rules form is cancelled, the method stops before stacking, and in some of these
        /// cases it removes the windowset from WindowGroup again.
        /// </summary>
        private void HandleWindowsetSelectedForMulling(AWindowset chosenWindowSet)
        {
            // This flag is fixed at true, so VisibleLayoutQuestions always receives false here and
            // the dialog always gets singleSiteMode false.
            bool useLayoutQuestions = true;

            //BEFORE mulling begins, ask unit questions
            if (chosenWindowSet.ShowLayoutQuestions && chosenWindowSet.VisibleLayoutQuestions(!useLayoutQuestions) > 0)
            {
                // A new StandardList is handed to the dialog instead of any list the caller holds.
                var mockUnQuestionList = new StandardList();
                bool editMode = false;
                bool singleSiteMode = !useLayoutQuestions;
                AWindowset assessmentWindowset = null;
                // Only when assessment mulling is enabled is the first windowset of the
                // nomenclature assessment group used as the source for a preselected number-wide
                // answer. Otherwise the source stays null and FindNumberWideFromAssessment returns
                // null.
                if (EnableAssessmentMulling)
                {
                    assessmentWindowset = GetAssessmentWindowGroup(TQWinAssessmentTypes.Nomenclature).WindowSets[0];
                }
                // The WinForms dialog is disposed by the using block. Any result other than OK
                // ends the whole mulling flow before any stacking setup runs.
                using (System.Windows.Forms.Form UnitInformation = new UnitInformation(chosenWindowSet, mockUnQuestionList, editMode, singleSiteMode, Configuration.FormIcon, Configuration.ConfiguratorAppObject, FindNumberWideFromAssessment(chosenWindowSet, assessmentWindowset)))
                {
                    UnitInformation.ShowInTaskbar = false;
                    if (UnitInformation.ShowDialog() != System.Windows.Forms.DialogResult.OK)
                    {
                        return;
                    }
                }
            }

            if (CurrentProductTree.MullingWorkflow == MullingWorkflows.LHRHMulling)
            {
                Mull oNearMull = null;
                BeforeStackingRulesDisplayedParameters oBeforeStackingRulesDisplayedParameters = null;
                // Setup fills oNearMull and the display parameters through out arguments. The form
                // below and every stacking call after it use these values, so setup must run
                // first.
                AddFormBusinessLogic.PerformStackingSetup(this.WindowGroup, chosenWindowSet, CurrentProductTree.LowerWindowset, out oNearMull, out oBeforeStackingRulesDisplayedParameters);

                // The form is built even when it will never be shown, because its eWideType and
                // DialogResult drive the stacking choice below. Tolerance is set to sixty-fourths.
                WeltaRia.UI.StackingRules oForm = new WeltaRia.UI.StackingRules(chosenWindowSet, oNearMull, Configuration.ConfiguratorAppConfig, new BusinessLogic.NumericDisplayParameters(this.Configuration.DisplayMeasurementType, this.NumericDisplayParameters.BackendMeasurementType, CommonFunctions.GetTolerance(ZALDETIA.CommonLibrary.MeasurementTypesFractionTolerance.SixtyFour)), oBeforeStackingRulesDisplayedParameters);
                oForm.Icon = this.Configuration.FormIcon;

                //Show the form only when not hidden and when there is a choice that needs to be made
                if ((!this.Configuration.ConfiguratorAppConfig.HideStackingRules) && oForm.UserHasChoices())
                {
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default;
                    oForm.ShowInTaskbar = false;
                    oForm.ShowDialog();
                }
                // When the form was not shown, its DialogResult keeps the WinForms default of
                // None, which is not Cancel. Stacking then goes ahead with the form's default wide
                // type, and only an explicit cancel takes the removal branch.
                if (oForm.DialogResult != System.Windows.Forms.DialogResult.Cancel)
                {
                    // The previous override cursor is saved so the finally block can restore it
                    // even if stacking throws.
                    Cursor oOldCursor = Mouse.OverrideCursor;
                    Mouse.OverrideCursor = Cursors.Wait;

                    try
                    {
                        StackingTypes eUWideStackingFlow = this.AddFormBusinessLogic.GetStackingLogicFlow(chosenWindowSet, oForm.eWideType);
                        // TraditionalStacking always stacks one wide. MullX2Wide uses the lower
                        // windowset's NumberWide, so a lower unit three wide passes 3.
                        if (eUWideStackingFlow == StackingTypes.TraditionalStacking || eUWideStackingFlow == StackingTypes.MullX2Wide)
                        {
                            this.AddFormBusinessLogic.DoMullXWide(this.WindowGroup, this.CurrentProductTree.LowerWindowset, eUWideStackingFlow == StackingTypes.TraditionalStacking ? 1 : this.CurrentProductTree.LowerWindowset.NumberWide, chosenWindowSet, oNearMull, oBeforeStackingRulesDisplayedParameters, true, AnsweredBy.User);
                        }
                        else if (eUWideStackingFlow == StackingTypes.Custom)
                        {
                            // If the custom dialog returns false, the chosen windowset is taken
                            // out of the group and the method returns. The finally block still
                            // restores the WPF override cursor, and the WinForms cursor is reset
                            // by hand. Post-stacking logic and the context change are skipped on
                            // this path.
                            if (!ConfigurationHelper.DoCustom(this.Configuration, this.AddFormBusinessLogic, oBeforeStackingRulesDisplayedParameters, this.NumericDisplayParameters, false))
                            {
                                this.WindowGroup.WindowSets.Remove(chosenWindowSet);
                                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default;
                                return;
                            }
                        }
                        // Post-stacking logic runs for every flow that reaches this point,
                        // including a flow that matches none of the three stacking types.
                        this.AddFormBusinessLogic.RunPostStackingLogic(this.WindowGroup, chosenWindowSet);
                    }
                    finally
                    {
                        Mouse.OverrideCursor = oOldCursor;
                    }

                    // The stacking flag is cleared and the session context is switched before the
                    // buttons are refreshed and DEC mode is left.
                    this.WindowGroup.StackingInProgress = false;
                    Context = BusinessLogic.ConfigurationSessionContexts.ConfiguratorPostStacking;
                    UpdateCloseButtonText();
                    ShowOrHideAdditionalButton();

                    // The IDs of the windows and the mull in the chosen windowset are passed on so
                    // DEC mode can work with the newly stacked pieces.
                    List<Guid> lWindowsAndMull = WeltaRia.BusinessLogic.BusinessLogicDEC.GetWindowsAndMullIDsForWindowset(chosenWindowSet);
                    SetInDECMode(false, lWindowsAndMull, false, false, false);
                }
                else
                {
                    // A cancelled stacking-rules form takes the chosen windowset back out of the
                    // window group.
                    this.WindowGroup.WindowSets.Remove(chosenWindowSet);
                }
            }
            else if (CurrentProductTree.MullingWorkflow == MullingWorkflows.SideBySideStacking)
            {
                // The wait cursor is restored in finally whatever PerformSideBySideStackingLogic
                // returns or throws.
                Cursor oOldCursor = Mouse.OverrideCursor;
                Mouse.OverrideCursor = Cursors.Wait;
                try
                {
                    //Perform the actual stacking
                    if (ConfigurationHelper.PerformSideBySideStackingLogic(chosenWindowSet, false, -1, CurrentProductTree.SelectedMullingSites, false, null,
                        BeforeStackingRulesDisplayedParameters.StackingRulesMode.Unknown, AddFormBusinessLogic, WindowGroup, Configuration,
                        NumericDisplayParameters))
                    {
                        // These steps run only when side-by-side stacking reports success. On
                        // failure the windowset is not removed here and the context is unchanged.
                        WindowGroup.StackingInProgress = false;
                        Context = BusinessLogic.ConfigurationSessionContexts.ConfiguratorPostStacking;
                        UpdateCloseButtonText();
                        ShowOrHideAdditionalButton();

                        LimitationList failedLimits = null;
                        // Nomenclature is copied from the assessment only when an assessment group
                        // exists, differs from the group being edited, and holds at least one
                        // windowset.
                        if (AssessmentWindowGroup != null && this.WindowGroup != AssessmentWindowGroup && AssessmentWindowGroup.WindowSets.Count > 0)
                        {
                            // Mull window groups are recalculated before nomenclature is applied.
                            // The last argument of ApplyNomenclature is the index of the last
                            // windowset in WindowGroup.
                            WindowGroup.CalcMullWindowGroups(false);
                            UpdateLayoutQuestionList failedLQList = null;
                            WeltaRia.Data.QAPairList failedQAPairs;
                            DimensionList failedDimensions;
                            BusinessLogicNomenclature.ApplyNomenclature(AssessmentWindowGroup, WindowGroup, false, out failedQAPairs, out failedDimensions, out _, ref failedLQList, true, null, null, NomenclatureRoles.LoadedFrom, null, false, WindowGroup.WindowSets.Count - 1);
                            // Dimensions and question/answer pairs that could not be applied
                            // become limitations. Those limitations are handed to SetInDECMode
                            // below, and failedLimits stays null when this block is skipped.
                            WeltaRia.BusinessLogic.BusinessLogicDEC.ConstructFailedNomenclatureLimitations(AssessmentWindowGroup, failedDimensions, failedQAPairs, ref failedLimits);
                            chosenWindowSet.SourceAssessment = TQWinAssessmentTypes.Nomenclature;//Windows saved from the nomenclature assessment keep the nomenclature status.
                        }

                        List<Guid> lWindowsAndMull = BusinessLogicDEC.GetWindowsAndMullIDsForWindowset(chosenWindowSet);
                        SetInDECMode(false, lWindowsAndMull, false, false, false, null, failedLimits);
                    }
                }
                finally
                {
                    Mouse.OverrideCursor = oOldCursor;
                }
            }
            else
            {
                throw new NotSupportedException();
            }
        }

        /// <summary>
        /// Returns the target's unit-wide-number answer whose FloatValue exactly equals the
        /// FloatValue of the source's current answer. For example, if the source is answered as 2
        /// wide, the target answer with value 2 is returned. A null is returned whenever either
        /// windowset, either question, the source answer or a matching target answer is missing.
        /// </summary>
        private Answer FindNumberWideFromAssessment(AWindowset target, AWindowset source)
        {
            if (target == null || source == null)
                return null;
            var sourceWideQuestion = GetNumberWideQuestion(source);
            if (sourceWideQuestion == null)
                return null;
            var targetWideQuestion = GetNumberWideQuestion(target);
            if (targetWideQuestion == null)
                return null;
            var sourceWideAnswer = sourceWideQuestion.CurrentAnswer;
            if (sourceWideAnswer == null)
                return null;
            foreach (Answer answer in targetWideQuestion.Answers)
            {
                if (sourceWideAnswer.FloatValue == answer.FloatValue)
                    return answer;
            }
            return null;
        }

        /// <summary>
        /// Returns the first layout question of type UnitWideNumberOf in list order, or null if
        /// there is none.
        /// </summary>
        private Question GetNumberWideQuestion(AWindowset windowset)
        {
            foreach (Question question in windowset.LayoutQuestions)
            {
                if (question.LayoutQuestionType == LayoutQuestionTypes.UnitWideNumberOf)
                    return question;
            }
            return null;
        }

        /// <summary>
        /// For a windowset cut-out width question, collects the dimensions of every cut-out width
        /// question in the dimensions section that belongs to the same windowset. For a window
        /// cut-out width question, it collects every window cut-out width dimension in that section
        /// whatever its windowset. Any other question class gives an empty list.
        /// </summary>
        private DimensionList GetTipToTipDimensionList(QuestionControlWPF questionInformation)
        {
            DimensionList dimensions = new DimensionList();
            if (questionInformation.QuestionInfo.QuestionClass == WeltaRia.BusinessLogic.QuestionClass.DimWindowSetCutOutWidth)
            {
                foreach (QuestionControlWPF questionControl in this.DimensionsSection.GetQuestionControls())
                {
                    if (questionControl.QuestionInfo.Windowset == questionInformation.QuestionInfo.Windowset && questionControl.QuestionInfo.QuestionClass == QuestionClass.DimWindowSetCutOutWidth)
                        dimensions.Add(questionControl.QuestionInfo.Dimension);
                }
            }
            else if (questionInformation.QuestionInfo.QuestionClass == WeltaRia.BusinessLogic.QuestionClass.DimWindowCutOutWidth)
            {
                foreach (QuestionControlWPF questionControl in this.DimensionsSection.GetQuestionControls())
                {
                    if (questionControl.QuestionInfo.QuestionClass == WeltaRia.BusinessLogic.QuestionClass.DimWindowCutOutWidth)
                        dimensions.Add(questionControl.QuestionInfo.Dimension);
                }
            }

            return dimensions;
        }

        /// <summary>
        /// Return the first visible (IsVisible == true) question prior to RelativeToQuestion (RelativeToQuestion doesn't have to be visible).
        /// </summary>
        /// <param name="RelativeToQuestion"></param>
        /// <param name="skipLockedQuestions"></param>
        /// <returns></returns>
        private QuestionControlWPF GetPreviousQuestion(QuestionControlWPF RelativeToQuestion, bool skipLockedQuestions)
        {
            // A null RelativeToQuestion returns null. With skipLockedQuestions set, the first
            // unlocked question from the backward walk is returned, and null if every earlier
            // question is locked. Otherwise the result is simply the neighbour before it, whether
            // locked or not.
            QuestionControlWPF PreviousQuestion = null;

            if (RelativeToQuestion != null)
            {
                if (skipLockedQuestions)
                {
                    //Note - we don't need to worry about autoadvance property for this.
                    //Worst case - we will find a previous question that we can't populate quickly
                    foreach (QuestionControlWPF question in EnumerateQuestionsPrevious(RelativeToQuestion))
                    {
                        if (!question.QuestionInfo.IsLocked)
                        {
                            return question;
                        }
                    }
                }
                else
                {
                    // Get all of the questions in this unit (product selection, dimensions, or options)
                    QuestionHeaderControlWPF parentSection = RelativeToQuestion.ParentSection;
                    // Questions can sit in nested sections. The outermost section is the one held
                    // in stackPanelAccordion, so the loop climbs to it before searching.
                    while (parentSection.ParentSection != null)
                    {
                        parentSection = parentSection.ParentSection;
                    }

                    // Look for the first question in this unit that comes before RelativeToQuestion
                    QuestionControlWPF PreviousQuestionCheck = null;
                    // Records the control seen just before RelativeToQuestion. If
                    // RelativeToQuestion is the first control, or is not found in the section,
                    // PreviousQuestion stays null and earlier sections are searched.
                    foreach (QuestionControlWPF questionControl in parentSection.GetQuestionControls())
                    {
                        if (questionControl == RelativeToQuestion)
                        {
                            PreviousQuestion = PreviousQuestionCheck;
                            break;
                        }
                        PreviousQuestionCheck = questionControl;
                    }

                    // Otherwise, look for next question in previous unit
                    if (PreviousQuestion == null)
                    {
                        // If the section is not a child of the accordion, IndexOf gives -1 and the
                        // loop below never runs. For a section at index 2, sections 1 and then 0
                        // are asked for their last question until one returns a question.
                        int UnitIndex = stackPanelAccordion.Children.IndexOf(parentSection);
                        for (int UnitToCheckIndex = UnitIndex - 1; (PreviousQuestion == null) && (UnitToCheckIndex >= 0); UnitToCheckIndex--)
                        {
                            PreviousQuestion = ((QuestionHeaderControlWPF)stackPanelAccordion.Children[UnitToCheckIndex]).GetQuestionPreviousTo(null);
                        }
                    }
                }
            }

            return PreviousQuestion;
        }

        /// <summary>
        /// Scans the sections top to bottom, skipping the nomenclature section, and returns the
        /// first question for which StopAtQuestionForAutoAdvance is true. If no question stops
        /// auto-advance, it falls back to the first question listed in those sections and sets
        /// IsVeryFirstQuestion.
        /// </summary>
        private QuestionControlWPF GetFirstAutoAdvanceQuestion(out bool IsVeryFirstQuestion)
        {
            IsVeryFirstQuestion = false;

            QuestionControlWPF FirstAutoAdvanceQuestion = null;
            QuestionControlWPF FirstDisplayedQuestion = null;

            for (int SectionIndex = 0; SectionIndex < stackPanelAccordion.Children.Count; SectionIndex++)
            {
                QuestionHeaderControlWPF section = (QuestionHeaderControlWPF)stackPanelAccordion.Children[SectionIndex];
                if(section == NomenclatureSection) //we won't ever autoadvance into the nomenclature section
                {
                    continue;
                }
                bool FocusToPropertiesWithOptionQuestions = false;
                if (section == ProductSelectionSection)
                {
                    // Only the product selection section is enumerated with this flag set to true.
                    FocusToPropertiesWithOptionQuestions = true;
                }
                foreach (QuestionControlWPF question in section.GetQuestionControls(FocusToPropertiesWithOptionQuestions))
                {
                    if (FirstDisplayedQuestion == null)
                    {
                        FirstDisplayedQuestion = question;
                    }

                    // Each question starts from the AutoAdvanceToAnyProperty setting.
                    // StopAtQuestionForAutoAdvance receives the negation of the resulting value.
                    bool useAutoAdvanceQuestionStopLogic = Configuration.ConfiguratorAppConfig.AutoAdvanceToAnyProperty;
                    
                    // Unless simplified default focus is on, window group and windowset dimension
                    // questions in the dimensions section get false here, so true is passed to
                    // StopAtQuestionForAutoAdvance for them.
                    if (!Configuration.ConfiguratorAppConfig.UseSimplifiedDefaultFocus)
                    {
                        if ((section == DimensionsSection))
                        {
                            if (QuestionClassStatic.IsWindowGroupDimensionType(question.QuestionInfo.QuestionClass) || QuestionClassStatic.IsWindowSetDimensionType(question.QuestionInfo.QuestionClass))
                            {
                                useAutoAdvanceQuestionStopLogic = false;
                            }
                        }
                    }

                    if (BusinessLogicQandA.StopAtQuestionForAutoAdvance(question.QuestionInfo, !useAutoAdvanceQuestionStopLogic, false))
                    {
                        FirstAutoAdvanceQuestion = question;
                        // The first stopping question ends the scan of this section, and the check
                        // after the loop then ends the scan of all sections.
                        break;
                    }
                }

                if (FirstAutoAdvanceQuestion != null)
                {
                    break;
                }
            }

            //If we didn't find any instance of a question, go back to the first visible of ANY question type
            if (FirstAutoAdvanceQuestion == null)
            {
                // If no section had any question, both values are null, so null is returned with
                // IsVeryFirstQuestion still set to true.
                IsVeryFirstQuestion = true;
                FirstAutoAdvanceQuestion = FirstDisplayedQuestion;
            }

            return FirstAutoAdvanceQuestion;
        }

        /// <summary>
        /// Reverse cycle through the sections and questions, starting at StartingQuestion.  Return the questions before StartingQuestion, then the questions of each previous section, in reverse order
        /// </summary>
        /// <param name="StartingQuestion"></param>
        /// <returns></returns>
        private IEnumerable<QuestionControlWPF> EnumerateQuestionsPrevious(QuestionControlWPF StartingQuestion)
        {
            // Lazy iterator, so nothing runs until the caller enumerates it. A null
            // StartingQuestion yields every question of every section from the last section
            // backward. If StartingQuestion is not in its top section, that section yields
            // nothing. The nomenclature section is not skipped.
            QuestionHeaderControlWPF oParentSection = null;
            // Get all of the questions in this unit (product selection, dimensions, or options)
            if (StartingQuestion != null)
            {
                oParentSection = StartingQuestion.ParentSection;
                while (oParentSection.ParentSection != null)
                {
                    oParentSection = oParentSection.ParentSection;
                }

                // Look for the questions in this unit that come before StartingQuestion
                bool bFound = false;
                // Walking the reversed list means the questions before StartingQuestion come out
                // nearest first. StartingQuestion itself is never yielded.
                foreach (QuestionControlWPF questionControl in oParentSection.GetQuestionControlsReversed())
                {
                    if (bFound)
                    {
                        yield return questionControl;
                    }
                    else if (questionControl == StartingQuestion)
                    {
                        bFound = true;
                    }
                }
            }

            // For a top section at index 2, sections 1 and then 0 follow. If the section is not in
            // the accordion, IndexOf gives -1, UnitStart becomes -2 and no other section is
            // visited.
            int UnitStart = oParentSection != null
                                ? stackPanelAccordion.Children.IndexOf(oParentSection) - 1
                                : stackPanelAccordion.Children.Count - 1;
            if (UnitStart >= 0)
            {
                for (int UnitToCheckIndex = UnitStart; UnitToCheckIndex >= 0; UnitToCheckIndex--)
                {
                    QuestionHeaderControlWPF section = (QuestionHeaderControlWPF)stackPanelAccordion.Children[UnitToCheckIndex];
                    foreach (QuestionControlWPF questionControl in section.GetQuestionControlsReversed())
                    {
                        yield return questionControl;
                    }
                }
            }
        }

        /// <summary>
        /// Cycle through the sections and questions, starting at StartingQuestion.  Return the questions after StartingQuestion, then the questions of each following section
        /// </summary>
        /// <param name="StartingQuestion"></param>
        /// <returns></returns>
        private IEnumerable<QuestionControlWPF> EnumerateQuestionsAfter(QuestionControlWPF StartingQuestion)
        {
            // Mirror of EnumerateQuestionsPrevious in forward order. A null StartingQuestion
            // yields every question in every section from the first section onward, and
            // StartingQuestion itself is never yielded.
            QuestionHeaderControlWPF oParentSection = null;
            // Get all of the questions in this unit (product selection, dimensions, or options)
            if (StartingQuestion != null)
            {
                oParentSection = StartingQuestion.ParentSection;
                while (oParentSection.ParentSection != null)
                {
                    oParentSection = oParentSection.ParentSection;
                }

                // Look for the questions in this unit that come after StartingQuestion
                bool bFound = false;
                foreach (QuestionControlWPF questionControl in oParentSection.GetQuestionControls())
                {
                    if (bFound)
                    {
                        yield return questionControl;
                    }
                    else if (questionControl == StartingQuestion)
                    {
                        bFound = true;
                    }
                }
            }

            // For a top section at index 1, sections 2 and onward follow. If the section is not in
            // the accordion, IndexOf gives -1, UnitStart becomes 0, and every section is walked
            // from the top.
            int UnitStart = oParentSection != null
                                ? stackPanelAccordion.Children.IndexOf(oParentSection) + 1
                                : 0;
            for (int UnitToCheckIndex = UnitStart; UnitToCheckIndex < stackPanelAccordion.Children.Count; UnitToCheckIndex++)
            {
                QuestionHeaderControlWPF section = (QuestionHeaderControlWPF)stackPanelAccordion.Children[UnitToCheckIndex];
                foreach (QuestionControlWPF questionControl in section.GetQuestionControls())
                {
                    yield return questionControl;
                }
            }
        }

        /// <summary>
        /// Returns the first later question at which StopAtQuestionForAutoAdvance stops. With
        /// LoopBackToTopIfNoNextQuestion set, it falls back to GetFirstAutoAdvanceQuestion, which
        /// may return a question at or before QuestionToCheck. IsVeryFirstQuestion is true only
        /// when that fallback found no stopping question at all.
        /// </summary>
        private QuestionControlWPF GetNextQuestion(QuestionControlWPF QuestionToCheck, bool UseAutoAdvanceLogic, out bool IsVeryFirstQuestion, bool LoopBackToTopIfNoNextQuestion)
        {
            QuestionControlWPF NextQuestion = null;
            IsVeryFirstQuestion = false;

            // Loop to find the next question
            foreach (QuestionControlWPF question in EnumerateQuestionsAfter(QuestionToCheck))
            {
                // bStopCurrent is true when auto-advance logic is not wanted or may stop at any
                // property. In that case StopAtQuestionForAutoAdvance receives false.
                bool bStopCurrent = (!UseAutoAdvanceLogic || Configuration.ConfiguratorAppConfig.AutoAdvanceToAnyProperty);
                if (BusinessLogicQandA.StopAtQuestionForAutoAdvance(question.QuestionInfo, !bStopCurrent, false))
                {
                    // Auto-advance into the first differs breakout question that stops auto advance
                    if (!bStopCurrent && question.QuestionInfo.HasDiffersBreakoutQuestions)
                    {
                        // Under strict auto-advance, a question with differs breakout questions
                        // passes focus to its first breakout child that stops auto-advance. If no
                        // child stops, the parent question itself is returned.
                        bool bStoppedOnBreakout = false;
                        foreach (QuestionControlWPF childQuestion in question.DiffersBreakoutQuestions)
                        {
                            if (BusinessLogicQandA.StopAtQuestionForAutoAdvance(childQuestion.QuestionInfo, !bStopCurrent, false))
                            {
                                bStoppedOnBreakout = true;
                                NextQuestion = childQuestion;
                                break;
                            }
                        }
                        if (bStoppedOnBreakout)
                        {
                            break;
                        }
                    }
                    NextQuestion = question;
                    break;
                }
            }

            if (NextQuestion == null && LoopBackToTopIfNoNextQuestion)
            {
                // Loops back only when the walk to the end found nothing. This call is the only
                // place where IsVeryFirstQuestion can become true.
                NextQuestion = GetFirstAutoAdvanceQuestion(out IsVeryFirstQuestion);
            }

            return NextQuestion;
        }

        /// <summary>
        /// Places the quick code preview just to the right of the dropped-down list. The point
        /// (DropDownWidth, Height) in the combo box's own coordinates is translated into
        /// gridQuickCode coordinates. For example, a 300-wide list on a combo 22 high at (10,5)
        /// gives (310,27), so the margins become left 312 and top 27.
        /// </summary>
        private void QuickCodeUILogic_QuickCodePreviewControlLoaded(QuickCodePreview QuickCodePreviewControl)
        {
            // Place the preview control next to the quick code combo box.
            System.Windows.Controls.Panel.SetZIndex(QuickCodePreviewControl, 1);
            System.Windows.Controls.Grid.SetRow(QuickCodePreviewControl, 1);
            System.Windows.Controls.Grid.SetRowSpan(QuickCodePreviewControl, 6);
            QuickCodePreviewControl.HorizontalAlignment = HorizontalAlignment.Left;
            QuickCodePreviewControl.VerticalAlignment = VerticalAlignment.Top;
            Point ChildRelativeToParent = cboQuickCode.TranslatePoint(new Point(cboQuickCode.DropDownWidth, cboQuickCode.Height), gridQuickCode);
            QuickCodePreviewControl.Margin = new Thickness(ChildRelativeToParent.X + 2, ChildRelativeToParent.Y, 0, 0);

            // The handler can run more than once for the same preview control, and this check adds
            // it to the grid only the first time.
            if (!gridRightSideDisplay.Children.Contains(QuickCodePreviewControl))
            {
                gridRightSideDisplay.Children.Add(QuickCodePreviewControl);
            }
        }

        /// <summary>
        /// Every item in cboQuickCode must be a ComboBoxItem whose Tag is a QuickCode. Otherwise
        /// the casts throw InvalidCastException.
        /// </summary>
        private List<QuickCode> GetQuickCodeItems()
        {
            List<QuickCode> quickcodes = new List<QuickCode>();
            foreach (ComboBoxItem item in cboQuickCode.Items)
            {
                quickcodes.Add((QuickCode)item.Tag);
            }

            return quickcodes;
        }

        /// <summary>
        /// Runs on the BackgroundWorker thread. e.Argument must be an object array holding the
        /// controls to load, the index of the first control in the group, and the culture
        /// parameters, in that order. The image cache and folder fields are passed by ref so what
        /// the loader sets stays on this control.
        /// </summary>
        private void m_oBackgroundWorker_DoWork(object sender, DoWorkEventArgs e)
        {
            BackgroundWorker worker = (BackgroundWorker)sender;
            object[] arguments = (object[])e.Argument;
            List<BaseAnswerControlWPF> controlsToLoad = (List<BaseAnswerControlWPF>)arguments[0];
            int firstControlInGroup = (int)arguments[1];
            ZALDETIA.CommonLibrary.ThreadCultureParameters cultureParameters = (ZALDETIA.CommonLibrary.ThreadCultureParameters)arguments[2];

            ConfigurationHelper.LoadImageBackground(worker, controlsToLoad, firstControlInGroup, cultureParameters, Configuration, ref m_oStaticImages, ref m_sImagesFolderPath, ref m_sImagesLocalizedFolderPath, true);
        }
        /// <summary>
        /// Sets the images folder under the entry assembly's directory. A missing or unparsable
        /// UsePKImagesFolderForOverlayImages setting counts as false, because TryParse writes false
        /// on failure.
        /// </summary>
        private void SetImagesFolderPath()
        {
            bool usePKImagesFolderForOverlayImages = false;
            string assemblyCurrentFolder = Directory.GetParent(Assembly.GetEntryAssembly().Location).ToString();
            string globalSettingUsePKImagesFolderForOverlayImages = Configuration.CenterpointApplicationObject.DataAccess.GetGlobalSetting("UsePKImagesFolderForOverlayImages");
            if (!String.IsNullOrEmpty(globalSettingUsePKImagesFolderForOverlayImages))
            {
                Boolean.TryParse(globalSettingUsePKImagesFolderForOverlayImages, out usePKImagesFolderForOverlayImages);
            }

            if (usePKImagesFolderForOverlayImages)
            {
                m_sImagesFolderPath = Path.Combine(assemblyCurrentFolder, CONFIGURATOR_IMAGES_FOLDER);
            }
            else
            {
                // For a culture other than en-US, for example fr-FR, the localized path becomes
                // the localization folder, then fr-FR, then the centerpoint images folder. For
                // en-US, and in the configurator branch, m_sImagesLocalizedFolderPath is not
                // assigned here and keeps any earlier value.
                m_sImagesFolderPath = Path.Combine(assemblyCurrentFolder, CENTERPOINT_IMAGES_FOLDER);

                string cultureName = System.Threading.Thread.CurrentThread.CurrentCulture.Name;
                if (!cultureName.Equals("en-US"))
                {
                    string currentUILocalizationFolder = Path.Combine(assemblyCurrentFolder, LOCALIZATION_FOLDER);
                    currentUILocalizationFolder = Path.Combine(currentUILocalizationFolder, cultureName);
                    m_sImagesLocalizedFolderPath = Path.Combine(currentUILocalizationFolder, CENTERPOINT_IMAGES_FOLDER);
                }
            }
        }

        #region Question Answer / focus event handlers

        private void AnswerButton_MouseMove(object sender, System.Windows.Input.MouseEventArgs e)
        {
            // This allows the focus to change on mouse move (eliminating the need to click)
            if (e.Source is BaseAnswerButtonWPF)
            {
                // Hovering an answer button moves focus to it, but only while the selected
                // question is unlocked.
                if (SelectedQuestion != null && !SelectedQuestion.QuestionInfo.IsLocked)
                {
                    ((BaseAnswerButtonWPF)e.Source).SetFocus();
                }
            }
        }

        private void AnswerButton_GotFocus(object sender, System.Windows.RoutedEventArgs e)
        {
            if (e.Source is BaseAnswerButtonWPF)
            {
                // The press-Enter hint appears only for an unlocked selected question. The
                // LostFocus handler below hides it under the same condition.
                if (SelectedQuestion != null && !SelectedQuestion.QuestionInfo.IsLocked)
                {
                    brdHitEnter.Visibility = System.Windows.Visibility.Visible;
                }
            }
        }

        private void AnswerButton_LostFocus(object sender, System.Windows.RoutedEventArgs e)
        {
            if (e.Source is BaseAnswerButtonWPF)
            {
                if (SelectedQuestion != null && !SelectedQuestion.QuestionInfo.IsLocked)
                {
                    brdHitEnter.Visibility = System.Windows.Visibility.Collapsed;
                }
            }
        }

        /// <summary>
        /// This event handler is only hooked up for the container with all answer buttons and stuffs. (the wrap answer control)
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void AnswerControlContainer_MouseUp(object sender, System.Windows.Input.MouseButtonEventArgs e)
        {
            // A selection counts only when the left button is released over the same control
            // recorded on mouse-down. Releasing over a different control just clears the pressed
            // state.
            if (e.ChangedButton == MouseButton.Left)
            {
                //if the user is clicking
                if (e.Source == m_oMouseDownImage)
                {
                    // The info link wins over selection: clicking the link image opens the answer
                    // information and does not select the answer.
                    if (m_oMouseDownImage.IsMouseOverInfoLinkImage())
                    {
                        ConfigurationHelper.OnClickAnswerInfoLink(m_oMouseDownImage.AnswerTag, SelectedQuestion?.QuestionInfo, Configuration, ParentForm);
                    }
                    // Note: We can click on images AND checkboxes; just need to get the focused image
                    else if ((SelectedQuestion != null) && !SelectedQuestion.QuestionInfo.IsLocked)
                    {
                        bool bPerformSelectAnswer = true;

                        // A My Favorites answer is selected only when the filtered favorites list
                        // has at least one entry. Otherwise a message box is shown and no
                        // selection is made.
                        if (m_oMouseDownImage.AnswerTag.TreeNode != null && m_oMouseDownImage.AnswerTag.TreeNode.NodeType == WeltaRia.Data.TreeNodeType.MyFavorites && Configuration.CenterpointApplicationObject != null)
                        {
                            ZALDETIA.CommonLibrary.Favorites oFavorits = null;
                            if (m_MyFavorite == null)
                            {
                                // Favorites are fetched from data access only while m_MyFavorite
                                // is null. After that the cached list is filtered again on each
                                // click.
                                m_MyFavorite = Configuration.CenterpointApplicationObject.DataAccess.GetAllUserFavorites(Configuration.CenterpointApplicationObject.User.UserID, false, true);
                            }
                            oFavorits = WeltaRia.BusinessLogic.ConfigurationSessionHelper.FilteringMyFavorites(m_MyFavorite, this.Configuration);

                            if (oFavorits == null || oFavorits.Count == 0)
                            {
                                ZALDETIA.CommonLibrary.ZALDETIAMessageBox acbMyMBox = new ZALDETIA.CommonLibrary.ZALDETIAMessageBox(string.Format(DecGraphicResources.Strings.YouCurrentlyHaveNoFavorites, Configuration.CenterpointApplicationObject.AppConfig.MyFavoritesName), DecGraphicResources.Strings.NoneAvailable, System.Windows.Forms.MessageBoxButtons.OK);
                                acbMyMBox.ShowDialog();//showing an alert if they clicked the My Favorites answer on nothing there.. and early exit
                                bPerformSelectAnswer = false;
                            }
                        }

                        if (bPerformSelectAnswer)
                        {
                            // The click count goes up before SelectAnswer runs, and only for
                            // clicks that reach SelectAnswer.
                            m_numAnswerClicks++;
                            SelectAnswer(m_oMouseDownImage);
                        }
                    }
                }

                //has to be after checking the mouseDown source.
                if (m_oMouseDownImage != null && SelectedQuestion != null && !SelectedQuestion.QuestionInfo.IsLocked)
                {
                    // The pressed look is cleared only under the same unlocked condition that
                    // DisplayAsPressed was applied under.
                    m_oMouseDownImage.DisplayAsUnpressed();
                }

                // Cleared on every left-button release, so a later release without a new press
                // cannot select anything.
                m_oMouseDownImage = null;
            }
        }

        /// <summary>
        /// This event handler is only hooked up for the container with all answer buttons and stuffs. (the wrap answer control)
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void AnswerControlContainer_MouseDown(object sender, System.Windows.Input.MouseButtonEventArgs e)
        {
            if (e.ChangedButton == MouseButton.Left)
            {
                // Records whatever was pressed, or null when the source is not an
                // ISelectedAnswerWPF. MouseUp compares its own source against this field.
                var pressed = e.Source as ISelectedAnswerWPF;
                m_oMouseDownImage = pressed;
                if (SelectedQuestion != null && !SelectedQuestion.QuestionInfo.IsLocked && pressed != null)
                {
                    pressed.DisplayAsPressed();
                }
            }
        }

        /// <summary>
        /// Mouse move event. Should update the controls' focused image based on the object we're on. If we're on a new control that we were on last time, we need to repopulate the information.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void AnswerControlContainer_MouseMove(object sender, System.Windows.Input.MouseEventArgs e)
        {
            if (e.Source is BaseAnswerControlWPF)
            {
                BaseAnswerControlWPF sourceControl = (BaseAnswerControlWPF)e.Source;

                // Only do these things if the mouse position has actually moved a few pixels in x or y (has actually moved -- WPF fires this event for just about any rendering, not just mouse movement)
                Point OldMousePosition = m_oMousePosition;
                Point NewMousePosition = Mouse.GetPosition(this);
                double xDistanceMoved = NewMousePosition.X - OldMousePosition.X;
                double yDistanceMoved = NewMousePosition.Y - OldMousePosition.Y;
                // Moves of one pixel or less on both axes are ignored. Because m_oMousePosition is
                // updated only after a larger move, small moves add up: two steps of 0.8 pixels on
                // one axis give 1.6 from the stored point, and the second step is handled.
                if ((Math.Abs(xDistanceMoved) > 1) || (Math.Abs(yDistanceMoved) > 1))
                {
                    m_oMousePosition = NewMousePosition;

                    if ((SelectedQuestion != null) && (!SelectedQuestion.QuestionInfo.IsLocked) && (sourceControl != null) && sourceControl.IsEnabled)
                    {
                        // SetFocus is skipped for the control that already has the focused look,
                        // so its GotFocus work is not repeated.
                        if (sourceControl != m_oCurrentlyFocusedImage)
                        {
                            sourceControl.SetFocus();
                        }

                        // A drawing preview is shown only for answers that are not already
                        // selected, and only once the drawing container is initialized.
                        if ((SelectedQuestion != null) && SelectedQuestion.QuestionInfo.EnableDrawingPreview && ctrlDrawingContainer.DrawingContainerInitialized && (!sourceControl.Selected))
                        {
                            if (m_oPreviewResetTimer != null)
                            {
                                // Stopping the timer and setting the ignore flag keeps a pending
                                // reset from LostFocus from clearing the preview while the pointer
                                // is still over an answer.
                                m_bIgnorePreviewResetTimer = true;  //Let the timer know we are still over one of the answer controls
                                m_oPreviewResetTimer.Stop();
                            }

                            // SetShowingPreview runs only when the pointer moves onto a different
                            // answer, so the drawing is not redrawn for every move over the same
                            // answer.
                            if (sourceControl != m_oAnswerShowingPreview)
                            {
                                m_oAnswerShowingPreview = sourceControl;
                                SetShowingPreview(true);
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Make textNoItemFocused unfocusable once it loses focus.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void textNoItemFocused_LostFocus(object sender, RoutedEventArgs e)
        {
            textNoItemFocused.Focusable = false;
        }

        private void AnswerControlContainer_GotFocus(object sender, RoutedEventArgs e)
        {
            // Focus arriving on anything that is not an answer control, such as the answer panel
            // itself, clears the focused look and hides the press-Enter hint.
            BaseAnswerControlWPF answerControl = e.Source as BaseAnswerControlWPF;
            // Check if answerChoicesPanel is focused.
            if (answerControl == null)
            {
                if (m_oCurrentlyFocusedImage != null)
                {
                    UnfocusImage(m_oCurrentlyFocusedImage);
                    m_oCurrentlyFocusedImage = null;
                }
                brdHitEnter.Visibility = Visibility.Collapsed;     // Hide hit enter texts
            }
            else
            {
                // For small screen, scroll to focused control.
                if (answerControl.Parent != null && answerControl.Parent is Border)
                {
                    ((Border)answerControl.Parent).BringIntoView();
                }
                else
                {
                    answerControl.BringIntoView();
                }

                // Refocusing the answer that already has the focused look returns early, so it is
                // neither unfocused nor redrawn.
                if (m_oCurrentlyFocusedImage == answerControl)
                {
                    return;
                }

                if (m_oCurrentlyFocusedImage != null)
                {
                    UnfocusImage(m_oCurrentlyFocusedImage);
                }

                m_oCurrentlyFocusedImage = answerControl;
                m_oCurrentlyFocusedImage.DisplayAsFocused();
                brdHitEnter.Visibility = Visibility.Visible;     // Display hit enter

            }
        }

        /// <summary>
        /// Reset the answer border if the answer is not focused.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void AnswerControlContainer_LostFocus(object sender, RoutedEventArgs e)
        {
            // When a preview is showing, the preview reset timer is started. The timer is created
            // on first use with a 200 ms interval, and its tick calls RedrawDefaultRenderControl.
            // Clearing the ignore flag lets that tick reset the drawing unless a later mouse move
            // over an answer stops the timer first.
            if (m_oAnswerShowingPreview != null)
            {
                if (m_oPreviewResetTimer == null)
                {
                    m_oPreviewResetTimer = new System.Windows.Forms.Timer();
                    m_oPreviewResetTimer.Tick += RedrawDefaultRenderControl;
                    m_oPreviewResetTimer.Interval = 200;  // Redraw only after the user has stopped interacting for a little while
                }
                m_bIgnorePreviewResetTimer = false;

                m_oPreviewResetTimer.Start();
            }

            // Only unfocus if the focused answer itself lost focus
            if (e.Source == m_oCurrentlyFocusedImage)
            {
                UnfocusImage(m_oCurrentlyFocusedImage);
            }
        }

        /// <summary>
        /// Clears m_oCurrentlyFocusedImage and hides the press-Enter hint whatever control is
        /// passed. Callers in this class pass the current focused answer.
        /// </summary>
        private void UnfocusImage(BaseAnswerControlWPF AnswerControl)
        {
            AnswerControl.DisplayAsUnfocused();
            m_oCurrentlyFocusedImage = null;
            brdHitEnter.Visibility = Visibility.Collapsed;     // Hide hit enter text
        }

        private void SetFocusToTextAnswerBeforeRendered()
        {
            // Declaring the delegate as null first lets the handler refer to itself and
            // unsubscribe. Focus is then set exactly once, on the first layout pass after this
            // call, because the control cannot take focus before it is rendered.
            EventHandler dOnLayoutUpdated = null;
            dOnLayoutUpdated = delegate (object a, EventArgs b)
            {
                txtTextEntry.LayoutUpdated -= dOnLayoutUpdated;
                txtTextEntry.Focus();
            };
            txtTextEntry.LayoutUpdated += dOnLayoutUpdated;
        }

        private void SetFocusToAnswerBeforeRendered(BaseAnswerControlWPF AnswerToFocus)
        {
            // Same one-shot pattern as the text box version. The answer is focused on its next
            // LayoutUpdated event, and the handler then removes itself.
            EventHandler dOnLayoutUpdated = null;
            dOnLayoutUpdated = delegate (object a, EventArgs b)
            {
                AnswerToFocus.LayoutUpdated -= dOnLayoutUpdated;
                AnswerToFocus.SetFocus();
            };
            AnswerToFocus.LayoutUpdated += dOnLayoutUpdated;
        }
        
        #endregion
    }
    #endregion
}
