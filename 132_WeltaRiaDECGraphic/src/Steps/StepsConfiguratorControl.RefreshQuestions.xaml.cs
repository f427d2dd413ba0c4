/*
 * Rebuilds the question-and-answer view of a WPF configurator control. RefreshAllQuestions works
 * out which windows and mulls are selected and builds the product-selection section. It then has
 * the business layer generate question sections, turns them into steps and refreshes the
 * breadcrumb, summary and question panel. When only newly mulled units are to be shown and that
 * filter leaves nothing, the pass switches to the common-over-all-units view and starts again.
 * Conflict notifications come from comparing QA snapshots with those saved by the previous call.
 * Fields such as _questionSectionInformationListForEndUserDisplay, _stepsForEndUserDisplay,
 * _productSelectionSection and _currentStepID carry state between the methods, and
 * RefreshStepsAndSummaryControls runs before RefreshQuestionsForStep because it can update
 * _currentStepID by ref.
 */
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia.BusinessLogic;
using WeltaRia.UI;
using Steps = WeltaRia.DECGraphic.Steps;
using Microsoft.Win32;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Forms.Integration;
using System.Windows.Input;
using WeltaRia.DECGraphic.Steps.Questions;

namespace WeltaRia.DECGraphic.Steps
{
    /// <summary>
    /// Interaction logic for StepsConfiguratorControl.xaml
    /// </summary>
    public partial class StepsConfiguratorControl : UserControl, IDisposable
    {
        /// <summary>
        /// Auto-answers the last question on screen when it has a single possible answer. It takes
        /// the last wrapper from EnumerateQuestionWrappers and asks ConfigurationSessionHelper
        /// whether an only answer should be picked on load in the current state. With no wrappers,
        /// LastOrDefault gives null and nothing happens.
        /// </summary>
        private void RunPostInitializationWorkflow()
        {
            StepsQuestionWrapper lastQuestionWrapper = EnumerateQuestionWrappers().LastOrDefault();
            if (lastQuestionWrapper != null &&
                ConfigurationSessionHelper.ShouldSelectOnlyAnswerOnLoad(
                    lastQuestionWrapper.CurrentQuestion,
                    CurrentConfiguratorState,
                    CurrentProductTree.RestrictToWindowsets))
            {
                // The break after the first multichoice child means at most one control per
                // wrapper is asked to select its only answer, even if the wrapper holds several.
                foreach (UIElement childControl in lastQuestionWrapper.GetChildControls())
                {
                    StepsQuestionMultichoiceControl questionControl = childControl as StepsQuestionMultichoiceControl;
                    if (questionControl != null)
                    {
                        questionControl.SelectAnswerIfOnlyAvailable();
                        break;
                    }
                }
            }
        }
        /// <summary>
        /// Shared by the Checked and Unchecked events: a checked box collapses the pricing control,
        /// an unchecked one shows it again.
        /// </summary>
        private void checkBoxHidePricing_CheckedOrUnchecked(object sender, RoutedEventArgs e)
        {
            stepsPricingControl.Visibility = checkBoxHidePricing.IsChecked.Value ? Visibility.Collapsed : Visibility.Visible;
        }

        /// <summary>
        /// Clears the computed size cache before new styles go to the drawing container. The same
        /// _computedSizeInformation object is later handed to every differs multichoice control
        /// built in RefreshQuestionsForStep.
        /// </summary>
        private void ApplyStyles(bool FromConstructor)
        {
            _computedSizeInformation.Clear();
            ctrlDrawingContainer.SetStylesFromSteps(this.Resources.MergedDictionaries);
        }


