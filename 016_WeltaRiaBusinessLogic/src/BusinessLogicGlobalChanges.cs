using WeltaRia.BusinessLogic.Resources;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Globalization;
using ZALDETIA.CommonLibrary.Preferences;
using System.Linq;
using ZALDETIA.CommonLibrary;
using ZALDETIA.ApplicationObject;
using WeltaRia.Data;

namespace WeltaRia.BusinessLogic
{
    /// <summary>
    /// Holds only constants and static methods, plus one private nested workflow class. No state
    /// persists between calls: everything moves through parameters, ref and out flags, the
    /// GlobalChange objects themselves and the result list passed in.
    /// </summary>
    public class BusinessLogicGlobalChanges
    {
        #region CONSTANTS

        /// <summary>
        /// Name that a grille-pattern change must carry when QuotingPreferences.CheckForTranslation
        /// is false; when it is true, the translated name from QuotingPreferences is used instead.
        /// Either way, a change whose name equals the window's own grille pattern question display
        /// name also matches.
        /// </summary>
        public const string HardCodedQuestionName_GrillePattern = "Grille Pattern";
        /// <summary>
        /// Grille-type counterpart of the pattern constant above: it is compared with the change
        /// name only when translation checking is off. The window's own grille type question
        /// display name is always accepted as an alternative match.
        /// </summary>
        public const string HardCodedQuestionName_GrilleType = "Grille Type";

        #endregion

        #region Apply Changes Methods

        /// <summary>
        /// Entry point that runs every change in globalChanges against windowGroup. The result's
        /// first flag ends up true when side effects were off, or when no limitation above OK was
        /// found after the changes. Its second flag says whether a product-selection change was
        /// applied. If that happens, ConfiguredWindowGroup is returned holding the group that was
        /// changed, which may differ from windowGroup. resultsList is cleared only on the failed
        /// product-selection path, so callers must be ready for it to receive entries from every
        /// stage.
        /// </summary>
        public static GlobalChangesWindowGroupResult ApplyGlobalChangesToWindowGroup(AWindowGroup windowGroup, StopTypeEnum unansweredStopType, GlobalChangeList globalChanges, bool doSideEffects, List<Guid> lineItemIDs, bool allLines, out bool wasSuccessful, out bool madeAnyChanges, GlobalChangesResultInfoList resultsList, string unitIndicator, bool ignoreLimitations, bool ignoreVisibilityOfQandA, ref AWindowGroup ConfiguredWindowGroup, AnsweredBy answeredBy = AnsweredBy.PartNumberGlobalChange, MultiBrandDataAccess dctDataAccess = null, clsApplicationObject centerpointAppObject = null, ConfiguratorAppObject configAppObject = null, int? productId = null)
        {
            // Product-selection changes are excluded from the staged loop because
            // ApplyGlobalChangesToProductSelection, which receives the full list, handles them
            // separately.
            GlobalChangeList globalChangesToRun = new GlobalChangeList(globalChanges.Where(x => x.IsProductSelection == false).ToArray());
            bool windowGroupDoesNotMeetMinMaxRequirements = false;
            madeAnyChanges = false;
            wasSuccessful = true;
            // Limitations are ignored either on request or when a user object exists and passes
            // the "AllowHardLimitations" security check. A successful product selection below
            // forces this to true regardless.
            bool ignoreLimits = ignoreLimitations || (windowGroup.DataAccess.UserObject != null && windowGroup.DataAccess.UserObject.ValidateSecurity("AllowHardLimitations"));
            // Mull groups are recalculated before the list is taken, so the snapshot below and the
            // later unanswered-question report walk the current grouping. The list comes from the
            // group passed in, even if product selection later replaces windowGroup.
            windowGroup.CalcMullWindowGroups(true);
            MullWindowGroupList mullWindowGroupList = windowGroup.GetMullWindowGroups(true);
            // These two lists record the names of questions that were already unanswered before
            // any change ran. The later report then flags only questions that were answered before
            // and became unanswered, so preexisting gaps are not reported again. The lists stay
            // empty when unansweredStopType is None.
            List<string> emptyWindQuestions = new List<string>();
            List<string> emptyUnitQuestions = new List<string>();
            if (unansweredStopType != StopTypeEnum.None)
            {
                foreach (AMullWindowGroup oMull in mullWindowGroupList)
                {
                    foreach (QuestionGroup oQG in oMull.WrappingDLL.QuestionGroups)
                    {
                        foreach (Question oQ in oQG.Questions)
                        {
                            // Names are stored once each; a duplicate display name on another mull
                            // or window is covered by the first entry, because the later check is
                            // done by name, not by question instance.
                            if (oQ.IsNotAnswered(true) && !emptyWindQuestions.Contains(oQ.DisplayName))
                            {
                                emptyWindQuestions.Add(oQ.DisplayName);
                            }
                        }
                    }
                    // Only the top-level windows' question groups are scanned here, not sub-units.
                    // CheckForUnansweredQuestions later recurses into sub-units but compares them
                    // against this same name list.
                    for (int iWindow = 0; iWindow < oMull.Windows.Count; iWindow++)
                    {
                        AWindow oWindow = oMull.Windows[iWindow];
                        foreach (QuestionGroup oQG in oWindow.QuestionGroups)
                        {
                            foreach (Question oQ in oQG.Questions)
                            {
                                if (oQ.IsNotAnswered(true) && !emptyUnitQuestions.Contains(oQ.DisplayName))
                                {
                                    emptyUnitQuestions.Add(oQ.DisplayName);
                                }
                            }
                        }
                    }
                }
            }

            //apply grille changes after window questions since there are some cases where grille changes override window question changes
            int grilleQuestionGroupOrder = windowGroup.DataAccess.GetGrilleQuestionGroupOrder();
            // A grille group order of 0 is treated as having no grille group, and the order
            // becomes int.MaxValue. Then the before-grille pass covers every group order below
            // int.MaxValue and the after-grille pass, which needs an order strictly above
            // int.MaxValue, matches nothing. Example: with order 50, the first pass takes groups 0
            // to 49 and the third pass groups 51 and up; a group with order exactly 50 falls in
            // neither window-question pass.
            if (grilleQuestionGroupOrder == 0)
            {
                grilleQuestionGroupOrder = int.MaxValue;
            }
            //First look for Part Number Changes and apply those.  If a change should occur we should apply them first since there might be question or grille matches based off the new part number
            ApplyGlobalChangesToProductSelectionResult productSelectionResult = ApplyGlobalChangesToProductSelection(windowGroup, globalChanges, resultsList, false, ref ConfiguredWindowGroup, dctDataAccess, centerpointAppObject, configAppObject, productId);
            bool productSelectionChangeAttemptedAndFailed = false;
            // A product change was applied to a separate configured group. All further changes are
            // redirected to that group, and the ref is cleared for the duration; it is handed back
            // near the end. Every line is selected and limits are ignored so the remaining changes
            // reach the whole new unit.
            if (productSelectionResult.AppliedChanges && ConfiguredWindowGroup != null)
            {
                windowGroup = ConfiguredWindowGroup;
                ConfiguredWindowGroup = null;
                allLines = true;
                ignoreLimits = true;
            }
            else if (productSelectionResult.AppliedChanges)
            {
                allLines = true;
                ignoreLimits = true;
            }
            else if (productSelectionResult.ShouldApplyChanges && ConfiguredWindowGroup != null && !productSelectionResult.AppliedChanges)
            {
                productSelectionChangeAttemptedAndFailed = true;
            }
            else if (productSelectionResult.ShouldApplyChanges && !productSelectionResult.AppliedChanges)
            {
                resultsList.Clear();
                wasSuccessful = false;
                foreach (GlobalChange change in globalChanges)
                {
                    change.TriedToApplyGlobalChange = true;
                }
                resultsList.AddGlobalChangeResult(Strings.ProductChange, string.Empty, GlobalChangeResult.UnableToTranslationResult, Strings.Globalchangefailedmatchingproductnotfound, string.Empty, false);
                return new GlobalChangesWindowGroupResult(false, false);
            }

            if (!productSelectionChangeAttemptedAndFailed)
            {
                // These are lazy caches of all grille app and grille pattern question display
                // names. They are filled at most once, by the grille-question target search, and
                // then shared across every round of the loop.
                List<string> allGrilleAppQuestionDisplayNames = null; List<string> allGrillePatternQuestionDisplayNames = null;
                GlobalChangeStages stage = GlobalChangeStages.WindowQuestionsBeforeGrilles;
                bool runStages = true;
                // The loop ends when all changes have been applied or the Wrapping stage finds
                // nothing. A change that never matches any target simply stays in
                // globalChangesToRun and is neither applied nor reported here.
                while (runStages && globalChangesToRun.Count > 0)
                {
                    // Targets are rebuilt from scratch each iteration for every pending change,
                    // because the previous application may have altered answers, visibility or
                    // grilles.
                    List<FindGlobalChangeTarget> listChangeTargets = new List<FindGlobalChangeTarget>();
                    foreach (GlobalChange gc in globalChangesToRun)
                    {
                        switch (stage)
                        {
                            case GlobalChangeStages.WindowQuestionsBeforeGrilles:
                                // The before-grille window pass covers question groups with order
                                // strictly between int.MinValue and the grille group order.
                                List<FindGlobalChangeTarget> list = FindGlobalChangeTargets(windowGroup, gc, lineItemIDs, allLines, int.MinValue, grilleQuestionGroupOrder, ignoreVisibilityOfQandA, GlobalChangeQuestionStages.WindowBeforeGrilles);
                                if (list != null && list.Count > 0)
                                {
                                    listChangeTargets.AddRange(list);
                                }
                                break;
                            case GlobalChangeStages.Grilles:
                                // The grille pass shares its display-name caches by ref, so the
                                // data-access lookup inside happens at most once per call of this
                                // method.
                                List<FindGlobalChangeTarget> gl = FindGlobalChangeTargetsForGrilles(windowGroup, gc, lineItemIDs, allLines, grilleQuestionGroupOrder, ignoreVisibilityOfQandA, ref allGrilleAppQuestionDisplayNames, ref allGrillePatternQuestionDisplayNames);
                                if (gl != null && gl.Count > 0)
                                {
                                    listChangeTargets.AddRange(gl);
                                }
                                break;
                            case GlobalChangeStages.WindowQuestionsAfterGrilles:
                                // The after-grille window pass covers groups strictly between the
                                // grille order and int.MaxValue, which is why grille changes can
                                // override earlier window answers and be overridden by later ones.
                                List<FindGlobalChangeTarget> listAfter = FindGlobalChangeTargets(windowGroup, gc, lineItemIDs, allLines, grilleQuestionGroupOrder, int.MaxValue, ignoreVisibilityOfQandA, GlobalChangeQuestionStages.WindowAfterGrilles);
                                if (listAfter != null && listAfter.Count > 0)
                                {
                                    listChangeTargets.AddRange(listAfter);
                                }
                                break;
                            case GlobalChangeStages.Wrapping:
                                List<FindGlobalChangeTarget> wrapChangeList = FindGlobalChangeTargetsForWrapping(windowGroup, gc, lineItemIDs, allLines, ignoreVisibilityOfQandA);
                                if (wrapChangeList != null && wrapChangeList.Count > 0)
                                {
                                    listChangeTargets.AddRange(wrapChangeList);
                                }
                                break;
                            default:
                                break;
                        }
                    }
                    #region A Question Change was Found and Should be Applied
                    if (listChangeTargets.Count > 0)
                    {
                        // Exactly one change runs per iteration: the target sorting first by
                        // stage, then by group order, then by question order. Example: a change
                        // targeting a group with order 3 beats one targeting order 7 in the same
                        // stage. The chosen target only decides which change runs next; the apply
                        // method then applies that whole change across every selected line, not
                        // just the target's window.
                        FindGlobalChangeTarget currentChangeToApply = listChangeTargets.OrderBy(c => c.Stage).ThenBy(c => c.Group.GroupOrder).ThenBy(c => c.Question.QuestionOrder).First();
                        switch (stage)
                        {
                            case GlobalChangeStages.WindowQuestionsBeforeGrilles:
                                // The order bounds match those used to find the target, so the
                                // apply step looks at the same question groups the search saw.
                                ApplyGlobalChangesToWindowQuestions(windowGroup, new GlobalChangeList(currentChangeToApply.Change), lineItemIDs, allLines, doSideEffects, ignoreLimits, ref wasSuccessful, ref madeAnyChanges, resultsList, false, int.MinValue, grilleQuestionGroupOrder, unitIndicator, ignoreVisibilityOfQandA, ref ConfiguredWindowGroup, answeredBy);
                                break;
                            case GlobalChangeStages.WindowQuestionsAfterGrilles:
                                ApplyGlobalChangesToWindowQuestions(windowGroup, new GlobalChangeList(currentChangeToApply.Change), lineItemIDs, allLines, doSideEffects, ignoreLimits, ref wasSuccessful, ref madeAnyChanges, resultsList, false, grilleQuestionGroupOrder, int.MaxValue, unitIndicator, ignoreVisibilityOfQandA, ref ConfiguredWindowGroup, answeredBy);
                                break;
                            case GlobalChangeStages.Grilles:
                                // Grille changes take no limitation or configured-group arguments;
                                // they apply directly and do not go through DoSideEffects.
                                ApplyGlobalChangesToGrilles(windowGroup, new GlobalChangeList(currentChangeToApply.Change), lineItemIDs, allLines, doSideEffects, ref wasSuccessful, ref madeAnyChanges, resultsList, false, unitIndicator, ignoreVisibilityOfQandA, answeredBy);
                                break;
                            case GlobalChangeStages.Wrapping:
                                ApplyGlobalChangesToWrappingQuestions(windowGroup, new GlobalChangeList(currentChangeToApply.Change), lineItemIDs, allLines, doSideEffects, ignoreLimits, ref wasSuccessful, ref madeAnyChanges, resultsList, false, unitIndicator, ignoreVisibilityOfQandA, ref ConfiguredWindowGroup, answeredBy);
                                break;
                            default:
                                break;
                        }
                        // Removing the change guarantees each change is applied at most once by
                        // this loop. The continue statement keeps the same stage, so the stage
                        // advances only after a scan finds nothing.
                        globalChangesToRun.Remove(currentChangeToApply.Change);
                        continue;
                    }
                    #endregion
                    else
                    {
                        // Stages advance strictly in the order before-grille, grilles,
                        // after-grille, wrapping, then stop. There is no path back to an earlier
                        // stage, even if a later change would make an earlier question match.
                        switch (stage)
                        {
                            case GlobalChangeStages.WindowQuestionsBeforeGrilles:
                                stage = GlobalChangeStages.Grilles;
                                break;
                            case GlobalChangeStages.Grilles:
                                stage = GlobalChangeStages.WindowQuestionsAfterGrilles;
                                break;
                            case GlobalChangeStages.WindowQuestionsAfterGrilles:
                                stage = GlobalChangeStages.Wrapping;
                                break;//also needs to stop at wrapping questions
                            case GlobalChangeStages.Wrapping:
                                runStages = false;
                                break;
                            default:
                                break;
                        }
                    }
                }

                if (doSideEffects)
                {
                    // DrawMe is expected to refresh start positions itself when
                    // DrawMeUpdatesStartYs is set; otherwise they are calculated here first so the
                    // drawing uses current positions.
                    if (!windowGroup.DrawMeUpdatesStartYs)
                    {
                        windowGroup.CalculateStartYs();
                    }
                    windowGroup.DrawMe();
                    bool anyLimitations = false;
                    System.Collections.ArrayList arylLimit;
                    // Limitations are checked after all changes. Any level other than OK cancels
                    // the whole run's success: madeAnyChanges and wasSuccessful are both cleared,
                    // and one result line is added per failing limitation. When limits are
                    // ignored, the list is computed but not inspected.
                    arylLimit = windowGroup.CalcAllLimitations(true, false);
                    if (arylLimit != null && arylLimit.Count > 0 && !ignoreLimits)
                    {
                        foreach (Limitations lLimitation in arylLimit)
                        {
                            if (lLimitation.LimitationLevel != LimitationLevels.OK)
                            {
                                anyLimitations = true;
                                madeAnyChanges = false;
                                wasSuccessful = false;
                                if (resultsList != null)
                                {
                                    resultsList.AddGlobalChangeResult("", "", GlobalChangeResult.SuccessButChangedAnswerToStayInLimits, lLimitation.Message, null, false);
                                }
                            }
                        }
                    }
                    // This flag is true when no limitation failed, and it also gates the
                    // unanswered-question report below, so units over their limits get no
                    // unanswered entries.
                    windowGroupDoesNotMeetMinMaxRequirements = !anyLimitations;

                    //Check questions to see if any are unanswered, if it should be set the flags
                    if (unansweredStopType != StopTypeEnum.None && windowGroupDoesNotMeetMinMaxRequirements)
                    {
                        #region Wrapping Questions:
                        // Both counters only feed fallback labels. iWindow is not reset per mull,
                        // so windows are numbered across the whole group. Example: two mulls of
                        // three windows each get fallback numbers 1 to 6.
                        int iMul = 0;
                        int iWindow = 0;
                        foreach (AMullWindowGroup oMull in mullWindowGroupList)
                        {
                            iMul++;
                            string sMulDisplayed = oMull.CommonDLL.GetVisualIndicator();
                            if (string.IsNullOrEmpty(sMulDisplayed))
                            {
                                sMulDisplayed = windowGroup.ParadigmPlusAppConfig.MullGroupDisplayText + " " + iMul;
                            }
                            if (!string.IsNullOrEmpty(unitIndicator))
                            {
                                sMulDisplayed = unitIndicator + " " + sMulDisplayed;
                            }
                            foreach (QuestionGroup oQG in oMull.WrappingDLL.QuestionGroups)
                            {
                                foreach (Question oQ in oQG.Questions)
                                {
                                    // Only wrapping questions that became unanswered during this
                                    // run are flagged; ones already empty were captured in
                                    // emptyWindQuestions at the start.
                                    if (oQ.IsNotAnswered(true) && !emptyWindQuestions.Contains(oQ.DisplayName))
                                    {
                                        if (resultsList != null)
                                        {
                                            resultsList.AddGlobalChangeResult(oQ.DisplayName, "", GlobalChangeResult.QuestionLeftNotAnswered, "", sMulDisplayed, false);
                                        }
                                        // The stop type is stored on the question itself and every
                                        // such question makes the run unsuccessful, even though
                                        // the change that caused it may have succeeded.
                                        oQ.StopType = unansweredStopType;
                                        wasSuccessful = false;
                                    }
                                }
                            }
                            foreach (AWindow oWindow in oMull.Windows)
                            {
                                iWindow++;
                                string sWindDisplayed = oWindow.VisualIndicator;
                                if (string.IsNullOrEmpty(sWindDisplayed))
                                {
                                    // The fallback label formats the running window number with
                                    // the localized unit text. The parent windowset name and
                                    // unitIndicator are then prepended in that order, giving "unit
                                    // windowset label".
                                    sWindDisplayed = string.Format(CultureInfo.InvariantCulture, Strings.UnitTextVisualIndicator, iWindow);
                                }
                                if (oWindow.ParentWindowset != null && !string.IsNullOrEmpty(oWindow.ParentWindowset.Name))
                                {
                                    sWindDisplayed = oWindow.ParentWindowset.Name + " " + sWindDisplayed;
                                }
                                if (!string.IsNullOrEmpty(unitIndicator))
                                {
                                    sWindDisplayed = unitIndicator + " " + sWindDisplayed;
                                }
                                // The check recurses into sub-units, appending each sub-unit's
                                // display name to the label.
                                CheckForUnansweredQuestions(oWindow, unansweredStopType, resultsList, emptyUnitQuestions, sWindDisplayed, ref wasSuccessful);
                            }
                        }
                        #endregion
                    }
                    // Grille steps are rebuilt and grilles reapplied once more after all changes
                    // and the unanswered checks, so the final grille state reflects every answer.
                    windowGroup.GrilleEngine.SetupSteps();
                    windowGroup.GrilleEngine.ApplyGrilles();
                }
                else
                {
                    // Without side effects nothing was written, so no limitation check ran and the
                    // group is reported as passing.
                    windowGroupDoesNotMeetMinMaxRequirements = true;
                }
            }

            // Hands the changed group back through the ref parameter. It may be the swapped-in
            // configured group, or the original when the product change was applied in place.
            if (productSelectionResult.AppliedChanges)
            {
                ConfiguredWindowGroup = windowGroup;
            }
            return new GlobalChangesWindowGroupResult(windowGroupDoesNotMeetMinMaxRequirements, productSelectionResult.AppliedChanges);
        }

