/*
 * Builds the section and question records that a question-and-answer view shows for a window
 * group. These are a grilles section, a common dimension question, one dimensions section per
 * fully selected windowset, and the product selection section with its first tree question. In the
 * grilles section, common grille type and pattern questions summarize all selected windows and
 * carry per-window or per-windowset breakout sub-questions. Each grille block builds a common
 * question, gathers breakout questions, then keeps or drops them by count and lock state. State
 * shared between steps flows through the GenerateDecModeQandAParams argument and the used-ID
 * hashtables, which record identifiers already handed out. Product selection first runs one-time
 * filtering and mapping on the tree node, then picks a question builder from the node type or from
 * the type of its first child.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Controls;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Preferences;
using WeltaRia.BusinessLogic.Resources;
using WeltaRia.CommonQAManagement;

namespace WeltaRia.BusinessLogic
{
    public partial class BusinessLogicQandA
    {
        /// <summary>
        /// Appends at most one grilles section to sectionsToAddTo, and only when the selection has
        /// common grille apps or patterns and AreGrillesVisible agrees; otherwise the list is left
        /// unchanged. usedQuestionIDs is passed down to AddCommonQuestion and AddWindowQuestion so
        /// they share one record of question IDs used in this pass.
        /// </summary>
        private static void ApplyGrilleSections(GenerateDecModeQandAParams generateDECParams, Hashtable usedQuestionIDs, List<QuestionSectionInformation> sectionsToAddTo)
        {
            // Both lists are built from all selected windows; if both come back null the method
            // ends without a section, even when common grille questions exist.
            GrilleAppList commonGrilleApps = generateDECParams.InterrogatorQuestions.MakeCommonGrilleApps(generateDECParams.SelectedWindows);
            GrillePatternList commonGrillePatterns = generateDECParams.InterrogatorQuestions.MakeCommonGrillePatterns(generateDECParams.SelectedWindows);

            //get the current common grille app and grille pattern
            AGrilleApp currentCommonGrilleApp = GetCurrentCommonGrilleApp(generateDECParams.SelectedWindows);
            // The current common app and pattern are looked up once and feed the common type and
            // pattern questions built below.
            AGrillePattern currentCommonGrillePattern = GetCurrentCommonGrillePattern(generateDECParams.SelectedWindows);

            // These dictionaries are filled by the MakeCommonGrilleAppQuestions and
            // MakeCommonGrillePatternQuestions calls, mapping each returned common question to the
            // window questions it stands for; later indexer lookups rely on every returned
            // question having an entry.
            Dictionary<Question, AffectedWindowQuestionList> grilleTypeAffectedWindowQuestionDict = new Dictionary<Question, AffectedWindowQuestionList>();
            Dictionary<Question, AffectedWindowQuestionList> grillePatternsAffectedWindowQuestionDict = new Dictionary<Question, AffectedWindowQuestionList>();
            QuestionList commonGrilleTypeQuestions = generateDECParams.InterrogatorQuestions.MakeCommonGrilleAppQuestions(generateDECParams.SelectedWindows, true, grilleTypeAffectedWindowQuestionDict);
            QuestionList commonGrillePatternQuestions = generateDECParams.InterrogatorQuestions.MakeCommonGrillePatternQuestions(generateDECParams.SelectedWindows, true, grillePatternsAffectedWindowQuestionDict);

            if (commonGrilleApps != null || commonGrillePatterns != null)
            {
                // The first selected window's grille question group stands for the whole selection
                // when naming, ordering and expanding the section and when checking the type
                // question's visibility, so at least one window must be selected here.
                GrilleQuestionGroup windowsGrilleQuestionGroup = generateDECParams.SelectedWindows[0].GrilleQuestionGroup;

                //add grille questions only if they are visible
                bool grilleAppsAreVisible = AreGrillesVisible(generateDECParams.SelectedWindows);
                if (grilleAppsAreVisible)
                {
                    QuestionSectionInformation dimensionsWithGrilleInfo = new QuestionSectionInformation();
                    dimensionsWithGrilleInfo.SectionName = (windowsGrilleQuestionGroup == null) ? Strings.GrillesSection : windowsGrilleQuestionGroup.Name;
                    dimensionsWithGrilleInfo.SectionType = QuestionSectionType.Grilles;
                    // A missing group and a group order of 0 are treated alike and give
                    // Int32.MaxValue - 1 (2147483646), the opposite end of the range from the
                    // Int32.MinValue used for the product selection section.
                    dimensionsWithGrilleInfo.GroupOrder = (windowsGrilleQuestionGroup == null || windowsGrilleQuestionGroup.GroupOrder == 0) ? Int32.MaxValue - 1 : windowsGrilleQuestionGroup.GroupOrder;
                    dimensionsWithGrilleInfo.GrilleQuestionGroup = windowsGrilleQuestionGroup;
                    // Without a group the section opens expanded; with one, it follows the group's
                    // stored expanded state.
                    dimensionsWithGrilleInfo.ExpandedByDefault = (windowsGrilleQuestionGroup == null) || windowsGrilleQuestionGroup.CurrentState == ExpandedState.Expanded;
                    dimensionsWithGrilleInfo.UniqueIdentifier = SELECTED_UNITS_GRILLE_APPS_SECTION_ID;
                    // The common grille type question appears only when there are common apps and
                    // either no group exists or the first window's group shows its type question.
                    if (commonGrilleApps != null && (windowsGrilleQuestionGroup == null || windowsGrilleQuestionGroup.GrilleTypeQuestion.Visible))
                    {
                        //add a grille type question for the apps
                        QuestionInformation grilleTypeInfo = AddCommonGrilleTypeQuestion(generateDECParams, windowsGrilleQuestionGroup, currentCommonGrilleApp, commonGrilleApps);
                        dimensionsWithGrilleInfo.AddSubQuestion(grilleTypeInfo);

                        bool answersDifferVisualIndicatorNeeded = false;
                        // Comparing against the localized AnswersDiffer text is how the code
                        // learns that the selected windows disagree; preference matching below is
                        // skipped in that case.
                        bool differsAnswerText = grilleTypeInfo.AnswerText == Strings.AnswersDiffer;
                        if (!differsAnswerText)
                        {
                            // Each selected window in a windowset is checked against the
                            // preference keyed by "GRILLE TYPE|" plus the upper-cased group name;
                            // a null group name yields the bare "GRILLE TYPE|" key. The flags are
                            // only set, never cleared, so one matching window and one non-matching
                            // window leave both MatchesPreference and DoesNotMatchPreference true.
                            foreach (AWindow window in generateDECParams.SelectedWindows)
                            {
                                if (window.ParentWindowset != null)
                                {
                                    if (generateDECParams.NonDimensionPreferences.TryGetValue("GRILLE TYPE|" + window.ParentWindowset.GroupName?.ToUpper(), out clsPreferences pref))
                                    {
                                        string ga;
                                        // The compared name falls back from the window's grille
                                        // app, to the group's none-selected label, to the literal
                                        // None.
                                        if (window.Grilleapp != null)
                                        {
                                            ga = window.Grilleapp.DisplayName;
                                        }
                                        else if (window.GrilleQuestionGroup != null)
                                        {
                                            ga = window.GrilleQuestionGroup.GrilleTypeQuestion.NoneSelectedName;
                                        }
                                        else
                                        {
                                            ga = "None";
                                        }

                                        ga = ga.Trim().ToUpper();

                                        // Case is ignored and outer spaces are trimmed on both
                                        // sides, and either the preference's answer name or its
                                        // answer value may match; for example " Colonial " matches
                                        // an answer name of "COLONIAL".
                                        if (ga == pref.AnswerName.Trim().ToUpper() || ga == pref.AnswerValue.Trim().ToUpper())
                                        {
                                            grilleTypeInfo.MatchesPreference = true;
                                        }
                                        else
                                        {
                                            grilleTypeInfo.DoesNotMatchPreference = true;
                                        }
                                    }
                                }
                            }
                        }

                        // Starts at Continue and combines each grouped window's type-question stop
                        // type through GetStricterStopType; windows without a group leave it
                        // unchanged, so with none it stays Continue.
                        StopTypeEnum stopType = StopTypeEnum.Continue;
                        for (int i = 0; i < generateDECParams.SelectedWindows.Count; i++)
                        {
                            GrilleQuestionGroup windowGrilleQuestionGroup = generateDECParams.SelectedWindows[i].GrilleQuestionGroup;
                            if (windowGrilleQuestionGroup != null)
                            {
                                stopType = CommonFunctions.GetStricterStopType(stopType, windowGrilleQuestionGroup.GrilleTypeQuestion.StopType);
                            }
                        }
                        grilleTypeInfo.StopType = stopType;

                        //add window-based grille type questions for the grille types
                        List<QuestionInformation> differsBreakoutGrilleTypeInfos = new List<QuestionInformation>();
                        // One breakout per selected window that is not a sub-unit and either has
                        // no group or shows its grille type question; label and current app name
                        // are resolved as in the preference check, using the generic texts when
                        // there is no group.
                        foreach (AWindow window in generateDECParams.SelectedWindows)
                        {
                            if (!window.IsSubUnit)
                            {
                                if (window.GrilleQuestionGroup == null || window.GrilleQuestionGroup.GrilleTypeQuestion.Visible)
                                {
                                    string label;
                                    if (window.GrilleQuestionGroup != null)
                                    {
                                        label = window.GrilleQuestionGroup.GrilleTypeQuestion.DisplayName;
                                    }
                                    else
                                    {
                                        label = Strings.GrilleType;
                                    }
                                    string gridAppName;
                                    if (window.Grilleapp != null)
                                    {
                                        gridAppName = window.Grilleapp.DisplayName;
                                    }
                                    else if (window.GrilleQuestionGroup != null)
                                    {
                                        gridAppName = window.GrilleQuestionGroup.GrilleTypeQuestion.NoneSelectedName;
                                    }
                                    else
                                    {
                                        gridAppName = "None";
                                    }

                                    // grilleTypeInfo.GrilleQuestion ties each window breakout to
                                    // the common question just built.
                                    QuestionInformation windowGrilleTypeInfo = AddGrilleAppQuestion(generateDECParams, window, gridAppName, label, grilleTypeInfo.GrilleQuestion, true);
                                    differsBreakoutGrilleTypeInfos.Add(windowGrilleTypeInfo);
                                }
                            }
                        }
                        // A single breakout survives only when the common question is locked and
                        // that breakout is not: an unlocked common question, or a locked breakout,
                        // clears the list. A kept single breakout still never turns on the differs
                        // indicator, since only the several-breakouts branch sets it.
                        if (differsBreakoutGrilleTypeInfos.Count == 1)
                        {
                            if (grilleTypeInfo.IsLocked == false || differsBreakoutGrilleTypeInfos[0].IsLocked == true)
                            {
                                //if the questions are the same exactly, don't add an extra set of questions/answers
                                differsBreakoutGrilleTypeInfos.Clear();
                            }
                        }
                        else if (differsBreakoutGrilleTypeInfos.Count > 1)
                        {
                            // With several breakouts the indicator goes on when at least one
                            // breakout is editable or the common answer already reads as
                            // differing; for example two locked breakouts under a shared answer
                            // leave it off.
                            bool differsBreakoutsHaveUnlockedQuestions = false;
                            foreach (QuestionInformation info in differsBreakoutGrilleTypeInfos)
                            {
                                if (info.IsLocked == false)
                                {
                                    differsBreakoutsHaveUnlockedQuestions = true;
                                    break;
                                }
                            }
                            if (differsBreakoutsHaveUnlockedQuestions || differsAnswerText)
                            {
                                answersDifferVisualIndicatorNeeded = true;
                            }
                        }
                        // Set after the keep-or-drop decision, so it stays false for zero or one
                        // breakouts.
                        grilleTypeInfo.DisplayAnswersDiffer = answersDifferVisualIndicatorNeeded;

                        // Breakouts become sub-questions of the common question, not of the
                        // section, and only when ShouldShowDiffersBreakoutQuestions allows it for
                        // this question and its answer state.
                        if (differsBreakoutGrilleTypeInfos.Count > 0 && ShouldShowDiffersBreakoutQuestions(grilleTypeInfo, differsAnswerText, generateDECParams))
                        {
                            foreach (QuestionInformation info in differsBreakoutGrilleTypeInfos)
                            {
                                grilleTypeInfo.AddSubQuestion(info);
                            }
                        }
                    }
                    // Every further common grille type question gets its own breakouts, looked up
                    // in grilleTypeAffectedWindowQuestionDict by indexer.
                    if (commonGrilleTypeQuestions != null)
                    {
                        foreach (Question commonQuestion in commonGrilleTypeQuestions)
                        {
                            // Maps windowset ID to its merged breakout: a key holding null means
                            // one is still owed, a filled value means it was already made, and a
                            // missing key means that windowset's windows get per-window breakouts.
                            Dictionary<Guid, QuestionInformation> breakoutQuestionsCreatedForWindowsets = new Dictionary<Guid, QuestionInformation>();
                            AffectedWindowQuestionList windowGrilleRelatedQ = grilleTypeAffectedWindowQuestionDict[commonQuestion];

                            QuestionInformation commonQuestionUIInfo = AddCommonQuestion(QuestionClass.CommonGrilleTypeQuestion, commonQuestion, null, windowGrilleRelatedQ, usedQuestionIDs, generateDECParams);
                            if (commonQuestionUIInfo != null) //We should always be in this case
                            {
                                foreach (AffectedWindowQuestion pair in windowGrilleRelatedQ)
                                {
                                    // A windowset is registered when at least one of its window
                                    // questions requires all units selected; that single flag
                                    // switches every pair of that windowset to the merged path.
                                    if (pair.WindowQuestion.RequireAllUnitsInWindowSetSelected)
                                    {
                                        breakoutQuestionsCreatedForWindowsets[pair.Window.ParentWindowset.ID] = null; //Initialize dictionary so we know what wst to create breakout questions for
                                    }
                                }

                                //issue #3075 - aggregate up identical questions
                                bool windowVisualIndicatorNeeded = false;
                                // Evaluated per common question, so one question's differing
                                // answers do not affect another question's indicator.
                                bool differsAnswerText = commonQuestionUIInfo.AnswerText == Strings.AnswersDiffer;
                                List<QuestionInformation> differsBreakoutQuestionInformations = new List<QuestionInformation>();

                                //check question info across all unit/windows
                                foreach (AffectedWindowQuestion pair in windowGrilleRelatedQ)
                                {
                                    QuestionInformation breakoutQuestionInformation = null;
                                    // Example: windows a and b in windowset W1, where a requires
                                    // all units, and window c in W2, where none does. Pair a
                                    // creates one merged question for W1 covering a and b. Pair b
                                    // finds W1 already filled and adds nothing. Pair c gets its
                                    // own window question, giving two breakouts.
                                    if (breakoutQuestionsCreatedForWindowsets.ContainsKey(pair.Window.ParentWindowset.ID))
                                    {
                                        if (breakoutQuestionsCreatedForWindowsets[pair.Window.ParentWindowset.ID] == null)
                                        {
                                            Question breakoutQuestion = generateDECParams.InterrogatorQuestions.CreateCommonQuestion(pair.WindowQuestion);
                                            AffectedWindowQuestionList breakoutRelatedQ = new AffectedWindowQuestionList();
                                            breakoutRelatedQ.Add(pair);

                                            // Folds every other pair from the same windowset into
                                            // the new common question, so the merged breakout
                                            // reflects all of that windowset's windows, and
                                            // records those pairs as its affected list.
                                            foreach (var otherPair in windowGrilleRelatedQ.Where(x => x.Window.ParentWindowset.ID == pair.Window.ParentWindowset.ID && x != pair))
                                            {
                                                generateDECParams.InterrogatorQuestions.UpdateCommonQuestion(breakoutQuestion, otherPair.WindowQuestion, otherPair.Window, null);
                                                breakoutRelatedQ.Add(otherPair);
                                            }

                                            breakoutQuestionInformation = AddCommonQuestion(QuestionClass.CommonGrilleTypeQuestion, breakoutQuestion, null, breakoutRelatedQ, usedQuestionIDs, generateDECParams);
                                            breakoutQuestionInformation.IsDiffersBreakoutQuestion = true;
                                            breakoutQuestionInformation.DiffersVisualIndicator = pair.Window.ParentWindowset.VisualIndicator;
                                            // The windowset's visual indicator is put in front of
                                            // the text with a space, e.g. indicator "A" and text
                                            // "Grille Type" give "A Grille Type".
                                            breakoutQuestionInformation.QuestionText = breakoutQuestionInformation.DiffersVisualIndicator + " " + breakoutQuestionInformation.QuestionText;
                                            breakoutQuestionsCreatedForWindowsets[pair.Window.ParentWindowset.ID] = breakoutQuestionInformation;

                                            differsBreakoutQuestionInformations.Add(breakoutQuestionInformation);
                                            // Breakouts take the common question's
                                            // UniqueIdentifier, so each shares the identifier of
                                            // the question it sits under.
                                            breakoutQuestionInformation.UniqueIdentifier = commonQuestionUIInfo.UniqueIdentifier;
                                        }
                                    }
                                    else
                                    {
                                        // Windowsets without the all-units requirement get one
                                        // window question per pair, scoped to that single window
                                        // by both its ID and a one-item window list.
                                        breakoutQuestionInformation = AddWindowQuestion(pair.Window, new List<Guid>() { pair.Window.ID }, new WindowList() { pair.Window }, pair.WindowQuestion, null,
                                            QuestionClass.WindowGrilleTypeQuestion, null, true, usedQuestionIDs, generateDECParams);
                                        differsBreakoutQuestionInformations.Add(breakoutQuestionInformation);
                                        breakoutQuestionInformation.UniqueIdentifier = commonQuestionUIInfo.UniqueIdentifier;
                                    }
                                }

                                //if the questions are the same exactly, don't add an extra set of questions/answers
                                if (differsBreakoutQuestionInformations.Count == 1)
                                {
                                    // Same keep-or-drop rule as for the grille type breakouts: a
                                    // lone breakout stays only when the common question is locked
                                    // and it is not.
                                    if (commonQuestionUIInfo.IsLocked == false || differsBreakoutQuestionInformations[0].IsLocked == true)
                                    {
                                        differsBreakoutQuestionInformations.Clear();
                                    }
                                }
                                else if (differsBreakoutQuestionInformations.Count > 1)
                                {
                                    // Several breakouts raise the differs indicator when any is
                                    // editable or the common answer already reads AnswersDiffer.
                                    bool differsBreakoutsHaveUnlockedQuestions = false;
                                    foreach (QuestionInformation info in differsBreakoutQuestionInformations)
                                    {
                                        if (info.IsLocked == false)
                                        {
                                            differsBreakoutsHaveUnlockedQuestions = true;
                                            break;
                                        }
                                    }
                                    if (differsBreakoutsHaveUnlockedQuestions || differsAnswerText)
                                    {
                                        windowVisualIndicatorNeeded = true;
                                    }
                                }

                                commonQuestionUIInfo.DisplayAnswersDiffer = windowVisualIndicatorNeeded;
                                // The common question is added to the section before its breakouts
                                // are attached, so the section lists it even when every breakout
                                // is dropped.
                                dimensionsWithGrilleInfo.AddSubQuestion(commonQuestionUIInfo);

                                if (differsBreakoutQuestionInformations.Count > 0 && ShouldShowDiffersBreakoutQuestions(commonQuestionUIInfo, differsAnswerText, generateDECParams))
                                {
                                    // add the differs breakout questions as subquestions to the common questions
                                    foreach (QuestionInformation info in differsBreakoutQuestionInformations)
                                    {
                                        commonQuestionUIInfo.AddSubQuestion(info);
                                    }
                                }
                            }
                        }
                    }
                    // Unlike the type question, which follows the first window's group, the
                    // pattern question shows if any non-sub-unit window has a group with a visible
                    // pattern question, or if the first window has no group at all.
                    bool anyWindowHasVisiblePattern = false;
                    foreach (AWindow window in generateDECParams.SelectedWindows)
                    {
                        //if one of the windows has a visible pattern question, show the common question (regardless of the selected windowset question visibility)
                        if (!window.IsSubUnit &&
                            window.GrilleQuestionGroup != null && window.GrilleQuestionGroup.GrillePatternQuestion.Visible)
                        {
                            anyWindowHasVisiblePattern = true;
                            break;
                        }
                    }

                    //only add the common grille pattern question if it is not null and the windowset question is visible OR any window's questions are visible
                    if (commonGrillePatterns != null && (windowsGrilleQuestionGroup == null || anyWindowHasVisiblePattern))
                    {
                        //add a grille pattern question for the patterns
                        QuestionInformation grillePatternInfo = AddCommonGrillePatternQuestion(generateDECParams, windowsGrilleQuestionGroup, currentCommonGrillePattern, commonGrillePatterns);
                        // Pattern handling mirrors the type handling above: preference flags, a
                        // combined stop type, per-window breakouts and the same keep-or-drop rule,
                        // using each window's Grillepattern in place of its Grilleapp.
                        dimensionsWithGrilleInfo.AddSubQuestion(grillePatternInfo);

                        bool answersDifferVisualIndicatorNeeded = false;
                        bool differsAnswerText = grillePatternInfo.AnswerText == Strings.AnswersDiffer;

                        if (!differsAnswerText)
                        {
                            foreach (AWindow window in generateDECParams.SelectedWindows)
                            {
                                if (window.ParentWindowset != null)
                                {
                                    // Same key shape as for grille types but prefixed "GRILLE
                                    // PATTERN|"; windows without a parent windowset are never
                                    // compared, and if all are skipped both flags stay false.
                                    if (generateDECParams.NonDimensionPreferences.TryGetValue("GRILLE PATTERN|" + window.ParentWindowset.GroupName?.ToUpper(), out clsPreferences pref))
                                    {
                                        string ga;
                                        if (window.Grillepattern != null)
                                        {
                                            ga = window.Grillepattern.DisplayName;
                                        }
                                        else if (window.GrilleQuestionGroup != null)
                                        {
                                            ga = window.GrilleQuestionGroup.GrillePatternQuestion.NoneSelectedName;
                                        }
                                        else
                                        {
                                            ga = "None";
                                        }

                                        ga = ga.Trim().ToUpper();

                                        if (ga == pref.AnswerName.Trim().ToUpper() || ga == pref.AnswerValue.Trim().ToUpper())
                                        {
                                            grillePatternInfo.MatchesPreference = true;
                                        }
                                        else
                                        {
                                            grillePatternInfo.DoesNotMatchPreference = true;
                                        }
                                    }
                                }
                            }
                        }

                        // Combined from each grouped window's pattern-question stop type,
                        // independent of the result computed for the type question.
                        StopTypeEnum stopType = StopTypeEnum.Continue;
                        for (int i = 0; i < generateDECParams.SelectedWindows.Count; i++)
                        {
                            GrilleQuestionGroup windowGrilleQuestionGroup = generateDECParams.SelectedWindows[i].GrilleQuestionGroup;
                            if (windowGrilleQuestionGroup != null)
                            {
                                stopType = CommonFunctions.GetStricterStopType(stopType, windowGrilleQuestionGroup.GrillePatternQuestion.StopType);
                            }
                        }
                        grillePatternInfo.StopType = stopType;

                        //add window-based grille pattern questions for the grille patterns
                        List<QuestionInformation> differsBreakoutGrillePatternInfos = new List<QuestionInformation>();
                        // A window with no grille group still gets a breakout, labelled with the
                        // generic pattern text and named None.
                        foreach (AWindow window in generateDECParams.SelectedWindows)
                        {
                            //add window-based grille pattern questions only if they are visible
                            if (!window.IsSubUnit)
                            {
                                if (window.GrilleQuestionGroup == null || window.GrilleQuestionGroup.GrillePatternQuestion.Visible)
                                {
                                    string patternLabel;
                                    if (window.GrilleQuestionGroup != null)
                                    {
                                        patternLabel = window.GrilleQuestionGroup.GrillePatternQuestion.DisplayName;
                                    }
                                    else
                                    {
                                        patternLabel = Strings.GrillePattern;
                                    }
                                    string gridPatternName;
                                    if (window.Grillepattern != null)
                                    {
                                        gridPatternName = window.Grillepattern.DisplayName;
                                    }
                                    else if (window.GrilleQuestionGroup != null)
                                    {
                                        gridPatternName = window.GrilleQuestionGroup.GrillePatternQuestion.NoneSelectedName;
                                    }
                                    else
                                    {
                                        gridPatternName = "None";
                                    }
                                    QuestionInformation windowGrillePatternInfo = AddGrillePatternQuestion(generateDECParams, window, gridPatternName, patternLabel, grillePatternInfo.GrilleQuestion, true);
                                    differsBreakoutGrillePatternInfos.Add(windowGrillePatternInfo);
                                }
                            }
                        }
                        // Zero breakouts, or a cleared single one, add nothing beneath the common
                        // question; a kept single breakout never sets the indicator.
                        if (differsBreakoutGrillePatternInfos.Count == 1)
                        {
                            if (grillePatternInfo.IsLocked == false || differsBreakoutGrillePatternInfos[0].IsLocked == true)
                            {
                                //if the questions are the same exactly, don't add an extra set of questions/answers
                                differsBreakoutGrillePatternInfos.Clear();
                            }
                        }
                        else if (differsBreakoutGrillePatternInfos.Count > 1)
                        {
                            bool differsBreakoutsHaveUnlockedQuestions = false;
                            foreach (QuestionInformation info in differsBreakoutGrillePatternInfos)
                            {
                                if (info.IsLocked == false)
                                {
                                    differsBreakoutsHaveUnlockedQuestions = true;
                                    break;
                                }
                            }
                            if (differsBreakoutsHaveUnlockedQuestions || differsAnswerText)
                            {
                                answersDifferVisualIndicatorNeeded = true;
                            }
                        }
                        grillePatternInfo.DisplayAnswersDiffer = answersDifferVisualIndicatorNeeded;

                        if (differsBreakoutGrillePatternInfos.Count > 0 && ShouldShowDiffersBreakoutQuestions(grillePatternInfo, differsAnswerText, generateDECParams))
                        {
                            // add the differs breakout questions as subquestions to the common questions
                            foreach (QuestionInformation info in differsBreakoutGrillePatternInfos)
                            {
                                grillePatternInfo.AddSubQuestion(info);
                            }
                        }

                    }

                    // Common grille pattern questions build their breakouts from glass-level
                    // questions rather than from the window question stored in each pair.
                    if (commonGrillePatternQuestions != null)
                    {
                        foreach (Question commonQuestion in commonGrillePatternQuestions)
                        {
                            AffectedWindowQuestionList affectedPatterns = grillePatternsAffectedWindowQuestionDict[commonQuestion];
                            QuestionInformation commonQuestionUIInfo = AddCommonQuestion(QuestionClass.CommonGrillePatternQuestion, commonQuestion, null, affectedPatterns, usedQuestionIDs, generateDECParams);
                            if (commonQuestionUIInfo != null) //We should always be in this case
                            {
                                bool windowVisualIndicatorNeeded = false;
                                bool differsAnswerText = commonQuestionUIInfo.AnswerText == Strings.AnswersDiffer;
                                List<QuestionInformation> differsBreakoutQuestionInformations = new List<QuestionInformation>();

                                //check question info across all unit/windows
                                foreach (AffectedWindowQuestion pair in affectedPatterns)
                                {
                                    // Each pair's window is searched glass by glass, with glass
                                    // handled as an ArrayList of Glass. Every glass question with
                                    // the same CommonDescriptor that is ShowInDEC and Visible
                                    // becomes a window breakout. One window with two matching
                                    // glass entries contributes two breakouts, and a window with
                                    // null or empty glass contributes none.
                                    if (pair.Window.glass != null && pair.Window.glass.Count > 0)
                                    {
                                        foreach (Glass glass in (ArrayList)pair.Window.glass)
                                        {
                                            foreach (Question windQuestion in glass.Questions)
                                            {
                                                if (windQuestion.CommonDescriptor == pair.WindowQuestion.CommonDescriptor && windQuestion.ShowInDEC && windQuestion.Visible)
                                                {
                                                    //add the window question to the UIInfo
                                                    QuestionInformation commonWindowQuestionUIInfo = AddWindowQuestion(pair.Window, new List<Guid>() { pair.Window.ID }, new WindowList() { pair.Window }, windQuestion, null,
                                                        QuestionClass.WindowGrillePatternQuestion, null, true, usedQuestionIDs, generateDECParams);
                                                    differsBreakoutQuestionInformations.Add(commonWindowQuestionUIInfo);
                                                    commonWindowQuestionUIInfo.UniqueIdentifier = commonQuestionUIInfo.UniqueIdentifier;
                                                }
                                            }
                                        }
                                    }
                                }
                                //if the questions are the same exactly, don't add an extra set of questions/answers
                                if (differsBreakoutQuestionInformations.Count == 1)
                                {
                                    // Same lone-breakout rule: kept only when the common question
                                    // is locked and the breakout is not.
                                    if (commonQuestionUIInfo.IsLocked == false || differsBreakoutQuestionInformations[0].IsLocked == true)
                                    {
                                        differsBreakoutQuestionInformations.Clear();
                                    }
                                }
                                else if (differsBreakoutQuestionInformations.Count > 1)
                                {
                                    bool differsBreakoutsHaveUnlockedQuestions = false;
                                    foreach (QuestionInformation info in differsBreakoutQuestionInformations)
                                    {
                                        if (info.IsLocked == false)
                                        {
                                            differsBreakoutsHaveUnlockedQuestions = true;
                                            break;
                                        }
                                    }
                                    if (differsBreakoutsHaveUnlockedQuestions || differsAnswerText)
                                    {
                                        windowVisualIndicatorNeeded = true;
                                    }
                                }

                                commonQuestionUIInfo.DisplayAnswersDiffer = windowVisualIndicatorNeeded;
                                // Added to the section whether or not any breakout survives.
                                dimensionsWithGrilleInfo.AddSubQuestion(commonQuestionUIInfo);

                                if (differsBreakoutQuestionInformations.Count > 0 && ShouldShowDiffersBreakoutQuestions(commonQuestionUIInfo, differsAnswerText, generateDECParams))
                                {
                                    // add the differs breakout questions as subquestions to the common questions
                                    foreach (QuestionInformation info in differsBreakoutQuestionInformations)
                                    {
                                        commonQuestionUIInfo.AddSubQuestion(info);
                                    }
                                }
                            }
                        }

                    }

                    // Appended whenever grilles are visible, even if none of the question blocks
                    // above added anything to it.
                    sectionsToAddTo.Add(dimensionsWithGrilleInfo);
                }
            }
        }

        /// <summary>
        /// Builds the common question for one dimension across windowsForThisDimension, or returns
        /// null when GetDimensionAnswerString flags the answer text as different. With
        /// forDiffersBreakout set, the question is marked as a breakout and its label is prefixed
        /// with visualIndicator. usedDimensionIDs is read and updated, so calls in one pass must
        /// share it.
        /// </summary>
        private static QuestionInformation AddCommonWindowDimension(GenerateDecModeQandAParams generateDECParams, Dimension windowDimension, Hashtable usedDimensionIDs, List<Guid> affectedWindowIDsForThisDimension,
            WindowList windowsForThisDimension, bool forDiffersBreakout, string visualIndicator)
        {
            bool answerTextIsDifferent = false;
            // The ref flag set by GetDimensionAnswerString alone decides whether any question is
            // built; the returned text becomes the answer.
            string answerText = GetDimensionAnswerString(windowDimension, Strings.AnswersDiffer, true, ref answerTextIsDifferent, generateDECParams.NumericDisplayParameters);

            QuestionInformation questionInformation = null;
            if (!answerTextIsDifferent)
            {
                string questionLabel = windowDimension.DisplayName;
                bool isLocked = false;
                // In selected-unit mode, a dimension that requires its whole windowset stays
                // locked while any unit of that windowset is unselected, and its label gains the
                // SelectAllUnits text, e.g. "Width" followed by a space and that text.
                if (generateDECParams.InSelectedUnitMode && windowDimension.RequireAllUnitsInWindowSetSelected && (!AllUnitsSelected(generateDECParams.WindowGroup, generateDECParams.SelectedWindowIDs, windowDimension)))
                {
                    isLocked = true;
                    questionLabel = questionLabel + " " + Strings.SelectAllUnits;
                }

                // OR-ed, so the dimension's own lock can add a lock but never lifts the one set
                // above.
                isLocked |= windowDimension.Locked;

                //DE can run without a sash break so we need to ask the WindowSet if there is a sash break
                //(issue #2371)
                if (generateDECParams.WindowGroup.WindowSets.Count > 1 && generateDECParams.ConfiguratorConfig.AllowResizingOfStackedUnits == false) //if grp > 1 wst and setting false, find the breaks
                {
                    // Only the first windowset's CustomMulling setting is consulted for the whole
                    // group.
                    if (generateDECParams.WindowGroup.WindowSets[0] != null && generateDECParams.WindowGroup.WindowSets[0].CustomMulling == false) //but if the break is explicit in the DB, don't find them
                    {
                        if (windowDimension.MeasurementKind == MeasurementTypes.Height || windowDimension.MeasurementKind == MeasurementTypes.MULL) //lock the measureable dims for each wst
                        {
                            isLocked = true; //Locked would be better but we would lose Grayed Out answers....
                        }
                    }
                }

                questionInformation = new QuestionInformation();
                if (forDiffersBreakout)
                {
                    questionInformation.IsDiffersBreakoutQuestion = true;
                    questionInformation.DiffersVisualIndicator = visualIndicator;
                    // The prefix is applied after the lock suffix, giving indicator, label, then
                    // the SelectAllUnits text.
                    questionLabel = questionInformation.DiffersVisualIndicator + " " + questionLabel;
                }
                questionInformation.BrandID = generateDECParams.WindowGroup.DataAccess.CurrentBrandID;
                questionInformation.QuestionText = questionLabel;
                questionInformation.AnswerText = answerText;
                // only lookup answer override if alternate display values enabled
                questionInformation.AnswerOverrideDisplayText = generateDECParams.ConfiguratorConfig.AlternateValuesEnabled ? generateDECParams.WindowGroup.LibraryObject.GetWindowCommonDimensionAttributeValue(answerText, generateDECParams.SelectedWindows, windowDimension) : string.Empty;
                questionInformation.Dimension = windowDimension;
                // The first use of a dimension ID keeps it as the identifier and records it. A
                // repeat gets a GUID from CreateNewGuidFromSource, also recorded, when
                // NeedToGenerateUniqueGuidFromSource says so; otherwise it reuses the dimension ID
                // and records nothing new.
                if (!usedDimensionIDs.ContainsKey(windowDimension.DimensionID))
                {
                    questionInformation.UniqueIdentifier = windowDimension.DimensionID;
                    usedDimensionIDs.Add(windowDimension.DimensionID, null);
                }
                else if (NeedToGenerateUniqueGuidFromSource(generateDECParams.WindowGroup.WebContext))
                {
                    questionInformation.UniqueIdentifier = CreateNewGuidFromSource(windowDimension.DimensionID, usedDimensionIDs);
                    usedDimensionIDs.Add(questionInformation.UniqueIdentifier, null);
                }
                else
                { // client can provide unique Guids
                    questionInformation.UniqueIdentifier = windowDimension.DimensionID;
                }

                questionInformation.IsLocked = isLocked;
                questionInformation.SourceWindowGuids = affectedWindowIDsForThisDimension;
                questionInformation.TargetWindows = windowsForThisDimension;
                // The class is CommonDimension even when the question is built as a differs
                // breakout; only IsDiffersBreakoutQuestion marks the difference.
                questionInformation.QuestionClass = QuestionClass.CommonDimension;
                questionInformation.StopType = windowDimension.StopType;
            }
            return questionInformation;
        }

        /// <summary>
        /// Creates one dimensions sub-section per qualifying windowset and attaches it to
        /// oDimensionsSectionInformation only if AddWindowSetDimensions gave it content. Outside
        /// selected-unit mode every windowset qualifies. oSectionInformation ends as the last
        /// section created, attached or not, or null when none qualified.
        /// </summary>
        private static void ApplyWindowsetDimensions(GenerateDecModeQandAParams generateDECParams, out QuestionSectionInformation oSectionInformation, QuestionSectionInformation oDimensionsSectionInformation)
        {
            //process dimensions
            oSectionInformation = null;
            foreach (AWindowset windowSet in generateDECParams.WindowGroup.WindowSets)
            {
                bool ownerWindowsetHasSelectedWindows = true;
                if (generateDECParams.InSelectedUnitMode)
                {
                    // Example: windowset A holds windows 1 and 2, B holds window 3, and only 1 and
                    // 2 are selected; A qualifies, B fails at window 3, and a windowset with no
                    // windows never qualifies in this mode.
                    List<Guid> windowIDsForWindowset = GetWindowIDsForWindowset(windowSet);
                    if (windowIDsForWindowset.Count == 0)
                    {
                        //windowset has no windows
                        ownerWindowsetHasSelectedWindows = false;
                    }
                    else
                    {
                        foreach (Guid windowID in windowIDsForWindowset)
                        {
                            if (!generateDECParams.SelectedWindowIDs.Contains(windowID))
                            {
                                //a window from this windowset is not selected
                                ownerWindowsetHasSelectedWindows = false;
                                break;
                            }
                        }
                    }
                }

                if (ownerWindowsetHasSelectedWindows)
                {
                    oSectionInformation = new QuestionSectionInformation();
                    // The title joins display name and visual indicator with a single space; the
                    // windowset ID becomes the section identifier.
                    oSectionInformation.SectionName = windowSet.DisplayName + " " + windowSet.VisualIndicator;
                    oSectionInformation.SectionType = QuestionSectionType.Dimensions;
                    oSectionInformation.ExpandedByDefault = true;
                    oSectionInformation.UniqueIdentifier = windowSet.ID;
                    // Recorded before dimensions are added, so the windowset appears in
                    // SelectedWindowSetIDs even if its section stays empty and is not attached.
                    generateDECParams.SelectedWindowSetIDs.Add(windowSet.ID);
                    AddWindowSetDimensions(windowSet, oSectionInformation, generateDECParams);
                    if (oSectionInformation.HasSubStructure())
                    {
                        oDimensionsSectionInformation.AddSubSection(oSectionInformation);
                    }
                }
            }
        }

        /// <summary>
        /// Builds the product selection section with its top-level question. With a null tree the
        /// section is returned without a sub-question list being created.
        /// </summary>
        public static QuestionSectionInformation GetProductSelectionSection(Data.TreeNodeList InitialProductTree, MultiBrandDataAccess DataAccessDictionary, ParadigmPlusAppConfig ConfiguratorConfig)
        {
            QuestionSectionInformation sectionInformation = new QuestionSectionInformation();
            sectionInformation.SectionName = ConfiguratorConfig.ProductSelectionHeaderName ;
            sectionInformation.SectionType = QuestionSectionType.ProductSelection;
            sectionInformation.ExpandedByDefault = true;
            sectionInformation.GroupOrder = Int32.MinValue; // Ensures product selection section is always first (per ticket #3257)
            sectionInformation.UniqueIdentifier = PRODUCT_SELECTION_SECTION_ID;

            if (InitialProductTree != null)
            {
                sectionInformation.SubQuestions = new List<QuestionInformation>();

                // A null question node makes AddProductSelectionQuestion use the whole tree as the
                // answers and choose the builder from the tree's shape.
                var productSelectionQuestionInformation = AddProductSelectionQuestion(null, InitialProductTree, false, DataAccessDictionary, ConfiguratorConfig);
                // Overwritten after building, so the top-level question carries this constant
                // whichever builder ran, and its stop type is then reset through
                // ItemBusinessLogic.
                productSelectionQuestionInformation.UniqueIdentifier = TOP_LEVEL_PRODUCT_SELECTION_QUESTION_ID;
                ItemBusinessLogic.ResetProductSelectionQuestionStopType(productSelectionQuestionInformation);
                sectionInformation.SubQuestions.Add(productSelectionQuestionInformation);
            }

            return sectionInformation;
        }

        /// <summary>
        /// Chooses and runs one question builder for a tree node, passing Locked through. A null
        /// node means the top of the tree: its answers are the tree itself. A non-null node must be
        /// a NormalTreeNode, since its Children are read through a cast, and those children are its
        /// answers.
        /// </summary>
        public static QuestionInformation AddProductSelectionQuestion(
            Data.TreeNode QuestionNode
            , Data.TreeNodeList ProductTree
            , bool Locked
            , MultiBrandDataAccess DataAccessDictionary
            , ParadigmPlusAppConfig ConfiguratorConfig)
        {
            // Runs first so any one-time filtering has already refilled the node's children before
            // they are read as answers below.
            RunTreeQuestionDeferredProcessing(QuestionNode, DataAccessDictionary);

            // the answers are the children of the question node, or the whole tree when there is no node
            IList answerNodes;
            if (QuestionNode != null)
            {
                answerNodes = ((Data.NormalTreeNode)QuestionNode).Children;
            }
            else
            {
                answerNodes = ProductTree;
            }

            // Questions that are a node of the tree (not a leaf).
            if (QuestionNode == null && DoesTreeStartWithNomenclatureVsBrands(ProductTree))
            {
                return CreateQuestionConfigurationMethod(QuestionNode, answerNodes, Locked, DataAccessDictionary, ConfiguratorConfig);
            }
            else if ((QuestionNode == null || QuestionNode.NodeType == Data.TreeNodeType.RootGroup))
            {
                // For the top level or a RootGroup node, the first answer's type decides; a null
                // or empty answer list counts as Hierarchy, which falls to the default and builds
                // a product tree root. Example: a tree whose first entry is a Brand node yields a
                // brand selection question.
                Data.TreeNodeType childType =
                    answerNodes == null || answerNodes.Count == 0 ? Data.TreeNodeType.Hierarchy :
                    ((Data.TreeNode)answerNodes[0]).NodeType;

                switch (childType)
                {
                    case Data.TreeNodeType.Brand:
                        return CreateQuestionBrandSelection(QuestionNode, answerNodes, Locked, DataAccessDictionary, ConfiguratorConfig);
                    case Data.TreeNodeType.RetailProductCategory:
                        return CreateQuestionRetailProductCategory(QuestionNode, answerNodes, Locked, DataAccessDictionary, ConfiguratorConfig);
                    default:
                        return CreateQuestionProductTreeRoot(QuestionNode, answerNodes, Locked, DataAccessDictionary, ConfiguratorConfig);
                }
            }
            else
            {
                // Otherwise the node's own type decides: Brand and VirtualRoot nodes use
                // CreateQuestionProductTreeRoot, RetailProductCategory nodes use
                // CreateQuestionBrandSelection, and any type not listed throws ArgumentException
                // naming it.
                switch (QuestionNode.NodeType)
                {
                    case Data.TreeNodeType.Brand:
                    case Data.TreeNodeType.VirtualRoot:
                        return CreateQuestionProductTreeRoot(QuestionNode
                            , answerNodes
                            , Locked
                            , DataAccessDictionary
                            , ConfiguratorConfig);
                    case Data.TreeNodeType.RetailProductCategory:
                        return CreateQuestionBrandSelection(QuestionNode
                            , answerNodes
                            , Locked
                            , DataAccessDictionary
                            , ConfiguratorConfig);
                    case Data.TreeNodeType.RootGroup:
                        throw new System.ApplicationException();
                    case Data.TreeNodeType.Favorites:
                        // Favorites, part-tree and product-tree builders receive neither the data
                        // access dictionary nor the configuration.
                        return CreateQuestionMyFavorites(QuestionNode
                            , Locked);
                    case Data.TreeNodeType.HeaderGroup:
                        return CreateQuestionPartTree(QuestionNode
                            , answerNodes
                            , Locked);
                    case Data.TreeNodeType.Hierarchy:
                    case Data.TreeNodeType.GuidedSelectionGroup:
                        return CreateQuestionProductTree(QuestionNode
                            , answerNodes
                            , Locked);
                    default:
                        throw new ArgumentException(string.Format("Unexpected tree node type {0}.", QuestionNode.NodeType.ToString()));
                }
            }
        }

        /// <summary>
        /// Performs work deferred until a node is asked about: brand-level filtering of its
        /// children and, for a root node, creation of guided selection mappings. Null nodes and
        /// nodes that are not NormalTreeNode are left untouched.
        /// </summary>
        private static void RunTreeQuestionDeferredProcessing(Data.TreeNode QuestionNode, MultiBrandDataAccess DataAccessDictionary)
        {
            Data.NormalTreeNode NormalTreeNode = QuestionNode as Data.NormalTreeNode;

            if (NormalTreeNode == null)
            {
                return;
            }

            if (QuestionNode.NodeType == Data.TreeNodeType.VirtualRoot ||
                QuestionNode.NodeType == Data.TreeNodeType.Brand)
            {
                //ignore combo boxes with hundreds of combinations 
                if (QuestionNode.HasBeenFiltered == false && NormalTreeNode.Children != null)
                {
                    // HasBeenFiltered is set before filtering runs, so a node is filtered at most
                    // once even if FilterProductTree throws. The brand data comes from
                    // DataAccessDictionary.All, looked up by the node's BrandID.
                    QuestionNode.HasBeenFiltered = true;
                    Data.TreeNodeList children =
                        ItemBusinessLogic.FilterProductTree(
                            NormalTreeNode.Children,
                            DataAccessDictionary.All[QuestionNode.BrandID]);

                    // Children is cleared and refilled rather than replaced, so the node keeps the
                    // same list object and any holder of that list sees the filtered entries.
                    NormalTreeNode.Children.Clear();
                    NormalTreeNode.Children.AddRange(children);
                }
            }

            //Create backup question information for the nodes in the current question node even though
            //we might not need to put up a "real" scripted backup question at this time
            if (QuestionNode.Parent == null)
            {
                // Only a node without a parent whose Tag is GpsRootNodeData is mapped; the flag is
                // set after mapping returns, so a failure leaves it false and a later call tries
                // again.
                Data.GpsRootNodeData rootNodeData = NormalTreeNode.Tag as Data.GpsRootNodeData;
                if (rootNodeData != null && rootNodeData.MappingsHaveBeenCreated == false)
                {
                    //Only need to do make mapping once per root tag (load once, use all window sets)
                    ItemBusinessLogic.MakeGuidedProductSelectionNodesForTree(
                        DataAccessDictionary
                        , NormalTreeNode
                        , rootNodeData.Version
                        , rootNodeData.BrandProductTrees);
                    rootNodeData.MappingsHaveBeenCreated = true;
                }
            }
        }

        /// <summary>
        /// Builds the top-level question for trees that open with a nomenclature-versus-brands
        /// choice, using the given answer nodes, Continue as stop type and the first product
        /// selection brand. Question text comes from configuration, falling back to the resource
        /// string when that is null or empty.
        /// </summary>
        private static QuestionInformation CreateQuestionConfigurationMethod(Data.TreeNode QuestionNode
            , IList AnswerNodes
            , bool Locked
            , MultiBrandDataAccess DataAccessDictionary
            , ParadigmPlusAppConfig ConfiguratorConfig)
        {
            QuestionInformation questionInformation = new QuestionInformation();

            questionInformation.TreeNode = QuestionNode;
            questionInformation.TreeNodeAnswers = AnswerNodes;
            questionInformation.IsLocked = Locked;
            questionInformation.StopType = StopTypeEnum.Continue;
            questionInformation.BrandID = DataAccessDictionary.FirstProductSelectionBrandID;

            questionInformation.QuestionClass = QuestionClass.NomenclatureOrBrands;

            //set question text
            questionInformation.QuestionText = ConfiguratorConfig.ProductSearchOrSelectionQuestionName;
            if (string.IsNullOrEmpty(questionInformation.QuestionText))
            {
                questionInformation.QuestionText = Strings.ProductSearchOrSelectionQuestionName;
            }

            return questionInformation;
        }

        /// <summary>
        /// Same shape as CreateQuestionConfigurationMethod but classed as QuestionClass.Brand and
        /// titled with the retail product category name from configuration or its resource default.
        /// QuestionNode is null when called for the top of the tree, with AnswerNodes holding the
        /// categories.
        /// </summary>
        private static QuestionInformation CreateQuestionRetailProductCategory(Data.TreeNode QuestionNode
            , IList AnswerNodes
            , bool Locked
            , MultiBrandDataAccess DataAccessDictionary
            , ParadigmPlusAppConfig ConfiguratorConfig)
        {
            QuestionInformation questionInformation = new QuestionInformation();

            questionInformation.TreeNode = QuestionNode;
            questionInformation.TreeNodeAnswers = AnswerNodes;
            questionInformation.IsLocked = Locked;
            questionInformation.StopType = StopTypeEnum.Continue;
            questionInformation.BrandID = DataAccessDictionary.FirstProductSelectionBrandID;

            questionInformation.QuestionClass = QuestionClass.Brand;

            //set question text
            questionInformation.QuestionText = ConfiguratorConfig.RetailProductCategoryQuestionName;
            if (string.IsNullOrEmpty(questionInformation.QuestionText))
            {
                questionInformation.QuestionText = Strings.RetailProductCategoryQuestionName;
            }

            return questionInformation;
        }
    }
}