        /// <summary>
        /// Main refresh: commits any pending initial configuration method, then loops over
        /// selection, product selection, question generation and step building until a pass can be
        /// shown. After the loop it builds conflict snapshots, the question-limitation list and the
        /// question panel. skipConflictNotifications only stops new difference messages; the
        /// snapshot is still saved so the next call compares against this pass.
        /// </summary>
        private void RefreshAllQuestions(bool skipConflictNotifications = false)
        {
            // A tentative method is committed once per call. BasicQandA is upgraded to the guided
            // variant when a guided leaf node is selected, that is, when the node ID is nonzero.
            // The node ID stored here is later passed to MakeFullProductTree and
            // RefreshProductSelectionQuestions.
            if (TentativeInitialConfigurationMethod != InitialConfigurationMethods.None)
            {
                if (TentativeInitialConfigurationMethod == InitialConfigurationMethods.BasicQandA)
                {
                    m_iSelectedGuidedProductSelectionNodeID = GetCurrentGuidedProductSelectionLeafNodeID();
                    if (m_iSelectedGuidedProductSelectionNodeID != 0)
                    {
                        TentativeInitialConfigurationMethod = InitialConfigurationMethods.BasicQandAViaGuidedProductSelection;
                    }
                }
                CompletedInitialConfigurationMethod = TentativeInitialConfigurationMethod;
            }

            // Both variables outlive the loop: the pre-mull list feeds the snapshot build after
            // the loop, and productSelectionOnly skips that build when the loop stops early for
            // product selection.
            List<QuestionSectionInformation> questionSectionInformationPreMull = null;
            bool productSelectionOnly = false;
            // Normally one pass. A pass repeats only through continue, which always follows a
            // switch to the common-over-all-units display, so the next pass recomputes everything
            // under that mode.
            while (true)
            {
                //Remove messages from the previous conflict notification window pop-ups
                foreach (Limitations item in ConflictNotificationMessages)
                {
                    // Conflict messages from the last call are removed from AllMessages before
                    // anything reads it, so GetQuestionsWithHardStopsOrLimitations and
                    // BuildQuestionLimitationList don't see stale conflicts, and the new diff
                    // later doesn't stack on the old one.
                    AllMessages.Remove(item);
                }
                ConflictNotificationMessages.Clear();

                //handle removal of user-selected units until there are no more removals
                if (DisplayingQandAForSelectedUnits())
                {
                    // Works out which selected units are no longer selectable: it copies the
                    // selection and removes every selectable ID. For example, selected {A,B} with
                    // selectable {A,C} leaves {B}, so the selection becomes {A}.
                    var guidsToRemove = new List<Guid>(CurrentSelectedUnits);
                    foreach (var supportedUnit in SelectableUnits)
                    {
                        guidsToRemove.Remove(supportedUnit.ID);
                    }
                    if (guidsToRemove.Count > 0)
                    {
                        foreach (var guidToRemove in guidsToRemove)
                        {
                            CurrentSelectedUnits.Remove(guidToRemove);
                        }
                        // Called only when something was removed, so the display mode can fall
                        // back if the selection is now empty.
                        SwitchToDisplayQandAForCommonOverAllUnitsIfThereAreNoSelectedUnitsRemaining();
                    }
                }

                // Controls and action buttons are refreshed after the selection has been pruned,
                // so they reflect the units that are left.
                RefreshSelectedUnitsControls();
                SetActionButtonsEnabledAndVisibilityAndTooltip();

                //Logic in this class determines from the input where WindowSelections were made.
                List<Guid> selectedWindowIDs;
                List<Guid> selectedWindowSetIDs;
                WindowList selectedWindows;
                List<Guid> selectedVerticalMulls;
                MullList selectedVerticalMullSums;
                List<Guid> selectedHorizontalMulls;
                MullList selectedHorizontalMullSums;

                // First selection pass, driven by the drawing's selected units and the
                // selected-unit flag. Its window and mull ID lists are stored in properties that
                // RefreshQuestionsForStep later uses to find the units each question changes.
                BusinessLogicQandA.DetermineSelectedObjects(
                    DisplayingQandAForSelectedUnits(),
                    WindowGroup,
                    GetCurrentlySelectedUnitsInDrawing(),
                    out selectedWindowIDs,
                    out selectedWindowSetIDs,
                    out selectedWindows,
                    out selectedVerticalMulls,
                    out selectedVerticalMullSums,
                    out selectedHorizontalMulls,
                    out selectedHorizontalMullSums
                    );
                // These three properties persist beyond this call. The window-set list, window
                // list and mull sums stay local and feed only question generation.
                SelectedWindowIDs = selectedWindowIDs;
                SelectedVerticalMullIDs = selectedVerticalMulls;
                SelectedHorizontalMullIDs = selectedHorizontalMulls;
                // The _UnitMode set describes the selection without the selected-unit restriction.
                // In selected-unit mode it is recomputed with the flag off and no drawing
                // selection; otherwise it simply aliases the first results.
                List<Guid> selectedWindowIDs_UnitMode;
                List<Guid> selectedWindowSetIDs_UnitMode;
                WindowList selectedWindows_UnitMode;
                List<Guid> selectedVerticalMulls_UnitMode;
                MullList selectedVerticalMullSums_UnitMode;
                List<Guid> selectedHorizontalMulls_UnitMode;
                MullList selectedHorizontalMullSums_UnitMode;
                //Find the selected objects to use in the Selected Unit mode, if it is supported
                if (DisplayingQandAForSelectedUnits())
                {
                    // Called with false and a null unit list, so the result does not depend on
                    // which units are highlighted in the drawing.
                    BusinessLogicQandA.DetermineSelectedObjects(
                        false,
                        WindowGroup,
                        null,
                        out selectedWindowIDs_UnitMode,
                        out selectedWindowSetIDs_UnitMode,
                        out selectedWindows_UnitMode,
                        out selectedVerticalMulls_UnitMode,
                        out selectedVerticalMullSums_UnitMode,
                        out selectedHorizontalMulls_UnitMode,
                        out selectedHorizontalMullSums_UnitMode
                        );
                }
                else
                {
                    selectedWindowIDs_UnitMode = selectedWindowIDs;
                    selectedWindowSetIDs_UnitMode = selectedWindowSetIDs;
                    selectedWindows_UnitMode = selectedWindows;
                    selectedVerticalMulls_UnitMode = selectedVerticalMulls;
                    selectedVerticalMullSums_UnitMode = selectedVerticalMullSums;
                    selectedHorizontalMulls_UnitMode = selectedHorizontalMulls;
                    selectedHorizontalMullSums_UnitMode = selectedHorizontalMullSums;
                }

                // The pre-mull outputs start as null because they are assigned only inside the
                // next branch. They are read only under the same flag, at the third question
                // generation.
                List<Guid> selectedWindowIDs_UnitMode_PreMull;
                List<Guid> selectedWindowSetIDs_UnitMode_PreMull;
                WindowList selectedWindows_UnitMode_PreMull;
                List<Guid> selectedVerticalMulls_UnitMode_PreMull;
                MullList selectedVerticalMullSums_UnitMode_PreMull;
                List<Guid> selectedHorizontalMulls_UnitMode_PreMull;
                MullList selectedHorizontalMullSums_UnitMode_PreMull;
                selectedWindowIDs_UnitMode_PreMull = null;
                selectedWindowSetIDs_UnitMode_PreMull = null;
                selectedWindows_UnitMode_PreMull = null;
                selectedVerticalMulls_UnitMode_PreMull = null;
                selectedVerticalMullSums_UnitMode_PreMull = null;
                selectedHorizontalMulls_UnitMode_PreMull = null;
                selectedHorizontalMullSums_UnitMode_PreMull = null;
                // The pre-mull selection keeps the selected windows and vertical and horizontal
                // mulls that are not in NewlyMulledUnits. For example, selected windows {W1,W2}
                // with NewlyMulledUnits {W2} give {W1}. This list then goes to
                // DetermineSelectedObjects as an explicit selection, with the flag true.
                if (DisplayOnlyQAndAWithLimitationsOrHardStopsForNewlyMulledUnits)
                {
                    List<Guid> allPreMulledUnits = new List<Guid>();
                    foreach (var windowID in selectedWindowIDs_UnitMode)
                    {
                        if (!NewlyMulledUnits.Contains(windowID))
                        {
                            allPreMulledUnits.Add(windowID);
                        }
                    }

                    foreach (var verticalMull in selectedVerticalMulls_UnitMode)
                    {
                        if (!NewlyMulledUnits.Contains(verticalMull))
                        {
                            allPreMulledUnits.Add(verticalMull);
                        }
                    }

                    foreach (var horizontalMull in selectedHorizontalMulls_UnitMode)
                    {
                        if (!NewlyMulledUnits.Contains(horizontalMull))
                        {
                            allPreMulledUnits.Add(horizontalMull);
                        }
                    }
                    BusinessLogicQandA.DetermineSelectedObjects(
                           DisplayOnlyQAndAWithLimitationsOrHardStopsForNewlyMulledUnits,
                           WindowGroup,
                           allPreMulledUnits,
                           out selectedWindowIDs_UnitMode_PreMull,
                           out selectedWindowSetIDs_UnitMode_PreMull,
                           out selectedWindows_UnitMode_PreMull,
                           out selectedVerticalMulls_UnitMode_PreMull,
                           out selectedVerticalMullSums_UnitMode_PreMull,
                           out selectedHorizontalMulls_UnitMode_PreMull,
                           out selectedHorizontalMullSums_UnitMode_PreMull
                           );

                }


                // Unit names and tooltips are refreshed once the selection results are known,
                // before the windowset check.
                RefreshSelectedUnitsDisplayNamesAndToolTips();

                //Logic in this class determines if the user has made selections that result in a specific Window/Mull Set(s).
                bool bCompatibleDEC = BusinessLogicDEC.DetermineSelectedWindowset(
                    WindowGroup,
                    !DisplayingQandAForCommonOverAllUnits(),
                    SelectedWindowIDs,
                    out _selectedWindowset,
                    out _selectedWindowsetIndex);

                // DetermineSelectedWindowset, just above, fills _selectedWindowset and its index.
                // The product-selection section and side-by-side parameters are reset on every
                // pass, so a section from an earlier pass is never prepended when bCompatibleDEC
                // is false.
                _productSelectionSection = null;
                _sideBySideParams = null;
                bool bProductSelectionIsForChangeWorkflow, bProductSelectionDisplay;
                // Decides whether product selection here belongs to the change workflow, based on
                // the windowset, the subconfigurator flag and the selected-unit mode.
                BusinessLogicQandA.DetermineIfChangeWorkflowPermitted(
                    WindowGroup,
                    _selectedWindowset,
                    IsSubconfigurator,
                    DisplayingQandAForSelectedUnits(),
                    out bProductSelectionIsForChangeWorkflow,
                    out bProductSelectionDisplay);

                // RefreshProductSelectionSection and FilterProductSelectionSection read this
                // stored flag. The change-workflow product tree is cleared on each pass.
                _productSelectionIsForChangeWorkflow = bProductSelectionIsForChangeWorkflow;
                ChangeWorkflowProductTree = null;

                if (bCompatibleDEC)
                {
                    // Only for a compatible windowset. The full product tree and the previous
                    // product-group count are passed by ref, so the helper can replace or update
                    // them. A new product-selection section is then built from the tree and
                    // filtered.
                    ConfigurationSessionHelper.MakeFullProductTree(
                        _configInfo,
                        ItemBusinessLogic,
                        Context,
                        m_iSelectedGuidedProductSelectionNodeID,
                        IsSubconfigurator,
                        ref FullProductTree,
                        ref _previousQuoteAssociatedProductGroupCount);
                    RefreshProductSelectionSection(FullProductTree, createNewProductSelectionSection: true);
                    FilterProductSelectionSection();
                }

                // In the product-selection state the pass stops before any question generation,
                // and productSelectionOnly later stops the conflict snapshot build.
                if (CurrentConfiguratorState == CurrentConfiguratorState.ProductSelection)
                {
                    //Product selection is loaded into each generated question after determining which questions to ask
                    productSelectionOnly = true;
                    break;
                }

                //Generate question set based on constraints filtered through selected windows
                var generateParameters = new GenerateDecModeQandAParams(
                    SelectedWindowIDs,
                    selectedWindows: selectedWindows,
                    windowGroup: WindowGroup,
                    dimensionPreferences: DimensionPreferences,
                    nonDimensionPreferences: NonDimensionPreferences,
                    windowGroupTipToTipDimensionIDs: WindowGroupTipToTipDimensionIDs,
                    inSelectedUnitMode: DisplayingQandAForSelectedUnits(),
                    selectedWindowSetIDs: selectedWindowSetIDs,
                    windowSetStaticPropIDs: WindowSetStaticPropIDs,
                    numericDisplayParameters: NumericDisplayParameters,
                    windowSetDimensionCache: WindowSetDimensionCache,
                    forceDiffersBreakoutsForQuestions: ForceDiffersBreakoutsForQuestions,
                    windowVisualIndicators: _windowVisualIndicators,
                    mullVisualIndicators: _mullVisualIndicators,
                    selectedVerticalMulls: selectedVerticalMullSums,
                    selectedHorizontalMulls: selectedHorizontalMullSums,
                    horizontalMullExtensibleQuestionsCache: HorizontalMullExtensibleQuestionsCache,
                    verticalMullExtensibleQuestionsCache: VerticalMullExtensibleQuestionsCache,
                    wrappingIndex: ((Context == ConfigurationSessionContexts.Subconfigurator) ? SubconfiguratorContextInformation.WrappingIndex : -1),
                    wrappingQuestionCache: WrappingQuestionCache,
                    wrappingCategoryCache: WrappingCategoryCache,
                    user: _configInfo.User,
                    onceSpecialOrderApproved: OnceSpecialOrderApproved,
                    useIDNotRandom: false,
                    forceDiffersOnAllQuestions: false,
                    includeSubunitNameInQuestionName: false,
                    appendWindowsetNameToDimension: false,
                    prependMullOrientationToMullQuestion: false)
                {
                    // The assessment group and ForceCommonQuestions are set through the
                    // initializer rather than the constructor, so later changes to this shared
                    // parameter object keep them.
                    AssessmentWindowGroup = _assessmentWindowGroup,
                    ForceCommonQuestions = ForceCommonQuestions
                };
                // The first generation, from the first selection pass, is the list the user
                // actually sees.
                _questionSectionInformationListForEndUserDisplay = BusinessLogicQandA.GenerateDECModeQandA(
                    generateParameters
                    );

                // The same parameter object is changed and regenerated for the _UnitMode selection
                // with the selected-unit flag off, which gives a separate pre-mull list. Outside
                // selected-unit mode the pre-mull list is the display list itself. Later code
                // tests that by reference, at the product-section insert and the snapshot build.
                if (DisplayingQandAForSelectedUnits())
                {
                    generateParameters.InSelectedUnitMode = false;
                    generateParameters.SelectedWindowIDs = selectedWindowIDs_UnitMode;
                    generateParameters.SelectedWindows = selectedWindows_UnitMode;
                    generateParameters.SelectedWindowSetIDs = selectedWindowSetIDs_UnitMode;
                    generateParameters.SelectedHorizontalMulls = selectedHorizontalMullSums_UnitMode;
                    generateParameters.SelectedVerticalMulls = selectedVerticalMullSums_UnitMode;
                    questionSectionInformationPreMull = BusinessLogicQandA.GenerateDECModeQandA(
                        generateParameters
                        );
                }
                else questionSectionInformationPreMull = _questionSectionInformationListForEndUserDisplay;


                // A third generation, only when restricting to newly mulled units, uses the
                // pre-mull selection with the flag back on. It inherits every other setting of the
                // object changed above, and its result is used only to narrow restrictToQuestions.
                List<QuestionSectionInformation> questionSectionInformationPreMullForOnlyGeneratingNewlyMulledUnits = null; ;
                if (DisplayOnlyQAndAWithLimitationsOrHardStopsForNewlyMulledUnits)
                {
                    generateParameters.InSelectedUnitMode = true;
                    generateParameters.SelectedWindowIDs = selectedWindowIDs_UnitMode_PreMull;
                    generateParameters.SelectedWindows = selectedWindows_UnitMode_PreMull;
                    generateParameters.SelectedWindowSetIDs = selectedWindowSetIDs_UnitMode_PreMull;
                    generateParameters.SelectedHorizontalMulls = selectedHorizontalMullSums_UnitMode_PreMull;
                    generateParameters.SelectedVerticalMulls = selectedVerticalMullSums_UnitMode_PreMull;
                    questionSectionInformationPreMullForOnlyGeneratingNewlyMulledUnits = BusinessLogicQandA.GenerateDECModeQandA(
                        generateParameters
                        );
                }

                // Assessment matches are flagged only on the display list, and only when an
                // assessment group exists.
                if (_assessmentWindowGroup != null)
                {
                    BusinessLogicNomenclature.FlagMatchesAssessment(
                        WindowGroup,
                        _assessmentWindowGroup,
                        _questionSectionInformationListForEndUserDisplay);
                }
                // The product-selection section goes first in the display list. It is added to the
                // pre-mull list only when that is a different list instance; otherwise the same
                // list would get it twice.
                if (_productSelectionSection != null)
                {
                    _questionSectionInformationListForEndUserDisplay.Insert(0, _productSelectionSection);
                    if (_questionSectionInformationListForEndUserDisplay != questionSectionInformationPreMull)
                    {
                        questionSectionInformationPreMull.Insert(0, _productSelectionSection);
                    }
                }

                HashSet<QuestionInformation> restrictToQuestions = null;
                if (DisplayOnlyQAndAWithLimitationsOrHardStopsForNewlyMulledUnits)
                {
                    // A null or empty restriction means the newly mulled units have nothing to ask
                    // about. The view falls back to common-over-all-units, drawing highlights are
                    // reset, and the pass restarts.
                    restrictToQuestions = GetQuestionsWithLimitationsOrHardStopsToRestrictTo(questionSectionInformationPreMullForOnlyGeneratingNewlyMulledUnits);
                    if ((restrictToQuestions == null || restrictToQuestions.Count == 0))
                    {
                        SwitchToDisplayQandAForCommonOverAllUnits();
                        SetImageHighlightingForCurrentlySelectedUnits();
                        continue;
                    }

                }

                // A null restrictToQuestions means no filtering. A non-null set limits the steps
                // to its questions.
                _stepsForEndUserDisplay = StepHelper.GetActiveStepsFromQandA(
                    _questionSectionInformationListForEndUserDisplay,
                    _possibleStepSet,
                    DisplayingQandAForCommonOverAllUnits(),
                    restrictToQuestions);

                // Breadcrumb and summary are refreshed before the empty-step check below, and this
                // may move _currentStepID.
                RefreshStepsAndSummaryControls();

                if (restrictToQuestions != null)
                {
                    // Even a non-empty restriction can leave no step, or a first step with no
                    // questions. That case falls back to the common view in the same way.
                    if (_stepsForEndUserDisplay.Steps.Count == 0 || _stepsForEndUserDisplay.Steps[0].Questions.Count == 0)
                    {
                        SwitchToDisplayQandAForCommonOverAllUnits();
                        SetImageHighlightingForCurrentlySelectedUnits();
                        continue;
                    }
                    else
                    {
                        // Keeps only the newly mulled units that some question in the first step
                        // refers to, either in SourceWindowGuids or as a SourceMulls entry whose
                        // MullID matches. For example, with NewlyMulledUnits {U1,U2} and only U2
                        // named by a first-step question, the selection becomes {U2}. SourceMulls
                        // entries are cast to Mull, so any other type would throw.
                        var showPreMulledUnits = new List<Guid>();
                        foreach (var mulledUnit in NewlyMulledUnits)
                        {
                            bool show = false;
                            foreach (var question in (_stepsForEndUserDisplay.Steps[0].Questions))
                            {
                                if (question.SourceWindowGuids != null && question.SourceWindowGuids.Contains(mulledUnit))
                                    show = true;
                                else if (question.SourceMulls != null)
                                {
                                    foreach (var o in question.SourceMulls)
                                    {
                                        if (((Mull)o).MullID == mulledUnit)
                                        {
                                            show = true;
                                            break;
                                        }
                                    }
                                }

                                if (show)  // loop exit optimization
                                    break;
                            }

                            if (show)  // loop exit optimization
                                showPreMulledUnits.Add(mulledUnit);
                        }

                        // The selection is replaced before its controls and names are refreshed,
                        // and the loop ends with the filtered view in place.
                        CurrentSelectedUnits = showPreMulledUnits;

                        RefreshSelectedUnitsControls();
                        RefreshSelectedUnitsDisplayNamesAndToolTips();

                        break;
                    }

                }
                else
                {
                    // Without a restriction a single pass is always enough.
                    break;
                }


            }

            // Snapshots are built only when questions were generated and the configuration turns
            // conflict notifications on. The starting list holds QA snapshots for the question
            // being answered, if one is set.
            if (!productSelectionOnly && _configInfo.ConfiguratorAppConfig.ShowConflictNotificationMessages)
            {
                List<QASnapshot> currentQAForWindowGroupClone = new List<QASnapshot>();
                if (_questionBeingAnswered != null && _questionBeingAnswered.SelectedQuestion != null)
                {
                    _questionBeingAnswered.SelectedQuestion.BuildQASnapshotList(
                        WindowGroup,
                        null,
                        string.Empty,
                        ref currentQAForWindowGroupClone, false, null, false);
                }

                // In selected-unit mode, snapshots come from steps built over the pre-mull list,
                // with the common flag on and no restriction, rather than from the user's filtered
                // steps.
                StepSetInformation stepsForSnapshots = _stepsForEndUserDisplay;
                if (questionSectionInformationPreMull != _questionSectionInformationListForEndUserDisplay)
                {
                    stepsForSnapshots = StepHelper.GetActiveStepsFromQandA(
                        questionSectionInformationPreMull,
                        _possibleStepSet,
                        true, null);
                }
                // The new snapshots combine the step questions with the answering-question
                // snapshots collected above.
                List<QASnapshot> newQAForCurrentWindowGroup = BusinessLogicQandA.BuildSnapshotsForSteps(
                    stepsForSnapshots,
                    WindowGroup,
                    currentQAForWindowGroupClone,
                    NumericDisplayParameters, false);
                //Generate and display any additional notification messages if OldQASnapshots already exists - this will exist any time all questions are generated after the first pass.
                if ((OldQASnapshots != null && !skipConflictNotifications))
                {
                    // Differences from the previous snapshots are placed at the front of both
                    // message lists. ConflictNotificationMessages records them so the next call
                    // can remove them from AllMessages at the top of its loop.
                    LimitationList conflictList = BusinessLogicQandA.GetQADifferenceMessages(WindowGroup, OldQASnapshots, newQAForCurrentWindowGroup, false);
                    ConflictNotificationMessages.InsertRange(0, conflictList);
                    AllMessages.InsertRange(0, conflictList);
                }
                //Save new snapshot of QA set for future reference
                OldQASnapshots = newQAForCurrentWindowGroup;
            }

            // Fills QuestionLimitationList, which RefreshQuestionsForStep reads when it attaches
            // limitations, and also reports which question triggered the conflicts. This runs in
            // product-selection-only passes too.
            ConfigurationSessionHelper.BuildQuestionLimitationList(
                QuestionLimitationList,
                out _questionThatTriggeredConflictNotifications,
                _questionBeingAnswered,
                WindowGroup,
                _questionSectionInformationListForEndUserDisplay,
                AllMessages,
                ConflictNotificationMessages);

            // The question panel is rebuilt last, after limitations are known. The drawing then
            // shows a hand cursor only when it has primes, more than one unit is selectable and
            // the newly-mulled restriction is off.
            RefreshQuestionsForStep();

            //Enable/disable highlighting for questions represented in the drawing
            ctrlDrawingContainer.Cursor = ctrlDrawingContainer.DrawingContainerInitialized
                && ctrlDrawingContainer.HasDrawingPrimes()
                && SelectableUnits.Count > 1 && !DisplayOnlyQAndAWithLimitationsOrHardStopsForNewlyMulledUnits ?
                Cursors.Hand : null;
        }