        /// <summary>
        /// Flags every question of the window, then of each sub-unit recursively, that is
        /// unanswered now but was not in the starting snapshot. It sets the question's stop type,
        /// lowers wasSuccessful and adds a result when a list is given. Sub-unit labels grow by
        /// appending each SubUnitDisplayName. Example: "Unit 2" with sub-unit "Top" reports as
        /// "Unit 2 Top".
        /// </summary>
        private static void CheckForUnansweredQuestions(AWindow oW, StopTypeEnum UnansweredStopType, GlobalChangesResultInfoList Results, List<string> oEmptyWindQuestions, string Unit, ref bool wasSuccessful)
        {
            foreach (QuestionGroup oQG in oW.QuestionGroups)
            {
                foreach (Question oQ in oQG.Questions)
                {
                    if (oQ.IsNotAnswered(true) && !oEmptyWindQuestions.Contains(oQ.DisplayName))
                    {
                        if (Results != null)
                        {
                            Results.AddGlobalChangeResult(oQ.DisplayName, "", GlobalChangeResult.QuestionLeftNotAnswered, "", Unit, false);
                        }
                        oQ.StopType = UnansweredStopType;
                        wasSuccessful = false;
                    }
                }
            }
            foreach (AWindow oSub in oW.SubUnits)
            {
                string displayText = Unit;
                if (!string.IsNullOrEmpty(oSub.SubUnitDisplayName))
                {
                    displayText = displayText + " " + oSub.SubUnitDisplayName;
                }
                CheckForUnansweredQuestions(oSub, UnansweredStopType, Results, oEmptyWindQuestions, displayText, ref wasSuccessful);
            }
        }