        /// <summary>
        /// Sets CurrentProductTree and refreshes the product-selection questions. When
        /// createNewProductSelectionSection is true, null is passed so a new section is returned
        /// and stored. Otherwise the existing section is passed and the return value is thrown
        /// away, so only changes made to that passed section remain.
        /// </summary>
        private void RefreshProductSelectionSection(ProductTreeInfo productTreeToUse, bool createNewProductSelectionSection)
        {
            CurrentProductTree = productTreeToUse;
            QuestionSectionInformation productSelectionSection = BusinessLogicQandA.RefreshProductSelectionQuestions(
                createNewProductSelectionSection ? null : _productSelectionSection,
                productTreeToUse.ProductTree,
                _productSelectionIsForChangeWorkflow,
                DisplayingQandAForSelectedUnits() || IsSubconfigurator,
                _selectedWindowset,
                _selectedWindowsetIndex,
                WindowGroup,
                _configInfo.AllDataAccess,
                false,
                0,
                m_iSelectedGuidedProductSelectionNodeID
                );

            if (createNewProductSelectionSection)
            {
                _productSelectionSection = productSelectionSection;
            }
        }

        /// <summary>
        /// Must run after _productSelectionSection is set. It hands the helper the current context,
        /// state, change-workflow flag and product tree along with an empty list of quick codes.
        /// </summary>
        private void FilterProductSelectionSection()
        {
            var pricingInformationToRemove = new List<QuickCode>();
            ConfigurationSessionHelper.FilterProductSelectionSection(
                _configInfo,
                Context,
                _productSelectionIsForChangeWorkflow,
                CurrentConfiguratorState,
                _productSelectionSection,
                NumericDisplayParameters,
                CurrentProductTree,
                pricingInformationToRemove);
        }

        /// <summary>
        /// Returns null when the newly-mulled flag is off. Otherwise it starts from every limited
        /// or stopped question in the display list and drops any that match a limited or stopped
        /// pre-mull question. Two questions match when BrandID, step question type and question
        /// record ID are all equal. For example, a glass question limited both for the new unit and
        /// for the pre-mull group is dropped.
        /// </summary>
        private HashSet<QuestionInformation> GetQuestionsWithLimitationsOrHardStopsToRestrictTo(List<QuestionSectionInformation> questionSectionInformationListForPreMullUnits)
        {
            HashSet<QuestionInformation> restrictToQuestions = null;
            if (DisplayOnlyQAndAWithLimitationsOrHardStopsForNewlyMulledUnits)
            {
                restrictToQuestions = new HashSet<QuestionInformation>();
                foreach (var question in GetQuestionsWithHardStopsOrLimitations(this._questionSectionInformationListForEndUserDisplay))
                {
                    if (!restrictToQuestions.Contains(question))
                        restrictToQuestions.Add(question);
                }


                // A null pre-mull list leaves the display-list questions unfiltered.
                if (questionSectionInformationListForPreMullUnits != null)
                {
                    foreach (var questionForAllPreMulledUnits in GetQuestionsWithHardStopsOrLimitations(questionSectionInformationListForPreMullUnits))
                    {
                        var removeQuestions = new List<QuestionInformation>();
                        foreach (var question in restrictToQuestions)
                        {
                            // if you ask a question for a pre-mull group with a limitation,
                            // and you ask the same question for the new unit with a limitation,
                            // then the new unit limitation is being caused by your pre-mull unit choice...so don't ask them about this choice...
                            if (question.BrandID == questionForAllPreMulledUnits.BrandID 
                                && StepHelper.GetStepQuestionTypeFromQuestion(question) == StepHelper.GetStepQuestionTypeFromQuestion(questionForAllPreMulledUnits)
                                && string.Equals(question.GetQuestionRecordID(), questionForAllPreMulledUnits.GetQuestionRecordID()))
                                removeQuestions.Add(question);
                        }
                        foreach (var question in removeQuestions)
                        {
                            restrictToQuestions.Remove(question);
                        }
                    }
                }

            }

            return restrictToQuestions;
        }