        /// <summary>
        /// Handles changes flagged IsProductSelection by matching them to product-tree nodes or
        /// layout questions and selecting the answer in the product-selection section. When the
        /// resulting windowset has no windows yet, it also builds the unit. The result records
        /// whether product-selection work was in play and whether configuration succeeded.
        /// Returning in-play but not successful makes the caller abandon or skip the staged
        /// question changes.
        /// </summary>
        public static ApplyGlobalChangesToProductSelectionResult ApplyGlobalChangesToProductSelection(AWindowGroup windowgroup, GlobalChangeList globalChanges, GlobalChangesResultInfoList Results, bool skipWriteSuccess,
            ref AWindowGroup configuredWindowGroup,
            MultiBrandDataAccess dctDataAccess,
            clsApplicationObject centerpointAppObject,
            ConfiguratorAppObject configAppObject, int? productId)
        {
            //confgiured windowgroup is the wg we are going to apply the changes too.
            AWindowGroup wgToBeConfigured = null;
            // Changes go to the caller's configured group when one is supplied, and otherwise to
            // the group itself.
            if (configuredWindowGroup != null)
            {
                wgToBeConfigured = configuredWindowGroup;
            }
            else
            {
                wgToBeConfigured = windowgroup;
            }
            int numberOfChangesApplied = 0;
            int numberOfChangesToQuestions = 0;
            // Work happens only when some change is a product selection and either a configured
            // group was supplied or, without one, the group's config enables
            // TrackProductSelectionChangesForDec. Otherwise the method returns not-in-play.
            if ((globalChanges.Any(x => x.IsProductSelection) && configuredWindowGroup != null) || (configuredWindowGroup == null && windowgroup.ParadigmPlusAppConfig.TrackProductSelectionChangesForDec && globalChanges.Any(x => x.IsProductSelection) && windowgroup != null))
            {
                // A unit with more than one windowset is rejected before anything is changed. The
                // caller sees in-play but failed, and the in-place path then clears results and
                // reports the product change as failed.
                if (wgToBeConfigured.WindowSets.Count > 1)
                {
                    if (Results != null)
                    {
                        Results.AddGlobalChangeResult(Strings.ProductChange, string.Empty, GlobalChangeResult.NotApplied, Strings.Unitswithmorethan1windowsetarenotsupported, string.Empty, false);
                    }
                    return new ApplyGlobalChangesToProductSelectionResult(true, false);
                }
                ItemBusinessLogic itemBL = new ItemBusinessLogic(dctDataAccess, wgToBeConfigured.ParadigmPlusAppConfig, centerpointAppObject);
                AddFormBusinessLogic addLogic = new AddFormBusinessLogic(dctDataAccess, configAppObject, true);

                BusinessLogicLayoutQuestions onNativeCalcRun = new BusinessLogicLayoutQuestions(configAppObject, true);

                //setup dictionary to be filtered by nomenclature role
                Dictionary<int, HashSet<int>> dictionaryRestrictToWindowSetsPerNomenclature = null;
                // Choice of product restrictions: nomenclature brands restrict windowsets per
                // nomenclature; otherwise a non-zero productId restricts to that configured
                // catalog; otherwise the dictionary stays null and the tree is unrestricted.
                if (windowgroup.DataAccess.IsNomenclatureBrand)
                {
                    dictionaryRestrictToWindowSetsPerNomenclature = ItemBusinessLogic.GetRestrictToWindowSetsPerNomenclature(dctDataAccess, windowgroup, true);
                }
                else if (productId.HasValue && productId.Value != 0)
                {
                    dictionaryRestrictToWindowSetsPerNomenclature = ItemBusinessLogic.GetRestrictToWindowSetsForConfiguredTouchquoteCatalog(dctDataAccess, windowgroup, productId.Value);
                }
                else
                {
                    dictionaryRestrictToWindowSetsPerNomenclature = null;
                }

                // The product tree and the product-selection question section are built once here
                // and shared by every product-selection change in the loop.
                TreeNodeList nodeList = itemBL.GetProductTree(null, true, true, false, dictionaryRestrictToWindowSetsPerNomenclature, false, true);
                QuestionSectionInformation productSelSection = BusinessLogicQandA.RefreshProductSelectionQuestions(null, nodeList, wgToBeConfigured.WindowCount() > 0, false, wgToBeConfigured.WindowSets.Count > 0 ? wgToBeConfigured.WindowSets[0] : null, 0, wgToBeConfigured, dctDataAccess, false);
                // This keeps the windowset produced by the latest successful selection, so later
                // changes select against it and the wrap-up below can finish building it.
                AWindowset productSelectionWindowset = null;
                foreach (GlobalChange gc in globalChanges.Where(x => x.IsProductSelection))
                {
                    AWindowset windowsetToUse = null;
                    if (wgToBeConfigured.WindowSets.Count > 0)
                    {
                        windowsetToUse = wgToBeConfigured.WindowSets[0];
                    }
                    bool isChangeWorkflowPermitted; bool isChangeWorkflowAlwaysRequired;
                    BusinessLogicQandA.DetermineIfChangeWorkflowPermitted(wgToBeConfigured, windowsetToUse, true, false, out isChangeWorkflowPermitted, out isChangeWorkflowAlwaysRequired);
                    // The configurator state is derived from what the target group already holds.
                    // With windows it is DEC, with only windowsets it is a product change, and
                    // when empty it is a new line. This choice picks the tree info and is passed
                    // to SelectProductSelectionAnswer.
                    CurrentConfiguratorState currentConfiguratorState = CurrentConfiguratorState.ProductSelectionForNewLine;
                    if (wgToBeConfigured.WindowCount() > 0)
                    {
                        currentConfiguratorState = CurrentConfiguratorState.DEC;
                    }
                    else if (wgToBeConfigured.WindowSets.Count > 0)
                    {
                        currentConfiguratorState = CurrentConfiguratorState.ProductSelectionForChange;
                    }

                    ProductTreeInfo productSelectionAffectedIDInfo;
                    if (currentConfiguratorState == CurrentConfiguratorState.ProductSelectionForNewLine)
                    {
                        productSelectionAffectedIDInfo = ProductTreeInfo.CreateForInitialProductSelection(nodeList, dictionaryRestrictToWindowSetsPerNomenclature);
                    }
                    else
                    {
                        productSelectionAffectedIDInfo = ProductTreeInfo.CreateForMainConfiguratorDecMode(nodeList, dictionaryRestrictToWindowSetsPerNomenclature);
                    }
                    List<GlobalChangeRecord> changeRecordList = new List<GlobalChangeRecord>();
                    AnswerTag updateToTag = null;
                    // index ends as the position of the matched question within SubQuestions and
                    // is passed on to the answer selection.
                    int index = -1;
                    QuestionInformation questionInfo = null;
                    foreach (QuestionInformation question in productSelSection.SubQuestions)
                    {
                        index++;
                        if (question.QuestionClass == QuestionClass.WindowTreeNode)
                        {
                            //setup the GetAnswerForProductSelectionQuestion to look for a match between the product name and the global change name.  UniqueID is the unique identifier generated by product selection tabgroups.
                            foreach (TreeNode node in BusinessLogicQandA.GetTreeNodeChildren(question.TreeNodeAnswers))
                            {
                                // A tree node matches when its brand equals the change's BrandID
                                // and either its numeric ID, as an invariant-culture string,
                                // equals the change's Tag or its display name equals the
                                // replacement value. Example: Tag "17" matches the node whose ID
                                // is 17 of that brand.
                                if (node.BrandID == gc.BrandID && (node.ID.ToString(CultureInfo.InvariantCulture) == gc.Tag || node.DisplayName == gc.ReplacementValue))
                                {
                                    // The node's UniqueID and ID are passed so the tag lookup can
                                    // match on the integer ID. Only numberOfChangesToQuestions is
                                    // incremented for a tree match, not numberOfChangesApplied.
                                    updateToTag = GetAnswerTagForProductSelectionQuestion(question, productSelSection, productSelectionAffectedIDInfo, gc.ReplacementValue, node.UniqueID, node.ID, wgToBeConfigured, dctDataAccess);
                                    questionInfo = question;
                                    numberOfChangesToQuestions++;
                                    break;
                                }
                            }
                        }
                        // Layout questions are matched by question text equal to the change name,
                        // and then by an answer whose display name equals the replacement value.
                        if (questionInfo == null && question.QuestionClass == QuestionClass.LayoutQuestion && question.QuestionText == gc.Name)
                        {
                            foreach (Answer ans in question.Question.Answers)
                            {
                                //this is required for aluminum because we later need to check for updatetotags.IntdID == TreeNode.ID as well as TreeNode.UniqueID
                                if (ans.DisplayName == gc.ReplacementValue)
                                {
                                    updateToTag = GetAnswerTagForProductSelectionQuestion(question, productSelSection, productSelectionAffectedIDInfo, gc.ReplacementValue, ans.ID, 0, wgToBeConfigured, dctDataAccess);
                                    questionInfo = question;
                                    // numberOfChangesApplied counts only layout-answer matches. It
                                    // is later compared with the number of visible layout
                                    // questions to decide whether required answers must be
                                    // derived.
                                    numberOfChangesApplied++;
                                    numberOfChangesToQuestions++;
                                    break;
                                }
                            }
                            // Once a layout question with the change's name is reached, the scan
                            // of questions stops there, whether or not one of its answers matched.
                            break;
                        }
                        if (questionInfo != null)
                        {
                            break;
                        }
                    }
                    // Selection needs both a matched question and a resolved answer tag. When
                    // GetAnswerTagForProductSelectionQuestion finds no tag, the change is silently
                    // skipped and no result is written for it.
                    if (questionInfo != null && updateToTag != null)
                    {
                        // Earlier selections take priority: the windowset from the previous
                        // selection, if any, is used for BOM and costing; otherwise the group's
                        // first windowset is used.
                        AWindowset windowSetForBomAndCosting = null;
                        if (productSelectionWindowset != null)
                        {
                            windowSetForBomAndCosting = productSelectionWindowset;
                        }
                        else
                        {
                            windowSetForBomAndCosting = windowsetToUse;
                        }

                        SelectProductSelectionAnswerReturn returnUpdateQH = ItemBusinessLogic.SelectProductSelectionAnswer(
                            new SelectProductSelectionAnswerParams(
                                addLogic,
                                dctDataAccess,
                                true, //replace the existing tag
                                currentConfiguratorState,
                                productSelectionAffectedIDInfo,
                                index,
                                questionInfo,
                                onNativeCalcRun,
                                null,
                                isChangeWorkflowPermitted,
                                productSelSection,
                                windowSetForBomAndCosting,
                                true, //create if not defined
                                updateToTag,
                                gc.ReplacementValue,
                                windowSetForBomAndCosting,
                                wgToBeConfigured)
                            { ChangeWorkflowIsForClearAnswers = false }
                            , AnsweredBy.PartNumberGlobalChange);
                        // A success result is written as soon as the selection call returns,
                        // before the unit is built; failure to build shows up only in the final
                        // check below.
                        gc.TriedToApplyGlobalChange = true;
                        if (Results != null)
                        {
                            Results.AddGlobalChangeResult(gc.Name, gc.ReplacementValue, GlobalChangeResult.SuccessfulChangeToQuestionObject, String.Empty, String.Empty, skipWriteSuccess);
                        }

                        // A returned windowset replaces the remembered one, but a null return
                        // keeps the one from an earlier change.
                        if (returnUpdateQH.ProductSelectionWindowset != null)
                        {
                            productSelectionWindowset = returnUpdateQH.ProductSelectionWindowset;
                        }
                        foreach (GlobalChangeRecord gridInfo in changeRecordList)
                        {
                            if (Results != null)
                            {
                                Results.AddGlobalChangeResult(gc.Name, gc.ReplacementValue, gridInfo.ResultCode, gridInfo.QuestionMessage, gridInfo.Unit, skipWriteSuccess);
                            }
                        }
                    }
                }

                // The unit is finished only when a selection produced a windowset that has no
                // windows yet; existing windows are left as they are.
                if (productSelectionWindowset != null && productSelectionWindowset.Windows.Count == 0)
                {
                    Question layoutQuestionWithNoAnswer = null;
                    // Required answers are derived only when fewer layout answers were applied
                    // than there are visible layout questions. Then layoutQuestionWithNoAnswer
                    // reports any layout question still lacking input after those answers.
                    if (numberOfChangesApplied < productSelectionWindowset.LayoutQuestions.VisibleQuestions.Count)
                    {
                        Dictionary<Guid, HashSet<Guid>> dictRequiredAnswers = null;
                        onNativeCalcRun.ApplyRequiredAnswersForSearchResult(windowgroup, productSelectionWindowset, ref dictRequiredAnswers, NomenclatureRoles.None);
                        BusinessLogicLayoutQuestions.LayoutQuestionsNeedInput(productSelectionWindowset, out layoutQuestionWithNoAnswer, dictRequiredAnswers);// this is required to so that the layout questions with apply required answers has no less answered questions no more
                    }
                    // Building goes ahead when no layout question lacks an answer, or when the
                    // windowset reports no invalid answers.
                    if (layoutQuestionWithNoAnswer == null || productSelectionWindowset.LayoutQuestions.QuestionsWithInvalidAnswers.Count == 0)
                    {
                        // A group that already has windowsets is changed in place through
                        // BusinessLogicDEC.ChangeUnit, with the nested workflow carrying data
                        // over. An empty group gets the new windowset added and then
                        // mull-validated.
                        if (wgToBeConfigured.WindowSets.Count > 0)
                        {
                            GlobalChangesChangeWorkflow changeWorkflow = new GlobalChangesChangeWorkflow(wgToBeConfigured);
                            BusinessLogicDEC.ChangeUnit(wgToBeConfigured, ref productSelectionWindowset, addLogic,
                                                          changeWorkflow.PerformChangeWorkflow);
                        }
                        else
                        {
                            bool windowSetAssignedToGroup;
                            addLogic.RunLogicForWindowSetAdd(out windowSetAssignedToGroup, ref wgToBeConfigured, productSelectionWindowset, EUnitType.Custom, null, Guid.Empty, wgToBeConfigured);
                            addLogic.PerformMullValidation(wgToBeConfigured, productSelectionWindowset);
                        }

                        int number1 = 0; int number2 = 0;
                        LimitationList limitList;
                        // This bridges initial product selection and DEC mode for the configured
                        // group against the original. The two counters and the limitation list it
                        // returns are not used afterward.
                        BusinessLogicDEC.BetweenInitialProductSelectionAndDEC(wgToBeConfigured, windowgroup, out limitList,
                                                                                false, ref number1, ref number2,
                                                                                NomenclatureRoles.None, null, null);
                        if (!wgToBeConfigured.DrawMeUpdatesStartYs)
                        {
                            wgToBeConfigured.CalculateStartYs();
                        }
                        // After the unit is built, start positions, mull groups, drawing, grilles,
                        // truncations and limitations are all refreshed so the staged question
                        // changes that follow see a complete unit.
                        wgToBeConfigured.CalcMullWindowGroups(false);
                        wgToBeConfigured.DrawMe();
                        wgToBeConfigured.GrilleEngine.ApplyGrilles();
                        wgToBeConfigured.LoadGrillesTruncations(false);
                        wgToBeConfigured.CalcAllLimitations(false, false, false);
                    }
                }
                // Success requires at least one matched product question, a target group that ends
                // with a windowset, and a windowset produced by a selection. Example: a change
                // whose node was never found leaves the count at 0 and reports "unable to create
                // or change this line".
                bool isConfigurationSuccessful = numberOfChangesToQuestions > 0 && wgToBeConfigured != null && wgToBeConfigured.WindowSets.Count > 0 && productSelectionWindowset != null;
                if (!isConfigurationSuccessful && Results != null)
                {
                    Results.AddGlobalChangeResult(Strings.ProductChange, string.Empty, GlobalChangeResult.NotApplied, Strings.Unabletocreatechangethisline, string.Empty, false);
                }
                return new ApplyGlobalChangesToProductSelectionResult(true, isConfigurationSuccessful);
            }
            return new ApplyGlobalChangesToProductSelectionResult(false, false);
        }

        /// <summary>
        /// Finds the answer tag to select for a matched question, or null when none matches. Layout
        /// questions are matched by the answer Guid against their listed answers. Product-tree
        /// questions are matched by integer ID, either through the tag's TreeNode or through IntID
        /// when it is positive.
        /// </summary>
        private static AnswerTag GetAnswerTagForProductSelectionQuestion(QuestionInformation question, QuestionSectionInformation productSelectionSection, ProductTreeInfo treeInfo, string answerText, Guid answerID, int answerIDInt, AWindowGroup windowgroup, MultiBrandDataAccess dctDataAccess)
        {
            AnswerTag currentAnswer = null;
            if (question.QuestionClass == QuestionClass.LayoutQuestion)
            {
                foreach (AnswerTag ans in BusinessLogicQandA.GetAnswersForQuestion(question, out currentAnswer, windowgroup.ParadigmPlusAppConfig.DisplayUnansweredAnswer, null, windowgroup, false, dctDataAccess))
                {
                    if (ans.Answer.ID == answerID)
                    {
                        return ans;
                    }
                }
            }
            else
            {
                foreach (AnswerTag ans in ItemBusinessLogic.GetAnswersForProductSelectionQuestion(question, out currentAnswer, treeInfo, new List<QuickCode>(), dctDataAccess, productSelectionSection))
                {
                    // A tag that carries a tree node is compared by node ID; any other tag is
                    // compared through IntID. The IntID > 0 guard keeps tags with an IntID of 0
                    // from matching the 0 that layout callers pass.
                    if (ans.TreeNode != null && ans.TreeNode.ID == answerIDInt)
                    {
                        return ans;
                    }
                    else if (ans.IntID > 0 && ans.IntID == answerIDInt)
                    {
                        return ans;
                    }
                }
            }

            return null;
        }

        #endregion

        #region Common