        /// <summary>
        /// A lazy iterator, evaluated only while the caller enumerates it. It first yields unlocked
        /// questions that FindLimitationSourceQuestions traces from hard-stop messages, then
        /// unlocked soft-stop questions from every section. The same question can come out more
        /// than once, and the caller collapses repeats in a HashSet.
        /// </summary>
        private IEnumerable<QuestionInformation> GetQuestionsWithHardStopsOrLimitations(List<QuestionSectionInformation> QAList)
        {



            if (AllMessages != null)
            {
                foreach (Limitations message in AllMessages)
                {

                    if (message.IsHardStop)
                    {
                        List<QuestionInformation> alteredQuestions = BusinessLogicDEC.FindLimitationSourceQuestions(message, WindowGroup, QAList);
                        if (alteredQuestions != null && alteredQuestions.Count > 0)
                        {

                            foreach (var question in alteredQuestions)
                            {
                                if (!question.IsLocked)
                                {
                                    yield return question;
                                }
                            }
                        }
                    }

                }

            }

            // QAList is enumerated without a null check. The one caller here passes the display
            // list, or the pre-mull list after checking it for null.
            foreach (var section in QAList)
            {
                foreach (var question in section.EnumerateQuestions())
                {
                    if (question.StopType == StopTypeEnum.SoftStop && !question.IsLocked)
                        yield return question;
                }
            }
        }
        /// <summary>
        /// The breadcrumb can change _currentStepID and _selectedStepName through ref. A fallback
        /// text block appears when no step is visible, and the summary opens the section of the
        /// current step, if there is one.
        /// </summary>
        private void RefreshStepsAndSummaryControls()
        {
            headerBreadCrumb.RefreshSteps(
                _stepsForEndUserDisplay,
                ref _currentStepID,
                ref _selectedStepName,
                this.Resources.MergedDictionaries);

            tbNoBreadCrumbs.Visibility = headerBreadCrumb.HasAnyVisibleSteps ? Visibility.Collapsed : Visibility.Visible;

            stepsSummaryControl.RefreshSummaryControl(
                _stepsForEndUserDisplay,
                this.Resources.MergedDictionaries);

            if (_currentStepID.HasValue)
            {
                stepsSummaryControl.ExpandSectionForStep(_currentStepID.Value);
            }
        }

        /// <summary>
        /// Clears the question panel, then rebuilds it only when the current step still exists in
        /// the step set. Each question becomes a wrapper holding one or more question controls and
        /// its deduplicated limitations, and the next-step area is added afterward.
        /// </summary>
        private void RefreshQuestionsForStep()
        {
            RemoveAllQuestionsInStep(true);
            if (_currentStepID.HasValue && _stepsForEndUserDisplay.GetStepByID(_currentStepID.Value) != null)
            {
                foreach (QuestionInformation question in _stepsForEndUserDisplay.GetStepByID(_currentStepID.Value).Questions)
                {
                    // Extra fields are loaded per question, and the display type depends on them.
                    KeyValuePair<string, string>[] extraFields = BusinessLogicQandA.LoadExtraFieldsForQuestion(
                        question,
                        _configInfo.AllDataAccess,
                        WindowGroup);

                    StepsQuestionDisplayType displayType = GetDisplayTypeForQuestion(question, extraFields);

                    // Changed-unit IDs are computed only for question classes that can update the
                    // drawing; otherwise the list stays empty. A null SelectedWindowIDs counts as
                    // zero windows.
                    List<Guid> changedUnitIDs = new List<Guid>();
                    if (BusinessLogicQandA.QuestionClassSupportsUpdateDrawing(question.QuestionClass))
                    {
                        int selectedWindowIDsCount = 0;
                        if (SelectedWindowIDs != null)
                        {
                            selectedWindowIDsCount = SelectedWindowIDs.Count;
                        }
                        changedUnitIDs = BusinessLogicQandA.GetUnitIDsForQuestionInformation(
                            question,
                            WindowGroup,
                            SelectedHorizontalMullIDs,
                            SelectedVerticalMullIDs,
                            selectedWindowIDsCount);
                    }
                    StepsQuestionWrapper wrapper = new StepsQuestionWrapper(
                        question,
                        _configInfo,
                        Resources.MergedDictionaries,
                        ParentWindow,
                        changedUnitIDs);
                    // The wrapper's differs and update-drawing events go to this control's
                    // handlers. QuestionWrapper_UpdateDrawing is defined at the end of this file.
                    wrapper.DiffersClicked += new DiffersClickedEventHandler(QuestionWrapper_DiffersClicked);
                    wrapper.UpdateDrawing += new UpdateDrawingClickedEventHandler(QuestionWrapper_UpdateDrawing);

                    // Questions with differs breakouts use icon display types as one combined
                    // differs control, and other display types as one control per subquestion.
                    if (question.HasDiffersBreakoutQuestions)
                    {
                        if (displayType == StepsQuestionDisplayType.MultiChoiceSmallIcons
                            || displayType == StepsQuestionDisplayType.MultiChoiceLargeIcons)
                        {
                            //Display Cost Difference Order, compute it once then clone it for each question using the same tipToTip
                            DimensionList standardDimensionSet = null;
                            // The baseline for price differences is used only when customer price
                            // differences are shown and the question is a width or height
                            // dimension. The control receives a Clone() of the tip-to-tip
                            // dimension list, not the list itself.
                            if (ShowCustomerPriceDifferenceOnAnswers)
                            {
                                if (question.QuestionClass == QuestionClass.HDimension
                                    || question.QuestionClass == QuestionClass.VDimension)
                                {
                                    standardDimensionSet = (DimensionList)BusinessLogicQandA.GetTipToTipDimensionListForCurrentQuestion(
                                        _questionSectionInformationListForEndUserDisplay,
                                        question)
                                        .Clone();
                                }
                            }

                            //Get the various changed units for every question
                            Dictionary<int, List<Guid>> changedUnitsForQuestions = new Dictionary<int, List<Guid>>();
                            // Changed units are keyed by each subquestion's DiffersBreakoutIndex.
                            // Dictionary.Add throws if two subquestions share an index.
                            foreach (var subquestion in question.SubQuestions)
                            {
                                changedUnitsForQuestions.Add(
                                    subquestion.DiffersBreakoutIndex,
                                    BusinessLogicQandA.GetUnitIDsForQuestionInformation(
                                        subquestion,
                                        WindowGroup,
                                        SelectedHorizontalMullIDs,
                                        SelectedVerticalMullIDs,
                                        SelectedWindowIDs.Count));
                            }

                            List<Guid> activeUnitIDs = GetCurrentlySelectedUnitsInDrawing();
                            StepsDiffersMultiChoiceUnitWithAnswer Control = new Steps.Questions.StepsDiffersMultiChoiceUnitWithAnswer(
                                question,
                                0,
                                _configInfo,
                                CurrentProductTree,
                                _computedSizeInformation,
                                NumericDisplayParameters,
                                CallWidthDimensionUsesDiffersBreakout,
                                CallHeightDimensionUsesDiffersBreakout,
                                _productSelectionSection,
                                displayType,
                                Resources.MergedDictionaries,
                                _clonedQuote,
                                _currentCustomerPricing,
                                standardDimensionSet,
                                _currentWindowGroupCloneSnapshot,
                                _dataAccessClone,
                                ShowCustomerPriceDifferenceOnAnswers,
                                activeUnitIDs,
                                _questionSectionInformationListForEndUserDisplay,
                                ParentWindow);
                            // Event handlers are attached and the control is added to the wrapper
                            // with its per-subquestion unit map before Initialize runs.
                            Control.AnswerListLostFocus += AnswerList_AnswerListLostFocus;
                            Control.SelectAnswer += new SelectAnswerEventHandler(AnswerList_SelectAnswer);
                            Control.QuoteCloned += new QuoteClonedEventHandler(AnswerList_QuoteCloned);
                            wrapper.AddDiffersMultiChoiceControl(Control, changedUnitsForQuestions);
                            Control.Initialize();
                        }
                        else
                        {
                            // Each subquestion gets its own control and its own list of changed
                            // units.
                            foreach (var subquestion in question.SubQuestions)
                            {
                                List<Guid> subquestionChangedUnitIDs = BusinessLogicQandA.GetUnitIDsForQuestionInformation(
                                    subquestion,
                                    WindowGroup,
                                    SelectedHorizontalMullIDs,
                                    SelectedVerticalMullIDs,
                                    SelectedWindowIDs.Count);
                                AddQuestionControlToWrapper(
                                    displayType,
                                    subquestion,
                                    wrapper,
                                    subquestionChangedUnitIDs);
                            }
                        }
                    }
                    else
                    {
                        AddQuestionControlToWrapper(
                            displayType,
                            question,
                            wrapper);
                    }

                    // Limitations attach when they belong to the question itself, or to one of its
                    // subquestions when the limitation's question is a differs breakout. Duplicate
                    // message text is shown once: two subquestions with the same message text add
                    // one limitation.
                    var existingLimitations = new HashSet<string>();
                    foreach (var questionAssociation in QuestionLimitationList)
                    {
                        if (questionAssociation.Item1 == question ||
                            (questionAssociation.Item1.IsDiffersBreakoutQuestion && 
                             question.SubQuestions != null &&
                             question.SubQuestions.Any(x => questionAssociation.Item1 == x)))
                        {
                            if (!existingLimitations.Contains(questionAssociation.Item2.Message))
                            {
                                wrapper.AddLimitation(questionAssociation.Item2);
                                existingLimitations.Add(questionAssociation.Item2.Message);
                            }
                        }
                    }
                    // The wrapper is added to the panel only after its controls and limitations
                    // are set up.
                    stackPanelQuestions.Children.Add(wrapper);
                }

            }

            // Limitations are updated once all wrappers exist. In normal states the next-step
            // panel appears after the questions when there is a next step. In a subconfigurator it
            // appears with the cancel-mull button and no next button. In product selection the
            // next button is Hidden, which still takes layout space, unlike Collapsed.
            UpdateLimitations();
            if (CurrentConfiguratorState != CurrentConfiguratorState.Subconfigurator
                && CurrentConfiguratorState != CurrentConfiguratorState.ProductSelection)
            {
                StepInformation nextStep = _currentStepID.HasValue ? _stepsForEndUserDisplay.GetNextStep(_currentStepID.Value) : null;
                if (nextStep != null)
                {
                    textBlockNextStepName.Text = nextStep.DisplayName;
                    buttonNextStep.Tag = nextStep;
                    buttonNextStep.Visibility = Visibility.Visible;
                    stackPanelQuestions.Children.Add(stackPanelNextStep);
                }
                else
                {
                    buttonNextStep.Visibility = Visibility.Collapsed;
                }
            }
            else if (CurrentConfiguratorState == CurrentConfiguratorState.Subconfigurator)
            {
                buttonCancelMull.Visibility = Visibility.Visible;
                buttonNextStep.Visibility = Visibility.Collapsed;
                stackPanelQuestions.Children.Add(stackPanelNextStep);
            }
            else
            {
                buttonNextStep.Visibility = Visibility.Hidden;
            }
        }