        /// <summary>
        /// Collects the grille targets for one change across every selected line's top-level
        /// windows, in the same four steps the apply method uses: grille type, grille app
        /// questions, grille pattern, grille pattern questions. Sub-units are skipped. The pattern
        /// steps run only when the window has a grille app, and the pattern-question step also
        /// needs a pattern.
        /// </summary>
        private static List<FindGlobalChangeTarget> FindGlobalChangeTargetsForGrilles(AWindowGroup windowgroup, GlobalChange globalChange, List<Guid> liIDs, bool allLines, int grilleQuestionGroupOrder, bool ignoreVisibilityOfQandA, ref List<string> AllGrilleAppQuestionDisplayNames, ref List<string> AllGrillePatternQuestionDisplayNames)
        {
            List<FindGlobalChangeTarget> listChangeTargets = new List<FindGlobalChangeTarget>();
            foreach (AMullWindowGroup oMull in windowgroup.mullWindowGroups)
            {
                if (oMull.Windows != null)
                {
                    // A mull is included when all lines are selected, its ID is in the list, or
                    // the RunSecondPassForMullingGroups config is on; with that config on, every
                    // line is processed regardless of selection.
                    bool doLine = allLines || liIDs.Contains(oMull.ID) || windowgroup.ParadigmPlusAppConfig.RunSecondPassForMullingGroups;
                    foreach (AWindow oW in oMull.Windows)
                    {
                        if (doLine)
                        {
                            //Setup Window Stages:

                            if (string.IsNullOrEmpty(globalChange.GroupBackendName) || globalChange.GroupBackendName.Equals(oW.ParentWindowset.GroupName, StringComparison.CurrentCultureIgnoreCase))
                            {
                                //if sub unit, dont check grilles:
                                if (oW.SubUnitType == SubUnitTypes.NotSpecified)
                                {
                                    //Setup Grille Stages:

                                    //Grille Type Question
                                    List<FindGlobalChangeTarget> list = FindGlobalChangeTargetsForGrilleType(globalChange, oW, ignoreVisibilityOfQandA);
                                    if (list != null && list.Count > 0)
                                    {
                                        listChangeTargets.AddRange(list);
                                    }

                                    //Grille App Implied Questions
                                    if (oW.Grilleapp != null)
                                    {
                                        list = FindGlobalChangeTargetsForGrilleQuestions(globalChange, oW, false, ignoreVisibilityOfQandA, ref AllGrilleAppQuestionDisplayNames, ref AllGrillePatternQuestionDisplayNames);
                                        if (list != null && list.Count > 0)
                                        {
                                            listChangeTargets.AddRange(list);
                                        }
                                    }

                                    //Grille Pattern
                                    if (oW.Grilleapp != null)
                                    {
                                        list = FindGlobalChangeTargetsForGrillePattern(globalChange, oW, ignoreVisibilityOfQandA);
                                        if (list != null && list.Count > 0)
                                        {
                                            listChangeTargets.AddRange(list);
                                        }
                                    }

                                    //Grille Pattern Implied Questions
                                    if (oW.Grilleapp != null && oW.Grillepattern != null)
                                    {
                                        list = FindGlobalChangeTargetsForGrilleQuestions(globalChange, oW, true, ignoreVisibilityOfQandA, ref AllGrilleAppQuestionDisplayNames, ref AllGrillePatternQuestionDisplayNames);
                                        if (list != null && list.Count > 0)
                                        {
                                            listChangeTargets.AddRange(list);
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
            }
            return listChangeTargets;
        }

        /// <summary>
        /// Collects targets for one change among window questions whose group order lies strictly
        /// between the two bounds, across every window of the selected lines. A non-empty
        /// GroupBackendName limits this to windows whose parent windowset group name matches,
        /// ignoring case.
        /// </summary>
        private static List<FindGlobalChangeTarget> FindGlobalChangeTargets(AWindowGroup windowgroup, GlobalChange globalChange, List<Guid> liIDs, bool allLines, int greaterThanValue, int lessThanValue, bool ignoreVisibilityOfQandA, GlobalChangeQuestionStages questionStage)
        {
            List<FindGlobalChangeTarget> listChangeTargets = new List<FindGlobalChangeTarget>();
            foreach (AMullWindowGroup oMull in windowgroup.mullWindowGroups)
            {
                if (oMull.Windows != null)
                {
                    bool doLine = allLines || liIDs.Contains(oMull.ID) || windowgroup.ParadigmPlusAppConfig.RunSecondPassForMullingGroups;
                    foreach (AWindow oW in oMull.Windows)
                    {
                        if (doLine)
                        {
                            //Setup Window Stages:

                            if (string.IsNullOrEmpty(globalChange.GroupBackendName) || globalChange.GroupBackendName.Equals(oW.ParentWindowset.GroupName, StringComparison.CurrentCultureIgnoreCase))
                            {
                                List<FindGlobalChangeTarget> list = FindGlobalChangeTargets(oW, globalChange, greaterThanValue, lessThanValue, ignoreVisibilityOfQandA, questionStage);
                                if (list != null && list.Count > 0)
                                {
                                    listChangeTargets.AddRange(list);
                                }
                            }
                        }
                    }
                }
            }
            return listChangeTargets;
        }

        /// <summary>
        /// Searches the window's own question groups, then recurses into each sub-unit, so nested
        /// sub-units at any depth are included. Each question group list yields at most one target.
        /// </summary>
        private static List<FindGlobalChangeTarget> FindGlobalChangeTargets(AWindow window, GlobalChange globalChange, int greaterThanValue, int lessThanValue, bool ignoreVisibilityOfQandA, GlobalChangeQuestionStages questionStage)
        {
            List<FindGlobalChangeTarget> listChangeTargets = new List<FindGlobalChangeTarget>();
            List<FindGlobalChangeTarget> list;

            //Find changes for my window - window stage
            list = FindGlobalChangeTargets(window.QuestionGroups, window.ID, globalChange, greaterThanValue, lessThanValue, ignoreVisibilityOfQandA, questionStage);
            if (list != null && list.Count > 0)
            {
                listChangeTargets.AddRange(list);
            }

            //Find changes for subunits - window stage
            if (window.SubUnits != null)
            {
                foreach (AWindow subWindow in window.SubUnits)
                {
                    list = FindGlobalChangeTargets(subWindow, globalChange, greaterThanValue, lessThanValue, ignoreVisibilityOfQandA, questionStage);
                    if (list != null && list.Count > 0)
                    {
                        listChangeTargets.AddRange(list);
                    }
                }
            }
            return listChangeTargets;
        }

        #endregion

        #region To Window Questions
        /// <summary>
        /// For each change, walks every window of the selected lines and stages at most one
        /// GlobalChangeRecord per window and per nested sub-unit. With side effects on,
        /// DoSideEffects applies and verifies the records; results are written afterward so they
        /// carry the final codes. Without side effects, only madeAnyChanges is raised, as a
        /// preview.
        /// </summary>
        public static void ApplyGlobalChangesToWindowQuestions(AWindowGroup windowgroup, GlobalChangeList globalChanges, List<Guid> liIDs, bool allLines, bool doSideEffects, bool ignoreLimits, ref bool wasSuccessful, ref bool madeAnyChanges, GlobalChangesResultInfoList Results, bool skipWriteSuccess, int greaterThanValue, int lessThanValue, string Unit, bool ignoreVisibilityOfQandA, ref AWindowGroup ConfiguredWindowGroup, AnsweredBy answeredBy = AnsweredBy.PartNumberGlobalChange)
        {
            foreach (GlobalChange globalChange in globalChanges)
            {
                List<GlobalChangeRecord> recordList = new List<GlobalChangeRecord>();
                // iWindow counts every window, including those on lines that are not selected, so
                // fallback labels keep the same number whichever lines run.
                int iWindow = 0;
                foreach (AMullWindowGroup oMull in windowgroup.mullWindowGroups)
                {
                    if (oMull.Windows != null)
                    {
                        bool doLine = allLines || liIDs.Contains(oMull.ID) || windowgroup.ParadigmPlusAppConfig.RunSecondPassForMullingGroups;
                        foreach (AWindow oW in oMull.Windows)
                        {
                            iWindow++;
                            if (doLine)
                            {
                                if (string.IsNullOrEmpty(globalChange.GroupBackendName) || globalChange.GroupBackendName.Equals(oW.ParentWindowset.GroupName, StringComparison.CurrentCultureIgnoreCase))
                                {
                                    string visualIndicator = oW.VisualIndicator;
                                    if (string.IsNullOrEmpty(visualIndicator))
                                    {
                                        visualIndicator = string.Format(CultureInfo.InvariantCulture, Strings.UnitTextVisualIndicator, iWindow);
                                    }
                                    if (oW.ParentWindowset != null && !string.IsNullOrEmpty(oW.ParentWindowset.Name))
                                    {
                                        visualIndicator = oW.ParentWindowset.Name + " " + visualIndicator;
                                    }
                                    if (!string.IsNullOrEmpty(Unit))
                                    {
                                        visualIndicator = Unit + " " + visualIndicator;
                                    }
                                    DetermineGlobalChangeForWindowQuestionGroups(globalChange, oW, ref wasSuccessful, ref madeAnyChanges, doSideEffects, greaterThanValue, lessThanValue, visualIndicator, recordList, ignoreVisibilityOfQandA);
                                }
                            }
                        }
                    }
                }
                if (doSideEffects)
                {
                    // The OR keeps the flag true once any earlier pass has set it, and adds true
                    // when this pass staged at least one record.
                    globalChange.TriedToApplyGlobalChange |= recordList.Count > 0;
                    DoSideEffects(recordList, windowgroup, ref wasSuccessful, ref madeAnyChanges, ignoreLimits, false, ref ConfiguredWindowGroup, answeredBy);
                }

                // Results are written only after DoSideEffects, so a record downgraded to a limits
                // code or to NotApplied is reported that way and not as a success.
                foreach (GlobalChangeRecord dumpRecord in recordList)
                {
                    if (Results != null)
                    {
                        Results.AddGlobalChangeResult(globalChange.Name, globalChange.ReplacementValue, dumpRecord.ResultCode, dumpRecord.QuestionMessage, dumpRecord.Unit, skipWriteSuccess);
                    }
                }
            }
        }

        /// <summary>
        /// Keeps the separately configured group consistent after a question on the assessment
        /// group changes. For a product-selection question, the configured group is dropped (set to
        /// null) unless its windowset is still allowed for the current brand and no layout question
        /// differs. For an applied question that is answered, that single answer is pushed onto the
        /// configured group through nomenclature.
        /// </summary>
        private static void ProcessConfiguredUnitAfterGlobalChange(AWindowGroup AssessmentWindowGroup, ref AWindowGroup ConfiguredWindowGroup, Question SourceAssessmentQuestion, QuestionGroup SourceAssessmentQuestionGroup)
        {
            bool AssessmentQuestionIsProductSelection = BusinessLogicNomenclature.AssessmentQuestionIsProductSelection(SourceAssessmentQuestion, AssessmentWindowGroup);
            bool AssessmentQuestionIsAppliedQuestion = BusinessLogicNomenclature.AssessmentQuestionIsApplied(SourceAssessmentQuestion, AssessmentWindowGroup);

            //  If the assessment question is a product selection question, we need to verify that
            //  this configured unit wasn't made with the correct window set ID, and validate that
            //  the top level layout question answers match.  If a match is found in both cases then
            //  we can leave the newly configured window group alone.
            if (AssessmentQuestionIsProductSelection)
            {
                // The allowed-windowset dictionary is built from the assessment group through a
                // data-access wrapper around the configured group's data access, and then looked
                // up by the configured group's brand.
                Dictionary<int, HashSet<int>> dictionaryRestrictToWindowSetsPerNomenclature = ItemBusinessLogic.GetRestrictToWindowSetsPerNomenclature(new MultiBrandDataAccess((IAppDataAccess)ConfiguredWindowGroup.DataAccess), AssessmentWindowGroup, false);
                bool productSelectionMatched = false;
                HashSet<int> hashForProductSelection = null;
                // A missing dictionary or a missing brand entry leaves productSelectionMatched
                // false, so the configured group is dropped.
                if (dictionaryRestrictToWindowSetsPerNomenclature != null && dictionaryRestrictToWindowSetsPerNomenclature.TryGetValue(ConfiguredWindowGroup.DataAccess.CurrentBrandID, out hashForProductSelection))
                {
                    productSelectionMatched = hashForProductSelection.Contains(ConfiguredWindowGroup.WindowSets[0].WSID);
                }
                if (productSelectionMatched)
                {
                    productSelectionMatched = !BusinessLogicNomenclature.HasLayoutQuestionMismatches(ConfiguredWindowGroup, AssessmentWindowGroup);
                }
                if (!productSelectionMatched)
                {
                    ConfiguredWindowGroup = null;
                }
            }

            // The nomenclature step needs a configured group that survived the check above, which
            // is why it is tested again here. Unanswered questions are not pushed.
            if (AssessmentQuestionIsAppliedQuestion && ConfiguredWindowGroup != null && SourceAssessmentQuestion != null && !SourceAssessmentQuestion.IsNotAnswered(true))
            {
                QAPairList assessmentQAPairs = new QAPairList(1);
                assessmentQAPairs.Add(BusinessLogicNomenclature.CreateQAPairFromQuestion(SourceAssessmentQuestionGroup, SourceAssessmentQuestion));
                QAPairList unappliedQuestions;
                DimensionList sizeRestrictions;
                LimitationList limitRestrictions;
                UpdateLayoutQuestionList updateRequestedLayoutQuestions = null;
                BusinessLogicNomenclature.ApplyNomenclature(AssessmentWindowGroup, ConfiguredWindowGroup, false, out unappliedQuestions, out sizeRestrictions,
                                                     out limitRestrictions, ref updateRequestedLayoutQuestions, false, null, null, NomenclatureRoles.None, assessmentQAPairs);
            }
        }

        /// <summary>
        /// Applies staged records and verifies them in three phases. First it writes each pending
        /// new answer. Then it refreshes wrap, grilles and limitations once for all records.
        /// Finally it checks each record, reverting to the old answer and its old AnsweredBy when a
        /// limitation failed or the question did not keep the new value. Only records whose code is
        /// SuccessfulChangeToQuestionObject are acted on. Any exception marks all such records
        /// NotApplied and lowers the success flag.
        /// </summary>
        private static void DoSideEffects(List<GlobalChangeRecord> lRecordList, AWindowGroup oWG, ref bool bWasSuccessful, ref bool bChangeMade, bool bIgnoreLimitations, bool bForWrap, ref AWindowGroup ConfiguredWindowGroup, AnsweredBy answeredBy = AnsweredBy.PartNumberGlobalChange)
        {
            //do these first, so we have the information on the window to get the field width, etc.
            if (lRecordList.Count > 0)
            {
                try
                {
                    List<AWindowset> changedWindowsets = new List<AWindowset>();
                    foreach (GlobalChangeRecord gcRecord in lRecordList)
                    {
                        if (gcRecord.ResultCode == GlobalChangeResult.SuccessfulChangeToQuestionObject)
                        {
                            // Wrapping records come from the wrapping object, not a window, so
                            // they skip the cast to AWindow and add no windowset to refill.
                            if (!bForWrap)
                            {
                                AWindow oWind_Temp = (AWindow)gcRecord.TargetWindow;
                                if (!changedWindowsets.Contains(oWind_Temp.ParentWindowset))
                                {
                                    changedWindowsets.Add(oWind_Temp.ParentWindowset);
                                }
                            }
                            // NewAnswer is stored as an object and cast back by AnswerType.
                            // FindAnswerForGlobalChangeToQuestion fills it with the parsed backend
                            // float, the replacement string, or the matched Answer.
                            switch (gcRecord.AnswerType)
                            {
                                case AnswerTypes.Float:
                                    gcRecord.TargetWindow.TrackQuestionChange(gcRecord.TargetQuestion, (float)(gcRecord.NewAnswer), answeredBy);
                                    break;
                                case AnswerTypes.String:
                                    gcRecord.TargetWindow.TrackQuestionChange(gcRecord.TargetQuestion, (string)(gcRecord.NewAnswer), answeredBy);
                                    break;
                                case AnswerTypes.AnswerObj:
                                    gcRecord.TargetWindow.TrackQuestionChange(gcRecord.TargetQuestion, (Answer)(gcRecord.NewAnswer), answeredBy);
                                    break;
                                default:
                                    break;
                            }
                            //Process Unit After Global Change
                            if (ConfiguredWindowGroup != null)
                            {
                                // The configured group is reconciled after every applied answer,
                                // and again after every revert, so it follows each intermediate
                                // state of the assessment group.
                                BusinessLogicGlobalChanges.ProcessConfiguredUnitAfterGlobalChange(oWG, ref ConfiguredWindowGroup, gcRecord.TargetQuestion, gcRecord.TargetQuestionGroup);
                            }
                        }
                    }
                    // Only windowsets touched by successful window records are refilled, once
                    // each, before grilles and limitations are recomputed.
                    foreach (AWindowset windSet in changedWindowsets)
                    {
                        windSet.FillWindowsWrap();
                    }
                    oWG.GrilleEngine.SetupSteps();
                    oWG.GrilleEngine.ApplyGrilles();
                    bool anyLimitations = false;
                    System.Collections.ArrayList arylLimit;
                    arylLimit = oWG.CalcAllLimitations(true, false);
                    // Any single limitation above OK is enough: the scan stops at the first one,
                    // and every record in this batch is then treated as over the limit.
                    if (arylLimit != null && arylLimit.Count > 0 && !bIgnoreLimitations)
                    {
                        foreach (Limitations lLimitation in arylLimit)
                        {
                            if (lLimitation.LimitationLevel != LimitationLevels.OK)
                            {
                                anyLimitations = true;
                                bWasSuccessful = false;
                                break;
                            }
                        }
                    }

                    foreach (GlobalChangeRecord gcRecord in lRecordList)
                    {
                        if (gcRecord.ResultCode == GlobalChangeResult.SuccessfulChangeToQuestionObject)
                        {
                            bool isSuccessResult = false;
                            // When limits were hit, every applied record is reverted and labelled
                            // as changed to stay in limits. wasSuccessful was already lowered
                            // above, so it is not lowered again here.
                            if (anyLimitations)
                            {
                                gcRecord.ResultCode = GlobalChangeResult.SuccessButChangedAnswerToStayInLimits;
                                isSuccessResult = true;
                            }

                            else
                            {
                                bool failed = false;
                                switch (gcRecord.AnswerType)
                                {
                                    case AnswerTypes.Float:
                                        // Float answers count as kept when within the question's
                                        // CompareValueTolerance. Example: a target of 36 read back
                                        // as 36.0001, with a tolerance of 0.001, passes.
                                        failed = !GeneralMath.EqualWithinTolerance(gcRecord.TargetQuestion.CurrentFloatValue, (float)(gcRecord.NewAnswer), gcRecord.TargetQuestion.CompareValueTolerance);
                                        break;
                                    case AnswerTypes.String:
                                        failed = gcRecord.TargetQuestion.CurrentStringValue != (string)(gcRecord.NewAnswer);
                                        break;
                                    case AnswerTypes.AnswerObj:
                                        Answer newAns = (Answer)gcRecord.NewAnswer;
                                        Answer currAns = gcRecord.TargetQuestion.CurrentAnswer;
                                        // The answer check only fails when both answers exist and
                                        // either the current answer is blank while the new one is
                                        // not, or their IDs differ. A null on either side counts
                                        // as kept.
                                        if (newAns != null && currAns != null)
                                        {
                                            if ((currAns.IsBlankAnswer() && !newAns.IsBlankAnswer()) || (currAns.ID != newAns.ID))
                                            {
                                                failed = true;
                                            }
                                        }
                                        break;
                                    default:
                                        break;
                                }
                                if (failed)
                                {
                                    // The question ended with another value after being set, for
                                    // example from rules applied during the change. It is reported
                                    // as kept at the existing value and the old answer is
                                    // restored.
                                    gcRecord.ResultCode = GlobalChangeResult.SuccessButChangedToExistingValueToStayInLimits;
                                    isSuccessResult = true;
                                    bWasSuccessful = false;
                                }
                                else
                                {
                                    bChangeMade = true;
                                }
                            }

                            if (isSuccessResult)
                            {
                                switch (gcRecord.AnswerType)
                                {
                                    case AnswerTypes.Float:
                                        gcRecord.TargetWindow.TrackQuestionChange(gcRecord.TargetQuestion, (float)(gcRecord.OldAnswer), gcRecord.OldAnsweredBy);
                                        break;
                                    case AnswerTypes.String:
                                        gcRecord.TargetWindow.TrackQuestionChange(gcRecord.TargetQuestion, (string)(gcRecord.OldAnswer), gcRecord.OldAnsweredBy);
                                        break;
                                    case AnswerTypes.AnswerObj:
                                        gcRecord.TargetWindow.TrackQuestionChange(gcRecord.TargetQuestion, (Answer)(gcRecord.OldAnswer), gcRecord.OldAnsweredBy);
                                        break;
                                    default:
                                        break;
                                }
                                //Process Unit After Global Change
                                if (ConfiguredWindowGroup != null)
                                {
                                    BusinessLogicGlobalChanges.ProcessConfiguredUnitAfterGlobalChange(oWG, ref ConfiguredWindowGroup, gcRecord.TargetQuestion, gcRecord.TargetQuestionGroup);
                                }
                            }
                            // bChangeMade is a ref that may already be true from an earlier record
                            // or call, so mull groups can be recalculated after reverted records
                            // as well.
                            if (bChangeMade)
                            {
                                //run validations to make sure nothing changed from our change.
                                oWG.CalcMullWindowGroups(false);
                            }
                        }
                    }
                }
                catch (Exception e)
                {
                    // On an exception, every record still marked successful becomes NotApplied
                    // with the exception message and stack trace. Answers already written before
                    // the exception are not rolled back here.
                    foreach (GlobalChangeRecord gcRecord in lRecordList)
                    {
                        if (gcRecord.ResultCode == GlobalChangeResult.SuccessfulChangeToQuestionObject)
                        {
                            gcRecord.ResultCode = GlobalChangeResult.NotApplied;
                            gcRecord.QuestionMessage = string.Format(Strings.ErrorAttemptingToChangeQuestion, e.Message, e.StackTrace);
                        }
                    }
                    bWasSuccessful = false;
                }
            }
        }
        #endregion

        #region To Grilles and Wrapping Questions
        /// <summary>
        /// Applies each change directly to the grille setup of every top-level window on the
        /// selected lines, without records or limitation checks. The order is type, then app
        /// questions, then pattern, then pattern questions, so the pattern steps see a grille app
        /// that was just changed. Windows that changed mark their windowset; once per change, those
        /// windowsets are refilled and the grilles are rebuilt and reapplied.
        /// </summary>
        public static void ApplyGlobalChangesToGrilles(AWindowGroup windowgroup, GlobalChangeList globalChanges, List<Guid> liIDs, bool allLines, bool doSideEffects, ref bool wasSuccessful, ref bool madeAnyChanges, GlobalChangesResultInfoList Results, bool skipWriteSuccess, string Unit, bool ignoreVisibilityOfQandA, AnsweredBy answeredBy = AnsweredBy.PartNumberGlobalChange)
        {
            // These display-name caches are local to this call and shared across its changes,
            // separately from the caches of the staged loop.
            List<string> allGrilleAppQuestionDisplayNames = null;
            List<string> allGrillePatternQuestionDisplayNames = null;
            foreach (GlobalChange globalChange in globalChanges)
            {
                List<AWindowset> changedWindowsets = new List<AWindowset>();
                int iWindow = 0;
                foreach (AMullWindowGroup oMull in windowgroup.mullWindowGroups)
                {
                    if (oMull.Windows != null)
                    {
                        bool doLine = allLines || liIDs.Contains(oMull.ID) || windowgroup.ParadigmPlusAppConfig.RunSecondPassForMullingGroups;
                        foreach (AWindow oW in oMull.Windows)
                        {
                            iWindow++;
                            if (doLine)
                            {
                                if (string.IsNullOrEmpty(globalChange.GroupBackendName) || globalChange.GroupBackendName.Equals(oW.ParentWindowset.GroupName, StringComparison.CurrentCultureIgnoreCase))
                                {
                                    //if sub unit, dont apply grilles:
                                    if (oW.SubUnitType == SubUnitTypes.NotSpecified)
                                    {
                                        // windowChanged is passed to the four grille steps as
                                        // their MadeAnyChanges flag; it collects whether any of
                                        // them changed this window before the group-level
                                        // madeAnyChanges is raised.
                                        bool windowChanged = false;
                                        string visualIndicator = oW.VisualIndicator;
                                        if (string.IsNullOrEmpty(visualIndicator))
                                        {
                                            visualIndicator = string.Format(CultureInfo.InvariantCulture, Strings.UnitTextVisualIndicator, iWindow);
                                        }
                                        if (oW.ParentWindowset != null && !string.IsNullOrEmpty(oW.ParentWindowset.Name))
                                        {
                                            visualIndicator = oW.ParentWindowset.Name + " " + visualIndicator;
                                        }
                                        if (!string.IsNullOrEmpty(Unit))
                                        {
                                            visualIndicator = Unit + " " + visualIndicator;
                                        }

                                        //Grille Type Question
                                        ApplyGlobalChangeToGrilleType(globalChange, oW, ref windowChanged, ref wasSuccessful, Results, doSideEffects, skipWriteSuccess, visualIndicator, ignoreVisibilityOfQandA, answeredBy);

                                        //Grille App Implied Questions
                                        if (oW.Grilleapp != null)
                                        {
                                            ApplyGlobalChangeToGrilleQuestions(globalChange, oW, false, ref windowChanged, ref wasSuccessful, Results, doSideEffects, skipWriteSuccess, ref allGrilleAppQuestionDisplayNames, ref allGrillePatternQuestionDisplayNames, visualIndicator, ignoreVisibilityOfQandA, answeredBy);
                                        }

                                        //Grille Pattern
                                        if (oW.Grilleapp != null)
                                        {
                                            ApplyGlobalChangeToGrillePattern(globalChange, oW, ref windowChanged, ref wasSuccessful, Results, doSideEffects, skipWriteSuccess, visualIndicator, ignoreVisibilityOfQandA, answeredBy);
                                        }

                                        //Grille Pattern Implied Questions
                                        if (oW.Grilleapp != null && oW.Grillepattern != null)
                                        {
                                            ApplyGlobalChangeToGrilleQuestions(globalChange, oW, true, ref windowChanged, ref wasSuccessful, Results, doSideEffects, skipWriteSuccess, ref allGrilleAppQuestionDisplayNames, ref allGrillePatternQuestionDisplayNames, visualIndicator, ignoreVisibilityOfQandA, answeredBy);
                                        }

                                        if (windowChanged)
                                        {
                                            madeAnyChanges = true;
                                            if (!changedWindowsets.Contains(oW.ParentWindowset))
                                            {
                                                changedWindowsets.Add(oW.ParentWindowset);
                                            }
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
                // Refill and grille reapplication are skipped entirely when no window changed,
                // including every call made without side effects where nothing matched.
                if (changedWindowsets.Count != 0)
                {
                    foreach (AWindowset windSet in changedWindowsets)
                    {
                        if (windSet != null)
                        {
                            windSet.FillWindowsWrap();
                        }
                    }
                    windowgroup.GrilleEngine.SetupSteps();
                    windowgroup.GrilleEngine.ApplyGrilles();
                }
            }
        }

        /// <summary>
        /// Collects wrapping-question targets for one change, at most one per selected mull. The
        /// group-name filter compares against the mull's CommonDLL group name instead of a
        /// windowset's, and the order bounds are full-range so every wrapping question group
        /// qualifies.
        /// </summary>
        private static List<FindGlobalChangeTarget> FindGlobalChangeTargetsForWrapping(AWindowGroup windowgroup, GlobalChange globalChange, List<Guid> liIDs, bool allLines, bool ignoreVisibilityOfQandA)
        {
            List<FindGlobalChangeTarget> listChangeTargets = new List<FindGlobalChangeTarget>();
            foreach (AMullWindowGroup oMull in windowgroup.mullWindowGroups)
            {
                if (allLines || liIDs.Contains(oMull.ID) || windowgroup.ParadigmPlusAppConfig.RunSecondPassForMullingGroups)
                {
                    if (string.IsNullOrEmpty(globalChange.GroupBackendName) || globalChange.GroupBackendName.Equals(oMull.CommonDLL.GroupName, StringComparison.CurrentCultureIgnoreCase))
                    {
                        List<FindGlobalChangeTarget> list = FindGlobalChangeTargets(oMull.WrappingDLL.QuestionGroups, oMull.ID, globalChange, int.MinValue, int.MaxValue, ignoreVisibilityOfQandA, GlobalChangeQuestionStages.Wrapping);
                        if (list != null && list.Count > 0)
                        {
                            listChangeTargets.AddRange(list);
                        }
                    }
                }
            }
            return listChangeTargets;
        }

        /// <summary>
        /// Wrapping counterpart of the window-question apply. Each selected mull's wrapping object
        /// is both searched and used as the tracking object for records, and DoSideEffects is told
        /// the records are for wrapping so it skips windowset collection.
        /// </summary>
        public static void ApplyGlobalChangesToWrappingQuestions(AWindowGroup windowgroup, GlobalChangeList globalChanges, List<Guid> liIDs, bool allLines, bool doSideEffects, bool ignoreLimits, ref bool wasSuccessful, ref bool madeAnyChanges, GlobalChangesResultInfoList Results, bool skipWriteSuccess, string Unit, bool ignoreVisibilityOfQandA, ref AWindowGroup ConfiguredWindowGroup, AnsweredBy answeredBy = AnsweredBy.PartNumberGlobalChange)
        {
            foreach (GlobalChange globalChange in globalChanges)
            {
                List<GlobalChangeRecord> recordList = new List<GlobalChangeRecord>();
                int iMul = 0;
                foreach (AMullWindowGroup oMull in windowgroup.mullWindowGroups)
                {
                    // iMul counts every mull, including unselected ones, so the fallback label
                    // "text N" keeps its position regardless of selection.
                    iMul++;
                    if (allLines || liIDs.Contains(oMull.ID) || windowgroup.ParadigmPlusAppConfig.RunSecondPassForMullingGroups)
                    {
                        if (string.IsNullOrEmpty(globalChange.GroupBackendName) || globalChange.GroupBackendName.Equals(oMull.CommonDLL.GroupName, StringComparison.CurrentCultureIgnoreCase))
                        {
                            string sMulDisplayed = oMull.CommonDLL.GetVisualIndicator();
                            if (string.IsNullOrEmpty(sMulDisplayed))
                            {
                                sMulDisplayed = windowgroup.ParadigmPlusAppConfig.MullGroupDisplayText + " " + iMul;
                            }
                            if (!string.IsNullOrEmpty(Unit))
                            {
                                sMulDisplayed = Unit + " " + sMulDisplayed;
                            }
                            DetermineGlobalChangeForQuestionGroups(globalChange, oMull.WrappingDLL.QuestionGroups, oMull.WrappingDLL, oMull.WrappingDLL.DataAccess, ref wasSuccessful, ref madeAnyChanges, doSideEffects, int.MinValue, int.MaxValue, sMulDisplayed, recordList, ignoreVisibilityOfQandA);
                        }
                    }
                }
                if (doSideEffects)
                {
                    globalChange.TriedToApplyGlobalChange |= recordList.Count > 0;
                    DoSideEffects(recordList, windowgroup, ref wasSuccessful, ref madeAnyChanges, ignoreLimits, true, ref ConfiguredWindowGroup, answeredBy);
                }

                foreach (GlobalChangeRecord dumpRecord in recordList)
                {
                    if (Results != null)
                    {
                        Results.AddGlobalChangeResult(globalChange.Name, globalChange.ReplacementValue, dumpRecord.ResultCode, dumpRecord.QuestionMessage, dumpRecord.Unit, skipWriteSuccess);
                    }
                }
            }
        }

        #region On Grilles
        /// <summary>
        /// Returns a single target when the change names the grille type, either by the hard-coded
        /// or translated name or by the window's grille type question display name, and a grille
        /// app with the replacement display name exists and is visible or visibility is ignored. A
        /// synthetic group and question carry the grille group order and the app's Order so the
        /// staged loop can sort it. The target is keyed by BackendID.
        /// </summary>
        private static List<FindGlobalChangeTarget> FindGlobalChangeTargetsForGrilleType(GlobalChange oGC, AWindow Window, bool ignoreVisibilityOfQandA)
        {
            List<FindGlobalChangeTarget> results = new List<FindGlobalChangeTarget>();
            if ((QuotingPreferences.CheckForTranslation ? oGC.Name == QuotingPreferences.TryGetTranslatedGrilleTypeOrPatternName(true) : oGC.Name == HardCodedQuestionName_GrilleType)
                    ||
                    (Window.GrilleQuestionGroup != null
                    && Window.GrilleQuestionGroup.GrilleTypeQuestion != null
                    && oGC.Name == Window.GrilleQuestionGroup.GrilleTypeQuestion.DisplayName
                    )
                )
            {
                foreach (AGrilleApp grilleApp in Window.AllGrilleApps)
                {
                    if (grilleApp.DisplayName == oGC.ReplacementValue && (grilleApp.Visible | ignoreVisibilityOfQandA))
                    {
                        QuestionGroup q = new QuestionGroup(Window.GrilleQuestionGroup.Name) { GroupOrder = Window.GrilleQuestionGroup.GroupOrder };
                        Question q1 = new Question(Window.GrilleQuestionGroup.GrilleTypeQuestion.DisplayName) { QuestionOrder = grilleApp.Order };
                        results.Add(new FindGlobalChangeTarget(Window.BackendID, oGC, q, q1, GlobalChangeQuestionStages.GrilleApp));
                        break;
                    }
                }
            }
            return results;
        }
        /// <summary>
        /// Grille-pattern counterpart of the type search. It matches pattern names against the
        /// replacement value and tags the target with the GrillePattern stage, while sorting within
        /// the group by the pattern's Order.
        /// </summary>
        private static List<FindGlobalChangeTarget> FindGlobalChangeTargetsForGrillePattern(GlobalChange oGC, AWindow Window, bool ignoreVisibilityOfQandA)
        {
            List<FindGlobalChangeTarget> results = new List<FindGlobalChangeTarget>();
            if ((QuotingPreferences.CheckForTranslation ? oGC.Name == QuotingPreferences.TryGetTranslatedGrilleTypeOrPatternName(false) : oGC.Name == HardCodedQuestionName_GrillePattern)
                    ||
                    (Window.GrilleQuestionGroup != null
                    && Window.GrilleQuestionGroup.GrillePatternQuestion != null
                    && oGC.Name == Window.GrilleQuestionGroup.GrillePatternQuestion.DisplayName
                    )
                )
            {
                foreach (AGrillePattern grilleApp in Window.AllGrillePatterns)
                {
                    if (grilleApp.DisplayName == oGC.ReplacementValue && (grilleApp.Visible | ignoreVisibilityOfQandA))
                    {
                        QuestionGroup q = new QuestionGroup(Window.GrilleQuestionGroup.Name) { GroupOrder = Window.GrilleQuestionGroup.GroupOrder };
                        Question q1 = new Question(Window.GrilleQuestionGroup.GrillePatternQuestion.DisplayName) { QuestionOrder = grilleApp.Order };
                        results.Add(new FindGlobalChangeTarget(Window.BackendID, oGC, q, q1, GlobalChangeQuestionStages.GrillePattern));
                        break;
                    }
                }
            }
            return results;
        }
        /// <summary>
        /// Sets a window's grille app from a grille-type change. With MatchValues present, only
        /// windows whose current grille app display name equals one of them exactly
        /// (case-sensitive) are touched; a window without a grille app is skipped with no result.
        /// Without side effects it counts as a change, for a preview. A name match always writes
        /// one result unless skipped by the match filter.
        /// </summary>
        private static void ApplyGlobalChangeToGrilleType(GlobalChange oGC, AWindow Window, ref bool MadeAnyChanges, ref bool WasSuccessful, GlobalChangesResultInfoList Results, bool DoSideEffects, bool skipWriteSuccess, string Unit, bool ignoreVisibilityOfQandA, AnsweredBy answeredBy = AnsweredBy.PartNumberGlobalChange)
        {
            bool found = false;
            if ((QuotingPreferences.CheckForTranslation ? oGC.Name == QuotingPreferences.TryGetTranslatedGrilleTypeOrPatternName(true) : oGC.Name == HardCodedQuestionName_GrilleType)
            || (Window.GrilleQuestionGroup != null
            && Window.GrilleQuestionGroup.GrilleTypeQuestion != null
            && oGC.Name == Window.GrilleQuestionGroup.GrilleTypeQuestion.DisplayName
            ))
            {
                found = false;
                GlobalChangeResult resultCode = GlobalChangeResult.SuccessfulChangeToQuestionObject;

                if (oGC.MatchValues != null)
                {
                    if (Window.Grilleapp == null)
                    {
                        return;
                    }
                    bool hasMatch = false;
                    foreach (string s in oGC.MatchValues)
                    {
                        if (Window.Grilleapp.DisplayName.Equals(s))
                        {
                            hasMatch = true;
                            break;
                        }
                    }
                    if (!hasMatch)
                    {
                        return;
                    }
                }

                // The first visible grille app, or any app when visibility is ignored, whose
                // display name equals the replacement is applied. TreatAsPreference records the
                // answer source as PreviouslySelectedAnswer instead of answeredBy.
                if (DoSideEffects)
                {
                    foreach (AGrilleApp grilleApp in Window.AllGrilleApps)
                    {
                        if (grilleApp.DisplayName == oGC.ReplacementValue && (grilleApp.Visible | ignoreVisibilityOfQandA))
                        {
                            Window.GrilleEngine.ApplyGrilleAppToWindow(Window, grilleApp);
                            if (oGC.TreatAsPreference)
                            {
                                Window.GrillePatternAnsweredBy = AnsweredBy.PreviouslySelectedAnswer;
                            }
                            else
                            {
                                Window.GrillePatternAnsweredBy = answeredBy;
                            }
                            MadeAnyChanges = true;
                            found = true;
                            break;
                        }
                    }
                    // No app with that name was available, so the result becomes
                    // UnableToFindRequestedValue and wasSuccessful is lowered below; the change
                    // still counts as tried.
                    if (!found)
                    {
                        resultCode = GlobalChangeResult.UnableToFindRequestedValue;
                    }
                    oGC.TriedToApplyGlobalChange = true;
                }
                else
                {
                    MadeAnyChanges = true;
                    found = true;
                }
                if (!found)
                {
                    WasSuccessful = false;
                }
                if (Results != null)
                {
                    Results.AddGlobalChangeResult(oGC.Name, oGC.ReplacementValue, resultCode, string.Empty, Unit, skipWriteSuccess);
                }
            }
        }
        /// <summary>
        /// Sets a window's grille pattern from a pattern change, with the same match-value filter
        /// as the type step but applied to the current pattern. Callers reach it only when the
        /// window has a grille app.
        /// </summary>
        private static void ApplyGlobalChangeToGrillePattern(GlobalChange oGC, AWindow Window, ref bool MadeAnyChanges, ref bool WasSuccessful, GlobalChangesResultInfoList Results, bool DoSideEffects, bool skipWriteSuccess, string Unit, bool ignoreVisibilityOfQandA, AnsweredBy answeredBy = AnsweredBy.PartNumberGlobalChange)
        {
            if ((QuotingPreferences.CheckForTranslation ? oGC.Name == QuotingPreferences.TryGetTranslatedGrilleTypeOrPatternName(false) : oGC.Name == HardCodedQuestionName_GrillePattern)
            || (Window.GrilleQuestionGroup != null
            && Window.GrilleQuestionGroup.GrillePatternQuestion != null
            && oGC.Name == Window.GrilleQuestionGroup.GrillePatternQuestion.DisplayName
            ))
            {
                GlobalChangeResult resultCode = GlobalChangeResult.SuccessfulChangeToQuestionObject;
                bool found = false;

                if (oGC.MatchValues != null)
                {
                    if (Window.Grillepattern == null)
                    {
                        return;
                    }

                    bool hasMatch = false;
                    foreach (string s in oGC.MatchValues)
                    {
                        if (Window.Grillepattern.DisplayName.Equals(s))
                        {
                            hasMatch = true;
                            break;
                        }
                    }
                    if (!hasMatch)
                    {
                        return;
                    }
                }

                if (DoSideEffects)
                {
                    // A pattern cannot be set while the grille app is "None"; that case is
                    // reported as UnableToApplyBecausePreviousQuestionIsNone, and since nothing
                    // was found, success is lowered too.
                    if (Window.Grilleapp.DisplayName != "None")
                    {
                        foreach (AGrillePattern grillePattern in Window.AllGrillePatterns)
                        {
                            if (grillePattern.DisplayName == oGC.ReplacementValue && (grillePattern.Visible | ignoreVisibilityOfQandA))
                            {
                                Window.GrilleEngine.ApplyGrillePatternToWindow(Window, grillePattern);
                                if (oGC.TreatAsPreference)
                                {
                                    Window.GrillePatternAnsweredBy = AnsweredBy.PreviouslySelectedAnswer;
                                }
                                else
                                {
                                    Window.GrillePatternAnsweredBy = answeredBy;
                                }
                                found = true;
                                MadeAnyChanges = true;
                                break;
                            }
                        }

                        if (!found)
                        {
                            resultCode = GlobalChangeResult.UnableToFindRequestedValue;
                        }
                    }
                    else
                    {
                        resultCode = GlobalChangeResult.UnableToApplyBecausePreviousQuestionIsNone;
                    }
                    oGC.TriedToApplyGlobalChange = true;
                }
                else
                {
                    MadeAnyChanges = true;
                    found = true;
                }
                if (!found)
                {
                    WasSuccessful = false;
                }
                if (Results != null)
                {
                    Results.AddGlobalChangeResult(oGC.Name, oGC.ReplacementValue, resultCode, string.Empty, Unit, skipWriteSuccess);
                }
            }
        }
        /// <summary>
        /// Finds a grille app or grille pattern question matching the change. App questions come
        /// from the current grille app; pattern questions come from every glass that has questions,
        /// and each list contributes at most its first match. When the app or pattern is "None",
        /// the change name is instead checked against every known grille question name. A hit adds
        /// a placeholder target with QuestionOrder int.MaxValue so the apply step can report that
        /// the question does not exist on this window.
        /// </summary>
        private static List<FindGlobalChangeTarget> FindGlobalChangeTargetsForGrilleQuestions(GlobalChange globalChange, AWindow Window, bool GrillePatternQuestions, bool ignoreVisibilityOfQandA, ref List<string> AllGrilleAppQuestionDisplayNames, ref List<string> AllGrillePatternQuestionDisplayNames)
        {
            // Pattern questions need both a real app and a real pattern; app questions need only
            // the app. Callers guarantee Grillepattern is non-null before asking for pattern
            // questions.
            bool bHasBoth = Window.Grilleapp.DisplayName != "None";
            List<FindGlobalChangeTarget> results = new List<FindGlobalChangeTarget>();
            if (GrillePatternQuestions)
            {
                bHasBoth = bHasBoth && Window.Grillepattern.DisplayName != "None";
            }
            if (bHasBoth)
            {
                List<QuestionList> lstQuestionToCheck = new List<QuestionList>();
                //Grille Pattern Questions:
                if (GrillePatternQuestions)
                {
                    foreach (Glass gl in Window.glass)
                    {
                        if (gl.Questions != null && gl.Questions.Count > 0)
                        {
                            lstQuestionToCheck.Add(gl.Questions);
                        }
                    }
                }
                else
                {
                    lstQuestionToCheck.Add(Window.Grilleapp.Questions);
                }
                if (lstQuestionToCheck != null && lstQuestionToCheck.Count > 0)
                {
                    foreach (QuestionList lQuestionList in lstQuestionToCheck)
                    {
                        for (int i = 0; i < lQuestionList.Count; i++)
                        {
                            Question oQ = lQuestionList[i];
                            if (QuestionMatchesAllSearchCriteria(oQ, globalChange, ignoreVisibilityOfQandA))
                            {
                                QuestionGroup qg = new QuestionGroup(Window.GrilleQuestionGroup.Name) { GroupOrder = Window.GrilleQuestionGroup.GroupOrder };
                                if (GrillePatternQuestions)
                                {
                                    results.Add(new FindGlobalChangeTarget(Window.ID, globalChange, qg, oQ, GlobalChangeQuestionStages.GrillePatternQuestion));
                                    // The break stops at the first match in this question list
                                    // only, so a window with several glass panes can yield one
                                    // target per pane.
                                    break;
                                }
                                else
                                {
                                    results.Add(new FindGlobalChangeTarget(Window.ID, globalChange, qg, oQ, GlobalChangeQuestionStages.GrilleAppQuestion));
                                    break;
                                }
                            }
                        }
                    }
                }
            }
            else
            {
                //this is not currently existing, so lets check to see if there are any grille pattern, or grille app questions the change could be applied to, if so record and error
                if (AllGrilleAppQuestionDisplayNames == null)
                {
                    // Both name lists are created and filled together on first use, and the ref
                    // parameters carry them back to the caller so later windows and changes reuse
                    // them.
                    AllGrilleAppQuestionDisplayNames = new List<string>();
                    AllGrillePatternQuestionDisplayNames = new List<string>();
                    ((IAppDataAccess)Window.DataAccess).GetAllGrilleAppAndGrillePatternQuestionDisplayNames(AllGrilleAppQuestionDisplayNames, AllGrillePatternQuestionDisplayNames);
                }
                if ((GrillePatternQuestions ? AllGrillePatternQuestionDisplayNames : AllGrilleAppQuestionDisplayNames).Contains(globalChange.Name))
                {
                    QuestionGroup qg = new QuestionGroup(Window.GrilleQuestionGroup.Name) { GroupOrder = Window.GrilleQuestionGroup.GroupOrder };
                    Question q1 = new Question(globalChange.Name) { QuestionOrder = int.MaxValue };
                    if (GrillePatternQuestions)
                    {
                        results.Add(new FindGlobalChangeTarget(Window.ID, globalChange, qg, q1, GlobalChangeQuestionStages.GrillePatternQuestion));
                    }
                    else
                    {
                        results.Add(new FindGlobalChangeTarget(Window.ID, globalChange, qg, q1, GlobalChangeQuestionStages.GrilleAppQuestion));
                    }
                }
            }
            return results;
        }
        /// <summary>
        /// Answers the first matching grille app or pattern question found in the window's question
        /// lists. A locked question, or one that does not hold the replacement afterward, lowers
        /// success, and the next list is then tried. The method returns as soon as one list
        /// succeeds. Example: when the first pane's matching question is locked, a QuestionLocked
        /// result is written and the second pane's question is attempted.
        /// </summary>
        private static void ApplyGlobalChangeToGrilleQuestions(GlobalChange oGC, AWindow Window, bool GrillePatternQuestions, ref bool MadeAnyChanges, ref bool WasSuccessful, GlobalChangesResultInfoList Results, bool DoSideEffects, bool skipWriteSuccess, ref List<string> AllGrilleAppQuestionDisplayNames, ref List<string> AllGrillePatternQuestionDisplayNames, string Unit, bool ignoreVisibilityOfQandA, AnsweredBy answeredBy = AnsweredBy.PartNumberGlobalChange)
        {
            // resultCode starts at Success and becomes SuccessfulChangeToQuestionObject only when
            // a question matches. That value is what the early return after each list tests.
            GlobalChangeResult resultCode = GlobalChangeResult.Success;
            bool bHasBoth = Window.Grilleapp.DisplayName != "None";
            if (GrillePatternQuestions)
            {
                bHasBoth = bHasBoth && Window.Grillepattern.DisplayName != "None";
            }
            if (bHasBoth)
            {
                List<QuestionList> lstQuestionToCheck = new List<QuestionList>();
                //Grille Pattern Questions:
                if (GrillePatternQuestions)
                {
                    foreach (Glass gl in Window.glass)
                    {
                        if (gl.Questions != null && gl.Questions.Count > 0)
                        {
                            lstQuestionToCheck.Add(gl.Questions);
                        }
                    }
                }
                else
                {
                    lstQuestionToCheck.Add(Window.Grilleapp.Questions);
                }
                if (lstQuestionToCheck != null && lstQuestionToCheck.Count > 0)
                {
                    foreach (QuestionList lQuestionList in lstQuestionToCheck)
                    {
                        for (int i = 0; i < lQuestionList.Count; i++)
                        {
                            Question oQ = lQuestionList[i];
                            if (QuestionMatchesAllSearchCriteria(oQ, oGC, ignoreVisibilityOfQandA))
                            {
                                resultCode = GlobalChangeResult.SuccessfulChangeToQuestionObject;
                                if (DoSideEffects)
                                {
                                    bool Failed = false;
                                    if (oQ.Locked)
                                    {
                                        resultCode = GlobalChangeResult.QuestionLocked;
                                        Failed = true;
                                    }
                                    else
                                    {
                                        //Start to apply change
                                        if (oGC.TreatAsPreference)
                                        {
                                            // The preference is stored before the answer is set.
                                            // AnsweredBy is then overwritten with
                                            // PreviouslySelectedAnswer, so the setter's answeredBy
                                            // is replaced for preference changes.
                                            oQ.PreferredAnswer = oGC.ReplacementValue;
                                            oQ.PreferredAnswerValue = oGC.ReplacementAnswerValue;
                                        }
                                        Window.SetGrilleQuestionToAnswer(oQ, oGC.ReplacementValue, !GrillePatternQuestions, !ignoreVisibilityOfQandA, answeredBy);
                                        if (oGC.TreatAsPreference)
                                        {
                                            oQ.AnsweredBy = AnsweredBy.PreviouslySelectedAnswer;
                                        }
                                        //Check to see if the answer changed
                                        bool IAnsweredCorrectly = false;
                                        switch (oQ.QuestionType)
                                        {
                                            case QuestionTypes.FreeNumeric:
                                                float dNewVal;
                                                // The replacement is parsed with the question's unit
                                                // conversion, converting when user and backend
                                                // measurement types differ, and compared for exact
                                                // float equality. A parse failure counts as not
                                                // answered correctly.
                                                if (CommonFunctions.TryParseFreeNumeric(out dNewVal, oGC.ReplacementValue, oQ.UOMConversion, Window.DataAccess.UserMeasurementType != Window.DataAccess.BackendMeasurementType, Window.DataAccess.UserMeasurementType, Window.DataAccess.BackendMeasurementType))
                                                {
                                                    IAnsweredCorrectly = oQ.CurrentFloatValue == dNewVal;
                                                }
                                                else
                                                {
                                                    IAnsweredCorrectly = false;
                                                }
                                                break;
                                            case QuestionTypes.FreeText:
                                                IAnsweredCorrectly = oQ.CurrentStringValue == oGC.ReplacementValue;
                                                break;
                                            case QuestionTypes.Discrete:
                                            case QuestionTypes.Multi:
                                                // Question types other than the four listed leave
                                                // IAnsweredCorrectly false, so they are always
                                                // reported as kept at the existing value.
                                                IAnsweredCorrectly = oQ.CurrentAnswer != null && oQ.CurrentAnswer.DisplayName == oGC.ReplacementValue;
                                                break;
                                        }
                                        if (IAnsweredCorrectly)
                                        {
                                            if (GrillePatternQuestions)
                                            {
                                                // A pattern question that took the new answer
                                                // re-lays out the pattern so the grille geometry
                                                // reflects it.
                                                Window.Grillepattern.ApplyLayout();
                                            }
                                            MadeAnyChanges = true;
                                        }
                                        else
                                        {
                                            resultCode = GlobalChangeResult.SuccessButChangedToExistingValueToStayInLimits;
                                            Failed = true;
                                        }
                                    }
                                    if (Failed)
                                    {
                                        WasSuccessful = false;
                                    }

                                    oGC.TriedToApplyGlobalChange = true;
                                }
                                else
                                {
                                    MadeAnyChanges = true;
                                }
                                if (Results != null)
                                {
                                    Results.AddGlobalChangeResult(oGC.Name, oGC.ReplacementValue, resultCode, string.Empty, Unit, skipWriteSuccess);
                                }
                                break;
                            }
                        }
                        // Only a successful list ends the search. After a locked or mismatched
                        // question, the loop moves on to the next glass's questions, and its
                        // result lines stay in the list.
                        if (resultCode == GlobalChangeResult.SuccessfulChangeToQuestionObject)
                        {
                            return;
                        }
                    }
                }
            }
            else
            {
                //this is not currently existing, so lets check to see if there are any grille pattern, or grille app questions the change could be applied to, if so record and error
                if (AllGrilleAppQuestionDisplayNames == null)
                {
                    AllGrilleAppQuestionDisplayNames = new List<string>();
                    AllGrillePatternQuestionDisplayNames = new List<string>();
                    ((IAppDataAccess)Window.DataAccess).GetAllGrilleAppAndGrillePatternQuestionDisplayNames(AllGrilleAppQuestionDisplayNames, AllGrillePatternQuestionDisplayNames);
                }
                // The change name belongs to some grille question, but the window's current app or
                // pattern is "None". The change is marked tried and reported as not existing on
                // this window, which lowers success.
                if ((GrillePatternQuestions ? AllGrillePatternQuestionDisplayNames : AllGrilleAppQuestionDisplayNames).Contains(oGC.Name))
                {
                    WasSuccessful = false;
                    oGC.TriedToApplyGlobalChange = true;
                    resultCode = GrillePatternQuestions ? GlobalChangeResult.GrillePatternQuestionDoesNotExistOnWindow : GlobalChangeResult.GrilleAppQuestionDoesNotExistOnWindow;
                    if (Results != null)
                    {
                        Results.AddGlobalChangeResult(oGC.Name, oGC.ReplacementValue, resultCode, string.Empty, Unit, skipWriteSuccess);
                    }
                }
            }
        }
        #endregion

        #region On Windows
        /// <summary>
        /// Stages records for the window's own question groups and then recurses into each
        /// sub-unit, extending the unit label with the sub-unit's display name. Each level
        /// contributes at most one record.
        /// </summary>
        private static void DetermineGlobalChangeForWindowQuestionGroups(GlobalChange globalChangeInfo, AWindow window, ref bool wasSuccessful, ref bool madeAnyChanges, bool doSideEffects, int greaterThanValue, int lessThanValue, string unitName, List<GlobalChangeRecord> recordList, bool ignoreVisibilityOfQandA)
        {
            DetermineGlobalChangeForQuestionGroups(globalChangeInfo, window.QuestionGroups, window, window.DataAccess, ref wasSuccessful, ref madeAnyChanges, doSideEffects, greaterThanValue, lessThanValue, unitName, recordList, ignoreVisibilityOfQandA);
            if (window.SubUnits != null)
            {
                foreach (AWindow subWindow in window.SubUnits)
                {
                    string displayText = unitName;
                    if (!string.IsNullOrEmpty(subWindow.SubUnitDisplayName))
                    {
                        displayText = displayText + " " + subWindow.SubUnitDisplayName;
                    }
                    DetermineGlobalChangeForWindowQuestionGroups(globalChangeInfo, subWindow, ref wasSuccessful, ref madeAnyChanges, doSideEffects, greaterThanValue, lessThanValue, displayText, recordList, ignoreVisibilityOfQandA);
                }
            }
        }

        /// <summary>
        /// Returns at most one target: the first question, in list order, that matches the change
        /// inside the first question group whose order lies strictly between the bounds. Example:
        /// with bounds of 10 and 20, groups with orders 10 and 20 are skipped and a match in group
        /// 12 stops the search.
        /// </summary>
        private static List<FindGlobalChangeTarget> FindGlobalChangeTargets(QuestionGroupList QuestionGroupList, Guid Id, GlobalChange globalChangeInfo, int greaterThanValue, int lessThanValue, bool ignoreVisibilityOfQandA, GlobalChangeQuestionStages questionStage)
        {
            List<FindGlobalChangeTarget> results = new List<FindGlobalChangeTarget>();
            bool found = false;
            foreach (QuestionGroup qg in QuestionGroupList)
            {
                if (qg.GroupOrder > greaterThanValue && qg.GroupOrder < lessThanValue)
                {
                    foreach (Question q in qg.Questions)
                    {
                        if (QuestionMatchesAllSearchCriteria(q, globalChangeInfo, ignoreVisibilityOfQandA))
                        {
                            found = true;
                            results.Add(new FindGlobalChangeTarget(Id, globalChangeInfo, qg, q, questionStage));
                            break;
                        }
                    }
                    if (found)
                    {
                        break;
                    }
                }
            }
            return results;
        }

        /// <summary>
        /// Stages the change on the first matching question, using the same order bounds and
        /// matching rule as the target search. The resulting record ties the tracking object, the
        /// question and its group together. With side effects the replacement answer is resolved
        /// into the record; without them, only ChangeMade is raised. Because of the early return,
        /// one call adds at most one record.
        /// </summary>
        private static void DetermineGlobalChangeForQuestionGroups(GlobalChange GlobalChangeInfo, QuestionGroupList QuestionGroupList, ITrackQuestionChanges2 TrackChangesObject, IDataAccess dataAccess, ref bool WasSuccessful, ref bool ChangeMade, bool DoSideEffects, int iGreaterThanValue, int iLessThanValue, string Unit, List<GlobalChangeRecord> lRecordList, bool ignoreVisibilityOfQandA)
        {
            bool bDone = false;
            foreach (QuestionGroup qgGroup in QuestionGroupList)
            {
                // there are problems with QGs out of this order range entering the processing loop
                // the work is done with Target QuestionGroup, IDs , and QGroup order within the 
                // window - QuestionGroupList is the group  it is being applied to
                if (qgGroup.GroupOrder > iGreaterThanValue && qgGroup.GroupOrder < iLessThanValue)
                {
                    foreach (Question q in qgGroup.Questions)
                    {
                        // loop until we find a match
                        // applies to windows where the global changes need to be in specific order
                        if (QuestionMatchesAllSearchCriteria(q, GlobalChangeInfo, ignoreVisibilityOfQandA))
                        {
                            bDone = true;
                            // TrackChangesObject is the window the change is being tracked on
                            // The QuestionGroupList is the one the change will be applied to - targetgroup
                            GlobalChangeRecord gcr = new GlobalChangeRecord(TrackChangesObject, q, qgGroup);
                            gcr.Unit = Unit;
                            lRecordList.Add(gcr);
                            if (DoSideEffects)
                            {
                                FindAnswerForGlobalChangeToQuestion(GlobalChangeInfo, q, dataAccess, ref WasSuccessful, gcr, ignoreVisibilityOfQandA);
                                break;
                            }
                            else
                            {
                                ChangeMade = true;
                                break;
                            }
                        }
                    }
                    if (bDone)
                    {
                        return;
                    }
                }
            }
        }
        #endregion

        #region Common
        /// <summary>
        /// Decides whether a question's current answer qualifies for the change. An unanswered
        /// question qualifies only when MatchUnanswered is set, even if no match values are given.
        /// Null MatchValues accepts any answer. Numeric questions compare each parsable match
        /// value, parsed with the current culture, by exact equality; text and answer questions
        /// compare display text case-sensitively. Example: values ["36", "x"] and answer 36 match
        /// through "36".
        /// </summary>
        private static bool QuestionAnswerMatchesFindValues(Question Question, GlobalChange GlobalChangeInfo)
        {
            List<string> l = GlobalChangeInfo.MatchValues;
            if (Question.IsNotAnswered(true))
            {
                return GlobalChangeInfo.MatchUnanswered;
            }
            if (l == null)
            {
                return true;
            }
            bool Numeric = false;
            float AnsVal = -1;
            string AnsString = string.Empty;
            switch (Question.QuestionType)
            {
                case QuestionTypes.FreeNumeric:
                    Numeric = true;
                    AnsVal = Question.CurrentAnswer.FloatValue;
                    break;
                case QuestionTypes.Discrete:
                    AnsString = Question.CurrentAnswer.DisplayName;
                    break;
                case QuestionTypes.FreeText:
                    Numeric = false;
                    AnsString = Question.CurrentStringValue;
                    break;
                case QuestionTypes.Multi:
                    Numeric = false;
                    AnsString = Question.CurrentAnswer.DisplayName;
                    break;
                default:
                    // Question types outside these four never match, whatever the match values
                    // are.
                    return false;
            }
            if (Numeric)
            {
                foreach (string s in l)
                {
                    float test;
                    // Values that do not parse as floats are skipped instead of failing the whole
                    // comparison.
                    if (float.TryParse(s, out test) == true)
                    {
                        if (test == AnsVal)
                        {
                            return true;
                        }
                    }
                }
            }
            else
            {
                foreach (string s in l)
                {
                    if (s.Equals(AnsString))
                    {
                        return true;
                    }
                }
            }
            return false;
        }

        /// <summary>
        /// A question qualifies when it is visible, visibility is being ignored, or its
        /// CommonLogicValue is ReadyOnly, and its trimmed display name equals the change name,
        /// ignoring case under the current culture. Example: " Glass Type " matches "glass type".
        /// Its current answer must also pass the match values.
        /// </summary>
        private static bool QuestionMatchesAllSearchCriteria(Question q, GlobalChange gc, bool ignoreVisibilityOfQandA)
        {
            if (ignoreVisibilityOfQandA || q.Visible || q.CommonLogicValue == CommonLogicValues.ReadyOnly)
            {
                if (string.Equals(q.DisplayName.Trim(), gc.Name.Trim(), StringComparison.CurrentCultureIgnoreCase) && QuestionAnswerMatchesFindValues(q, gc))
                {
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Fills the record with the question's current value as the old answer and the resolved
        /// replacement as the new one, typed by question kind. Numeric replacements are parsed into
        /// backend units. Discrete and multi replacements must equal a visible answer's display
        /// name, after trimming and upper-casing. Failures set the record's code, lowering success,
        /// and DoSideEffects acts only on records still marked SuccessfulChangeToQuestionObject.
        /// </summary>
        private static void FindAnswerForGlobalChangeToQuestion(GlobalChange GlobalChangeInfo, Question Question, IDataAccess dataAccess, ref bool WasSuccessful, GlobalChangeRecord oRecord, bool ignoreVisibilityOfQandA)
        {
            string sNewVal = GlobalChangeInfo.ReplacementValue;
            float freeVal = 0;
            float freeVal_backendValue = 0;
            string freeTextVal = string.Empty;
            Answer currentAnswer = null;
            Answer fndAnswer = null;
            bool numeric = false;
            bool freeText = false;
            bool answerObj = false;
            try
            {
                switch (Question.QuestionType)
                {
                    case QuestionTypes.FreeNumeric:
                        numeric = true;
                        freeVal = Question.CurrentFloatValue;
                        try
                        {
                            // The user's text is converted into backend units when user and
                            // backend measurement types differ. On a parse failure the record
                            // becomes NotApplied, but answers are still set below with a value of
                            // 0; DoSideEffects ignores it because of that code.
                            freeVal_backendValue = CommonFunctions.ParseFreeNumeric(sNewVal, Question.UOMConversion, dataAccess.UserMeasurementType != dataAccess.BackendMeasurementType, dataAccess.UserMeasurementType, dataAccess.BackendMeasurementType);
                        }
                        catch
                        {
                            oRecord.ResultCode = GlobalChangeResult.NotApplied;
                            oRecord.QuestionMessage = string.Format(Strings.ValueEnteredIsNotAValidNumber, sNewVal);
                            WasSuccessful = false;
                        }
                        break;
                    case QuestionTypes.FreeText:
                        freeText = true;
                        freeTextVal = Question.CurrentStringValue;
                        break;
                    case QuestionTypes.Discrete:
                    case QuestionTypes.Multi:
                        answerObj = true;
                        currentAnswer = Question.CurrentAnswer;
                        // Answer matching trims and upper-cases both sides, so " white " matches
                        // "White". Only visible answers count unless visibility is ignored, and
                        // the first match wins.
                        string upper = sNewVal.Trim().ToUpper();
                        foreach (Answer an in Question.Answers)
                        {
                            if (an.DisplayName.Trim().ToUpper() == upper && (an.Visible | ignoreVisibilityOfQandA))
                            {
                                fndAnswer = an;
                                break;
                            }
                        }
                        if (fndAnswer == null)
                        {
                            oRecord.ResultCode = GlobalChangeResult.UnableToFindRequestedValue;
                            WasSuccessful = false;
                            return;
                        }
                        break;
                    // Other question types return without setting answers, so the record keeps
                    // whatever code it was created with.
                    default:
                        return;
                }
                // Preferences are stored only for answer-object questions; numeric and text
                // changes marked as preferences set no preferred answer here.
                if (GlobalChangeInfo.TreatAsPreference && fndAnswer != null)
                {
                    Question.PreferredAnswer = fndAnswer.DisplayName;
                    Question.PreferredAnswerValue = GlobalChangeInfo.ReplacementAnswerValue;
                }
                if (numeric)
                {
                    oRecord.SetAnswer(AnswerTypes.Float, freeVal, freeVal_backendValue);
                }
                else if (freeText)
                {
                    oRecord.SetAnswer(AnswerTypes.String, freeTextVal, sNewVal);
                }
                else if (answerObj)
                {
                    oRecord.SetAnswer(AnswerTypes.AnswerObj, currentAnswer, fndAnswer);
                }
            }
            catch (Exception e)
            {
                oRecord.ResultCode = GlobalChangeResult.NotApplied;
                oRecord.QuestionMessage = string.Format(Strings.ErrorAttemptingToChangeQuestion, e.Message, e.StackTrace);
                WasSuccessful = false;
            }
        }
        #endregion
        #endregion

        /// <summary>
        /// Supplies the callback that BusinessLogicDEC.ChangeUnit invokes when a product-selection
        /// change replaces a unit's windowset. The group and its config are captured once at
        /// construction, so the callback must run against that same group.
        /// </summary>
        private class GlobalChangesChangeWorkflow
        {
            private AWindowGroup _windowGroup;
            private ParadigmPlusAppConfig _appConfig;
            public GlobalChangesChangeWorkflow(AWindowGroup windowGroup)
            {
                _windowGroup = windowGroup;
                _appConfig = windowGroup.ParadigmPlusAppConfig;
            }
            public void PerformChangeWorkflow(ref AWindowset newWindowset, AWindowset sourceWindowset)
            {
                // Width and height are carried over by call size only when the config allows
                // syncing by call size and the group's current size supports it. Height is checked
                // against the group's first windowset.
                bool assignWidth = _appConfig.AllowSyncingByCallSize &&
                                   SyncWindowSetObjects.CanSyncByCallWidth(_windowGroup,
                                                                           _appConfig.CustomDimensionNameWidth, false);
                bool assignHeight = _appConfig.AllowSyncingByCallSize &&
                                    SyncWindowSetObjects.CanSyncByCallHeight(_windowGroup.WindowSets[0],
                                                                             _appConfig.CustomDimensionNameHeight);
                SyncWindowSetObjects.SyncWindowSetData(_windowGroup, sourceWindowset, ref newWindowset, false,
                                                       _appConfig.CustomDimensionNameWidth, _appConfig.CustomDimensionNameHeight, assignWidth, assignHeight,
                                                       SynchronizationContext.ProductNomenclatureChange);
                // ChangingUnit is cleared after the data sync, marking the unit change as finished
                // for the group.
                _windowGroup.ChangingUnit = false;
            }
        }
    }
}