        /// <summary>
        /// Used to refresh product selection after a wrapping index selection is made
        /// </summary>
        private void RefreshQuestionsDuringProductSelection()
        {

            // The display list becomes just the product-selection section. It is filtered again,
            // then steps are built with the common flag on and no restriction.
            _questionSectionInformationListForEndUserDisplay = new List<QuestionSectionInformation>() { _productSelectionSection };

            FilterProductSelectionSection();
            
            _stepsForEndUserDisplay = StepHelper.GetActiveStepsFromQandA(
                _questionSectionInformationListForEndUserDisplay,
                _possibleStepSet,
                true, null
                );
            // Selectable units are emptied before the breadcrumb, summary and question panel are
            // refreshed, in that order, so the current step is settled before questions load.
            SelectableUnits = new List<SelectableUnitInformation>();
            RefreshStepsAndSummaryControls();
            RefreshQuestionsForStep();
        }
        #region Event Handlers
        /// <summary>
        /// Acts only in the common-over-all-units display: the event's units become the active
        /// image items, with false passed as the second argument.
        /// </summary>
        private void QuestionWrapper_UpdateDrawing(object sender, UpdateDrawingClickedEventArgs e)
        {
            //Add in the units interacted with.

            if (DisplayingQandAForCommonOverAllUnits())
            {
                SetActiveImageItems(e.UnitIDsForDrawing, false);
            }


        }
        #endregion

        #region Helper Functions
        /// <summary>
        /// Records the step-configurator layout and the actual rendered widths of the left and
        /// right columns in the parent window's preferences object.
        /// </summary>
        private void SaveLayoutPreferencesToConfiguratorPreferencesObject()
        {
            ParentWindow.ConfiguratorPreferences.DECLayout = ApplicationPrefs.DECFormLayouts.StepConfigurator;
            ParentWindow.ConfiguratorPreferences.CombinedLeftSideWidth = colLeftSide.ActualWidth;
            ParentWindow.ConfiguratorPreferences.CombinedRightSideWidth = colRightSide.ActualWidth;
        }
        #endregion
    }
}
