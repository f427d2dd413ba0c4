/*
 * Reads and writes a window group's question-and-answer state and checks it against saved
 * preferences, all through static methods. AnswerUnansweredQuestions repeatedly builds question
 * sections with GetQuestionSectionsForWindowGroup, answers the selected question with its first
 * option, and after each answer calls RunUpdateTheWorld and rebuilds the sections.
 * RefreshPreferenceDisplay walks the window group, its window sets, windows, sub-units and mull
 * groups, and compares each dimension or question with a preference found by upper-cased display
 * name plus group name. Each compared entry adds a row to a shared PreferencesTabPieceOfInfoList,
 * and a shared key set records which preferences were matched. The remaining methods find, set or
 * reset the applied image across a window and its sub-units.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.InteropServices;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.PerformanceData;
using ZALDETIA.CommonLibrary.Preferences;
using Image = System.Drawing.Image;
using Size = System.Drawing.Size;

namespace WeltaRia.BusinessLogic {
    /// <summary>
    /// Business logic for dealing with Q and A and unit configuration.
    /// </summary>
    public partial class BusinessLogicQandA {

        #region Constants

        private const string GRILLE_TYPE_SENTINEL_VALUE = "!$#%GRILLE_TYPE%#$!";
        private const string GRILLE_PATTERN_SENTINEL_VALUE = "!$#%GRILLE_PATTERN%#$!";
        #endregion


        #region Constructor

        /// <summary>
        /// The constructor is private, so no instance can be created and every member is reached
        /// statically.
        /// </summary>
        private BusinessLogicQandA() {
            //Nothing in constructor
        }

        #endregion

        /// <summary>
        /// Returns TRUE if all non-hidden questions in a question section are answered.
        /// Returns FALSE otherwise.
        /// </summary>
        /// <param name="questionSection"></param>
        /// <returns></returns>
        public static bool AllQuestionsInSectionAnswered(QuestionSectionInformation questionSection) {
            // Starts false and turns true only inside the loop, so a section whose
            // EnumerateQuestions yields nothing returns false rather than true.
            var result = false;

            // The first unanswered question ends the method with false. For three questions where
            // the second is unanswered, the loop sets true, then returns false on the second
            // without reaching the third.
            foreach (var qInfo in questionSection.EnumerateQuestions()) {
                result = true;
                if (qInfo.IsUnanswered()) {
                    return false;
                }
            }
            return result;
        }

        //
        // loop thru all questions, answering them with the first answer
        //
        public static void AnswerUnansweredQuestions(AWindowGroup windowGroup, NumericDisplayParameters numericDisplayParams,
            MultiBrandDataAccess allDataAccess, ConfiguratorAppObject configAppObject, AnsweredBy answeredBy, List<Guid> forceCommonQuestions) {
            // configMode is passed as runCalcMullWindowGroups and accessorySets as
            // inUnitConfigurator, so each rebuild of the sections recalculates the mull window
            // groups first and runs outside the unit-configurator path.
            var configMode = true;
            var accessorySets = false;
            // These caches are created once and handed to every GetQuestionSectionsForWindowGroup
            // call in this method, so lookups filled by one rebuild are kept for later rebuilds
            // during the same pass.
            var windowGroupTipToTipDimensionIDs = new Dictionary<int, Guid>();
            var windowSetStaticPropIDs = new Dictionary<Guid, Dictionary<int, Guid>>();
            var windowSetDimensionCache = new Dictionary<Guid, Dictionary<Guid, Guid>>();
            var forceDiffersBreakoutsForQuestions = new List<Guid>();
            var horizontalMullExtensibleQuestionsCache = new Dictionary<int, Guid>();
            var verticalMullExtensibleQuestionsCache = new Dictionary<int, Guid>();
            var wrappingQuestionCache = new Dictionary<Guid, Dictionary<Guid, Guid>>();
            var wrappingCategoryCache = new Dictionary<Guid, Dictionary<Guid, Guid>>();
            var allSections = GetQuestionSectionsForWindowGroup(windowGroup, numericDisplayParams
                                                                , configMode, accessorySets, windowGroupTipToTipDimensionIDs, windowSetStaticPropIDs, windowSetDimensionCache
                                                                , forceDiffersBreakoutsForQuestions, horizontalMullExtensibleQuestionsCache, verticalMullExtensibleQuestionsCache, wrappingQuestionCache, wrappingCategoryCache);

            // These selection settings are the same for every SelectAppropriateQuestion call here,
            // except nextQuestionOverride, which ApplyMultiChoiceNonProductSelectionAnswer may
            // change through its ref parameter.
            var showUnanswerable = true;
            string nextQuestionOverride = null;
            var grilleTypeProcessed = true;
            var reprocessStartingColor = false;

            // Counts how many times the selection from the current question came back null. After
            // three such restarts from the top the loop stops, even if questions remain.
            var infiniteLoopPreventerCount = 0;

            var wrappingLogic = new BusinessLogicWrapping(configAppObject, true);

            // Passing null as the current question asks SelectAppropriateQuestion for a starting
            // question. If that returns null, the loop body never runs.
            var currentInformation = SelectAppropriateQuestion(
                null
                , allSections
                , showUnanswerable
                , nextQuestionOverride
                , grilleTypeProcessed
                , reprocessStartingColor);
            // The loop ends when no question is selected, after three null selections, after 1000
            // rounds, or through the break below when selection stops moving.
            for (var globalLoopCounter = 0
                ; currentInformation != null && infiniteLoopPreventerCount < 3 && globalLoopCounter < 1000
                ; globalLoopCounter++) {
                var questionAnswered = false;
                var atLeastOneQuickPriceAnswerApplied = false;
                var walkinlabel = false;
                // These locals are reset every round and are only written through ref by
                // ApplyMultiChoiceNonProductSelectionAnswer. questionAnswered decides whether the
                // model is updated and the sections rebuilt.
                var localStopWatch = TimedInfoOperation.NULL_OPERATION;
                var autoWrappingMullionChainIndex = 0;
                // Only unanswered questions with a ComboBox or MultiSelect type are answered. Any
                // other question is passed over, and the loop goes straight on to selecting the
                // next one.
                if (currentInformation.Question.QuestionType.HasValue && (currentInformation.Question.QuestionType.Value == QuestionTypes.ComboBox || currentInformation.Question.QuestionType.Value == QuestionTypes.MultiSelect) && currentInformation.Question.IsUnanswered()) {
                    AnswerTag selectedAnswerTag = null;
                    // quickPriceOptions is the list of choices for the question. If it is empty,
                    // nothing is applied and questionAnswered stays false.
                    var quickPriceOptions = GetAnswersForQuestion(currentInformation.Question, out selectedAnswerTag, false, numericDisplayParams, windowGroup, false, allDataAccess);
                    var firstAnswer = true;
                    // Only the first option is applied, then the loop breaks. For options A, B and
                    // C, only A is chosen.
                    foreach (var selectedOption in quickPriceOptions) {
                        if (firstAnswer) {
                            // The tip-to-tip dimension list is built from the current sections. It
                            // is null unless the question is a window-group or window-set
                            // tip-to-tip dimension.
                            ApplyMultiChoiceNonProductSelectionAnswer(currentInformation.Question, selectedOption
                                                                    , ref questionAnswered, ref atLeastOneQuickPriceAnswerApplied, ref walkinlabel
                                                                    , ref localStopWatch, ref nextQuestionOverride
                                                                    , GetTipToTipDimensionListForCurrentQuestion(allSections, currentInformation.Question)
                                                                    , windowGroup, numericDisplayParams, forceDiffersBreakoutsForQuestions
                                                                    , wrappingLogic, autoWrappingMullionChainIndex, answeredBy, forceCommonQuestions);
                            break;
                        }
                    }

                    if (questionAnswered) {
                        // The model must be recalculated and redrawn before the sections are
                        // rebuilt. Otherwise the new sections would reflect the state from before
                        // the answer.
                        RunUpdateTheWorld(windowGroup, false, walkinlabel, false, true);
                        allSections = GetQuestionSectionsForWindowGroup(windowGroup, numericDisplayParams
                                                                        , configMode, accessorySets, windowGroupTipToTipDimensionIDs, windowSetStaticPropIDs, windowSetDimensionCache
                                                                        , forceDiffersBreakoutsForQuestions, horizontalMullExtensibleQuestionsCache, verticalMullExtensibleQuestionsCache, wrappingQuestionCache, wrappingCategoryCache);
                    }
                }

                // Selection starts from the question just handled, against the rebuilt sections.
                var selectedInformation = SelectAppropriateQuestion(
                    currentInformation
                    , allSections
                    , showUnanswerable
                    , nextQuestionOverride
                    , grilleTypeProcessed
                    , reprocessStartingColor);

                // With nothing selected from the current question, selection restarts from null
                // and the counter goes up. If the restart also gives null, the loop ends.
                if (selectedInformation == null) {
                    infiniteLoopPreventerCount++;
                    currentInformation = SelectAppropriateQuestion(
                        null
                        , allSections
                        , showUnanswerable
                        , nextQuestionOverride
                        , grilleTypeProcessed
                        , reprocessStartingColor);
                } else if (selectedInformation.DoesQuestionMatch(currentInformation) == true) {
                    // Selection returned the same question again, so answering made no progress
                    // and the pass stops instead of repeating it.
                    break;
                } else {
                    currentInformation = selectedInformation;
                }
            }
        }

        /// <summary>
        /// Returns null for any question that is not a tip-to-tip dimension. Otherwise it returns a
        /// new list filled from the Dimensions section, which may be empty.
        /// </summary>
        public static DimensionList GetTipToTipDimensionListForCurrentQuestion(List<QuestionSectionInformation> sections, QuestionInformation selectedQuestion) {
            DimensionList dimensionList = null;

            var forWindowset = false;
            if ((selectedQuestion.QuestionClass == QuestionClass.WindowGroupTipToTipDimension) || (selectedQuestion.QuestionClass == QuestionClass.WindowSetTipToTipDimension)) {
                dimensionList = new DimensionList();
                // Decides which kind of match applies below: window-set questions take only
                // dimensions from the same window set, and window-group questions take every
                // window-group tip-to-tip dimension.
                forWindowset = (selectedQuestion.QuestionClass == QuestionClass.WindowSetTipToTipDimension);
                foreach (var questionInformation in QuestionSectionInformation.GetSection(sections, QuestionSectionType.Dimensions).EnumerateQuestions()) {
                    if (questionInformation.QuestionClass == selectedQuestion.QuestionClass) {
                        //We need to check the windowset, since the way SelectAppropriateQuestion works, the firt tip to tip dimension in the list may not be the question we should answer.
                        if (((selectedQuestion.QuestionClass == QuestionClass.WindowSetTipToTipDimension) && (forWindowset)
                             && (questionInformation.Windowset == selectedQuestion.Windowset)) ||
                            ((selectedQuestion.QuestionClass == QuestionClass.WindowGroupTipToTipDimension) && (!forWindowset))) {
                            // For a window-set question in set S, only dimensions of that class
                            // whose Windowset is S are added. With two sets of two dimensions
                            // each, the list holds two entries.
                            dimensionList.Add(questionInformation.Dimension);
                        }
                    }
                }
            }
            return dimensionList;
        }

        /// <summary>
        /// This is a wrapper function for GenerateDECModeQandA.  It determins the proper parameters for the configuration based on the window group.
        /// This is a common function used by the client and the server during a Q&A pass, to ensure determinism.
        /// </summary>
        /// <param name="windowGroup"></param>
        /// <param name="numericDisplayParam"></param>
        /// <param name="runCalcMullWindowGroups"></param>
        /// <param name="inUnitConfigurator">Whether or not this is being used by UnitConfigurator. It also is used for the WebConfigurator when the Wrappers are being changed.</param>
        /// <param name="windowGroupTipToTipDimensionIDs"></param>
        /// <param name="windowSetStaticPropIDs"></param>
        /// <param name="windowSetDimensionCache"></param>
        /// <param name="forceDiffersBreakoutsForQuestions"></param>
        /// <param name="wrappingQuestionCache"></param>
        /// <param name="wrappingCategoryCache"></param>
        /// <returns></returns>
        public static List<QuestionSectionInformation> GetQuestionSectionsForWindowGroup(AWindowGroup windowGroup, NumericDisplayParameters numericDisplayParam, bool runCalcMullWindowGroups, bool inUnitConfigurator, Dictionary<int, Guid> windowGroupTipToTipDimensionIDs, Dictionary<Guid, Dictionary<int, Guid>> windowSetStaticPropIDs, Dictionary<Guid, Dictionary<Guid, Guid>> windowSetDimensionCache, List<Guid> forceDiffersBreakoutsForQuestions, Dictionary<int, Guid> horizontalMullExtensibleQuestionsCache, Dictionary<int, Guid> verticalMullExtensibleQuestionsCache, Dictionary<Guid, Dictionary<Guid, Guid>> wrappingQuestionCache, Dictionary<Guid, Dictionary<Guid, Guid>> wrappingCategoryCache) {
            // Filled by DetermineSelectedObjects, which sees a null mulligstack here, and then
            // passed on to the visual-indicator step and the parameter object.
            List<Guid> windowGroupDimensionIDs, maySelectedOptionIDs, maySelectedWindowIDs, mayRequiredOptionIDs;
            WindowList selectedWindows;
            MullList selectedMulls;
            MullList mayselectedMulls;

            List<Guid> mulligstack = null;
            DetermineSelectedObjects(inUnitConfigurator, windowGroup, mulligstack, out windowGroupDimensionIDs
                , out maySelectedOptionIDs, out selectedWindows, out maySelectedWindowIDs
                , out selectedMulls, out mayRequiredOptionIDs
                , out mayselectedMulls);

            Dictionary<Guid, VisualIndicator> visualIndicatorLookUpTable;
            Dictionary<AWindow, VisualIndicator> windowVisualIndicatorLookUpTable;
            Dictionary<AWindowset, VisualIndicator> windowsetVisualIndicatorLookUpTable;

            // Builds visual-indicator lookups from the selected windows and the definite and
            // possible mulls. The window and id tables go into the parameters, and the window-set
            // table is not used afterwards.
            DetermineVisualIndicators(out visualIndicatorLookUpTable, out windowVisualIndicatorLookUpTable, out windowsetVisualIndicatorLookUpTable
                , selectedWindows, selectedMulls, mayselectedMulls);

            // Empty required-question dictionaries, so this Q&A pass applies no required
            // preference ids or values.
            var requiredQuestionsIDs = new Dictionary<string, clsPreferences>(0);
            var requiredQuestionsVals = new Dictionary<string, clsPreferences>(0);

            var paramaters = new GenerateDecModeQandAParams(windowGroupDimensionIDs, selectedWindows, windowGroup
                , requiredQuestionsIDs, requiredQuestionsVals, windowGroupTipToTipDimensionIDs
                , false, maySelectedOptionIDs, windowSetStaticPropIDs, numericDisplayParam
                , windowSetDimensionCache, forceDiffersBreakoutsForQuestions, windowVisualIndicatorLookUpTable, visualIndicatorLookUpTable
                , selectedMulls, mayselectedMulls, horizontalMullExtensibleQuestionsCache, verticalMullExtensibleQuestionsCache
                , -1, wrappingQuestionCache, wrappingCategoryCache, null, false
                , true, false, false, false, false);

            // When requested, the mull window groups are recalculated after the parameters are
            // built but before GenerateDECModeQandA runs, so question generation sees the
            // recalculated groups.
            if (runCalcMullWindowGroups) {
                windowGroup.CalcMullWindowGroups(false);
            }

            return GenerateDECModeQandA(paramaters);
        }

        /// <summary>
        /// Rebuilds the window group's derived state in a fixed order: optional window fill for all
        /// sets, start Ys, mull groups, draw, grilles, grille truncations, a second draw, and
        /// optional limitations.
        /// </summary>
        public static void RunUpdateTheWorld(AWindowGroup windowgroup, bool lookAtWrapUnitSeparate = false, bool resetGrilleTruncation = false, bool runFillWindowsForAllWS = false, bool calcLimitations = true) {
            if (runFillWindowsForAllWS) {
                foreach (AWindowset ws in windowgroup.WindowSets) {
                    ws.FillWindowsWrap();
                }
            }
            // Start Ys are calculated here only when DrawMe does not already update them itself.
            if (!windowgroup.DrawMeUpdatesStartYs) {
                windowgroup.CalculateStartYs();
            }
            windowgroup.CalcMullWindowGroups(lookAtWrapUnitSeparate);
            windowgroup.DrawMe();
            // Grilles are applied and their truncations loaded after the first DrawMe. The second
            // DrawMe then runs on a model that includes them.
            windowgroup.GrilleEngine.ApplyGrilles();
            windowgroup.LoadGrillesTruncations(resetGrilleTruncation);
            windowgroup.DrawMe();
            // Limitations come last so they are calculated from the redrawn group.
            if (calcLimitations) {
                windowgroup.CalcAllLimitations(lookAtWrapUnitSeparate, false, false);
            }
        }

        /// <summary>
        /// Rebuilds PreferencesInfo from scratch. Dimension preferences are keyed by upper-cased
        /// display name alone, and the others by upper-cased name, "|", and upper-cased group name.
        /// </summary>
        public static void RefreshPreferenceDisplay(PreferencesTabPieceOfInfoList PreferencesInfo, IDictionary<string, clsPreferences> NonDimensionPreferences,
                IDictionary<string, clsPreferences> DimensionPreferences,
                bool ShowQuestionsThatDoNotApply, AWindowGroup WindowGroup, ParadigmPlusAppConfig ConfiguratorConfig, NumericDisplayParameters NumericDisplayParameters, bool MismatchesOnly) {

            // The list is cleared first, so if either preference dictionary is null the result is
            // an empty list.
            PreferencesInfo.Clear();

            if (DimensionPreferences != null && NonDimensionPreferences != null) {
                // The set of matched keys exists only when inapplicable preferences are to be
                // shown. Otherwise it is null, and every Process method checks for null before
                // adding to it.
                HashSet<string> oProcessedPreferenceKeys = ShowQuestionsThatDoNotApply ? new HashSet<string>() : null;

                // Window-group dimensions are labelled with the overall-configuration text, and
                // each window set's dimensions with its name, " - " and its 1-based position, such
                // as "Bay - 2".
                ProcessPreferenceDimensions(Resources.Strings.OverallConfiguration
                    , WindowGroup.Dimensions, oProcessedPreferenceKeys
                    , DimensionPreferences, PreferencesInfo, NumericDisplayParameters, MismatchesOnly);

                int iWindowSetCount = 0, iWindowCount = 0, iMullCount = 0;
                foreach (AWindowset oWindowSet in WindowGroup.WindowSets) {
                    string sWindowSetGroupName = oWindowSet.GroupName;
                    // The group name is upper-cased so it fits the upper-cased part of the lookup
                    // keys built by the Process methods.
                    if (sWindowSetGroupName != null) { sWindowSetGroupName = sWindowSetGroupName.ToUpper(); }

                    iWindowSetCount++;
                    string sWindowSetDisplayText = oWindowSet.Name;
                    ProcessPreferenceDimensions(sWindowSetDisplayText + " - " + iWindowSetCount.ToString()
                        , oWindowSet.Dimensions, oProcessedPreferenceKeys
                        , DimensionPreferences, PreferencesInfo, NumericDisplayParameters, MismatchesOnly);

                    foreach (AWindow oWindow in oWindowSet.Windows) {
                        // The window count is never reset between window sets, so numbering runs
                        // across the whole group. After three windows in the first set, the first
                        // window of the second set is number 4.
                        iWindowCount++;
                        string sUnitText = oWindow.VisualIndicator;
                        if (string.IsNullOrEmpty(sUnitText)) {
                            sUnitText = string.Format(Resources.Strings.DefaultVisualIndicatorWindow, iWindowCount.ToString());
                        }
                        // The window set's display text is put before the unit text only when the
                        // set has a name.
                        if (!string.IsNullOrEmpty(oWindowSet.Name)) {
                            sUnitText = sWindowSetDisplayText + " " + sUnitText;
                        }

                        ProcessPreferenceWindow(oWindow, sWindowSetGroupName, sUnitText, oProcessedPreferenceKeys
                            , NonDimensionPreferences, PreferencesInfo, NumericDisplayParameters, MismatchesOnly);
                    }
                }

                // The mull count goes up for every mull window group, including groups skipped
                // because a DLL is missing, so fallback labels keep their position in the list.
                iMullCount = 0;
                foreach (AMullWindowGroup oMullWindowGroup in WindowGroup.mullWindowGroups) {
                    iMullCount++;
                    // Only mull groups with both a CommonDLL and a WrappingDLL are compared. Their
                    // questions come from the wrapping DLL, and their visual indicator and group
                    // name come from the common DLL.
                    if (oMullWindowGroup.CommonDLL != null && oMullWindowGroup.WrappingDLL != null) {
                        string sPreferenceUnitText = oMullWindowGroup.CommonDLL.GetVisualIndicator();
                        if (string.IsNullOrEmpty(sPreferenceUnitText)) {
                            sPreferenceUnitText = ConfiguratorConfig.MullGroupDisplayText + " " + iMullCount.ToString();
                        }

                        string sGroupName = oMullWindowGroup.CommonDLL.GroupName;
                        if (sGroupName != null) { sGroupName = sGroupName.ToUpper(); }

                        ProcessPreferenceQuestionGroups(sGroupName, sPreferenceUnitText,
                            oMullWindowGroup.WrappingDLL.QuestionGroups, oProcessedPreferenceKeys,
                            NonDimensionPreferences, PreferencesInfo, NumericDisplayParameters, MismatchesOnly);
                    }
                }

                // Any preference key that no unit matched gets a row with empty unit and answer
                // text, the saved answer, and the inapplicable message.
                if (ShowQuestionsThatDoNotApply) {
                    clsPreferences oPref;
                    foreach (string sKey in DimensionPreferences.Keys) {
                        if (!oProcessedPreferenceKeys.Contains(sKey)) {
                            oPref = DimensionPreferences[sKey];
                            // The preferred answer is shown as AnswerName when it is not empty,
                            // and as AnswerValue otherwise. The same rule is used in every row
                            // this code builds.
                            PreferencesInfo.Add(new PreferencesTabPieceOfInfo(string.Empty,
                                oPref.Name,
                                string.Empty,
                                (!string.IsNullOrEmpty(oPref.AnswerName) ? oPref.AnswerName : oPref.AnswerValue),
                                Resources.Strings.PreferenceIsInapplicableInTheConfiguration));
                        }
                    }
                    foreach (string sKey in NonDimensionPreferences.Keys) {
                        if (!oProcessedPreferenceKeys.Contains(sKey)) {
                            oPref = NonDimensionPreferences[sKey];
                            PreferencesInfo.Add(new PreferencesTabPieceOfInfo(string.Empty,
                                oPref.Name,
                                string.Empty,
                                (!string.IsNullOrEmpty(oPref.AnswerName) ? oPref.AnswerName : oPref.AnswerValue),
                                Resources.Strings.PreferenceIsInapplicableInTheConfiguration));
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Compares one window against the preferences, then recurses into its sub-units with the
        /// same group name. Grille type, grille pattern and glass are checked only when the window
        /// is not a sub-unit.
        /// </summary>
        public static void ProcessPreferenceWindow(AWindow Window, string GroupName, string Unit, HashSet<string> oProcessedPreferenceKeys,
                IDictionary<string, clsPreferences> NonDimensionPreferences,
                PreferencesTabPieceOfInfoList PreferencesInfo,
                NumericDisplayParameters NumericDisplayParameters, bool MismatchesOnly) {

            ProcessPreferenceQuestionGroups(GroupName, Unit, Window.QuestionGroups, oProcessedPreferenceKeys, NonDimensionPreferences, PreferencesInfo, NumericDisplayParameters, MismatchesOnly);

            if (!Window.IsSubUnit) {
                clsPreferences oPref;
                string sQuestion, sAnswerValue, sQuestionBackup, sLookupName;

                // With translation on, the key uses the translated grille-type name and is
                // upper-cased as a whole. Otherwise it is "GRILLE TYPE|" plus the group name,
                // which the caller has already upper-cased.
                if (QuotingPreferences.CheckForTranslation) {
                    sLookupName = (QuotingPreferences.TryGetTranslatedGrilleTypeOrPatternName(true) + "|" + GroupName).ToUpper();
                } else {
                    sLookupName = "GRILLE TYPE" + "|" + GroupName;
                }

                bool bMismatch;

                // Without a grille-type preference for this key, the grille-type row is skipped,
                // but the grille-app questions below are still compared.
                if (NonDimensionPreferences.TryGetValue(sLookupName, out oPref)) {
                    if (oProcessedPreferenceKeys != null && !oProcessedPreferenceKeys.Contains(sLookupName)) {
                        oProcessedPreferenceKeys.Add(sLookupName);
                    }
                    if (Window.GrilleQuestionGroup == null) {
                        sQuestion = Resources.Strings.GrilleType;
                    } else {
                        sQuestion = Window.GrilleQuestionGroup.GrilleTypeQuestion.DisplayName;
                    }
                    bMismatch = false;

                    // With no grille question group, the question counts as applicable and default
                    // labels are used. With a group, the group and its type question must both be
                    // visible.
                    if (Window.GrilleQuestionGroup == null || (Window.GrilleQuestionGroup.Visible && Window.GrilleQuestionGroup.GrilleTypeQuestion.Visible)) {
                        if (Window.Grilleapp != null) {
                            sAnswerValue = Window.Grilleapp.DisplayName;
                        } else if (Window.GrilleQuestionGroup != null) {
                            sAnswerValue = Window.GrilleQuestionGroup.GrilleTypeQuestion.NoneSelectedName;
                        } else {
                            sAnswerValue = "None";
                        }

                        AGrilleApp oFoundApp = null;
                        // A preferred grille app is found by a case-insensitive current-culture
                        // match of its display name against the preference's AnswerName or
                        // AnswerValue. The first match wins.
                        foreach (AGrilleApp app in Window.AllGrilleApps) {
                            if (app.DisplayName.Equals(oPref.AnswerName, StringComparison.CurrentCultureIgnoreCase) || app.DisplayName.Equals(oPref.AnswerValue, StringComparison.CurrentCultureIgnoreCase)) {
                                oFoundApp = app;
                                break;
                            }
                        }
                        // Result text: no such app for this window means never available. An
                        // exact, case-sensitive match with the current answer means no message. A
                        // visible app that differs is a mismatch, and a hidden one is not
                        // available.
                        if (oFoundApp == null) {
                            sQuestionBackup = Resources.Strings.AnswerNeverAvailableForThisUnit;
                        } else if (oFoundApp.DisplayName == sAnswerValue) {
                            sQuestionBackup = string.Empty;
                        } else if (oFoundApp.Visible) {
                            sQuestionBackup = Resources.Strings.AnswerDoesNotMatchPreference;
                            bMismatch = true;
                        } else {
                            sQuestionBackup = Resources.Strings.AnswerNotAvailableForThisConfiguration;
                        }
                    } else {
                        sAnswerValue = string.Empty;
                        sQuestionBackup = Resources.Strings.QuestionNotAvailableForThisConfiguration;
                    }
                    // With MismatchesOnly set, only rows flagged as mismatches are added, so "not
                    // available" and "never available" rows are left out.
                    if (bMismatch || !MismatchesOnly) {
                        PreferencesInfo.Add(new PreferencesTabPieceOfInfo(Unit,
                            sQuestion,
                            sAnswerValue,
                            (!string.IsNullOrEmpty(oPref.AnswerName) ? oPref.AnswerName : oPref.AnswerValue),
                            sQuestionBackup));
                    }
                }
                if (Window.Grilleapp != null) {
                    // Questions of the selected grille app are compared with the ShowInDEC check
                    // on.
                    ProcessPreferenceQuestions(GroupName, Unit, Window.Grilleapp.Questions, true, oProcessedPreferenceKeys, NonDimensionPreferences, PreferencesInfo, NumericDisplayParameters, MismatchesOnly);
                }

                // Builds the grille-pattern key the same way as the grille-type key, using the
                // pattern name or "GRILLE PATTERN".
                if (QuotingPreferences.CheckForTranslation) {
                    sLookupName = (QuotingPreferences.TryGetTranslatedGrilleTypeOrPatternName(false) + "|" + GroupName).ToUpper();
                } else {
                    sLookupName = "GRILLE PATTERN" + "|" + GroupName;
                }

                if (NonDimensionPreferences.TryGetValue(sLookupName, out oPref)) {
                    if (oProcessedPreferenceKeys != null && !oProcessedPreferenceKeys.Contains(sLookupName)) {
                        oProcessedPreferenceKeys.Add(sLookupName);
                    }
                    if (Window.GrilleQuestionGroup == null) {
                        sQuestion = Resources.Strings.GrillePattern;
                    } else {
                        sQuestion = Window.GrilleQuestionGroup.GrillePatternQuestion.DisplayName;
                    }
                    bMismatch = false;

                    // Same applicability rule as for grille type, but using the grille pattern
                    // question's visibility.
                    if (Window.GrilleQuestionGroup == null || (Window.GrilleQuestionGroup.Visible && Window.GrilleQuestionGroup.GrillePatternQuestion.Visible)) {
                        if (Window.Grillepattern != null) {
                            sAnswerValue = Window.Grillepattern.DisplayName;
                        } else if (Window.GrilleQuestionGroup != null) {
                            sAnswerValue = Window.GrilleQuestionGroup.GrillePatternQuestion.NoneSelectedName;
                        } else {
                            sAnswerValue = "None";
                        }

                        AGrillePattern oFoundPattern = null;
                        // A preferred pattern is found by the same case-insensitive match on
                        // AnswerName or AnswerValue, and the result text follows the same order as
                        // for grille type.
                        foreach (AGrillePattern pattern in Window.AllGrillePatterns) {
                            if (pattern.DisplayName.Equals(oPref.AnswerName, StringComparison.CurrentCultureIgnoreCase) || pattern.DisplayName.Equals(oPref.AnswerValue, StringComparison.CurrentCultureIgnoreCase)) {
                                oFoundPattern = pattern;
                                break;
                            }
                        }
                        if (oFoundPattern == null) {
                            sQuestionBackup = Resources.Strings.AnswerNeverAvailableForThisUnit;
                        } else if (oFoundPattern.DisplayName == sAnswerValue) {
                            sQuestionBackup = string.Empty;
                        } else if (oFoundPattern.Visible) {
                            sQuestionBackup = Resources.Strings.AnswerDoesNotMatchPreference;
                            bMismatch = true;
                        } else {
                            sQuestionBackup = Resources.Strings.AnswerNotAvailableForThisConfiguration;
                        }
                    } else {
                        sAnswerValue = string.Empty;
                        sQuestionBackup = Resources.Strings.QuestionNotAvailableForThisConfiguration;
                    }

                    if (bMismatch || !MismatchesOnly) {
                        PreferencesInfo.Add(new PreferencesTabPieceOfInfo(Unit,
                                sQuestion,
                                sAnswerValue,
                                (!string.IsNullOrEmpty(oPref.AnswerName) ? oPref.AnswerName : oPref.AnswerValue),
                                sQuestionBackup));
                    }
                }

                if (Window.Grillepattern != null) {
                    ProcessPreferenceQuestions(GroupName, Unit, Window.Grillepattern.Questions, true, oProcessedPreferenceKeys, NonDimensionPreferences, PreferencesInfo, NumericDisplayParameters, MismatchesOnly);
                }

                // Each glass's questions are compared with the ShowInDEC check on, using the same
                // unit text as the window.
                foreach (Glass oGlass in Window.glass) {
                    ProcessPreferenceQuestions(GroupName, Unit, oGlass.Questions, true, oProcessedPreferenceKeys, NonDimensionPreferences, PreferencesInfo, NumericDisplayParameters, MismatchesOnly);
                }
            }

            foreach (AWindow oSubUnit in Window.SubUnits) {
                string sSubUnitText = Unit;
                // A sub-unit's label is the parent's unit text followed by its own display name,
                // when it has one. For example "Bay 1" with a sub-unit named "Top" gives "Bay 1
                // Top".
                if (!string.IsNullOrEmpty(oSubUnit.SubUnitDisplayName)) {
                    sSubUnitText = Unit + " " + oSubUnit.SubUnitDisplayName;
                }
                ProcessPreferenceWindow(oSubUnit, GroupName, sSubUnitText, oProcessedPreferenceKeys, NonDimensionPreferences, PreferencesInfo, NumericDisplayParameters, MismatchesOnly);
            }
        }

        /// <summary>
        /// Compares each question whose key is found in the preferences and adds at most one row
        /// for it. Questions without a preference are ignored, and their keys are not recorded.
        /// </summary>
        public static void ProcessPreferenceQuestions(string GroupName, string Unit, QuestionList Questions, bool CheckShowInDECFlag, HashSet<string> oProcessedPreferenceKeys,
                IDictionary<string, clsPreferences> NonDimensionPreferences,
                PreferencesTabPieceOfInfoList PreferencesInfo,
                NumericDisplayParameters NumericDisplayParameters, bool MismatchesOnly) {

            clsPreferences oPref;
            string sQuestion, sAnswerValue, sQuestionBackup, sLookupName;

            bool bHaveDirtyComboBox = false;
            foreach (Question oQuestion in Questions) {
                sQuestion = oQuestion.DisplayName;
                // The key is the trimmed, upper-cased display name plus "|" and the group name.
                // For example " Color " in group "MAIN" gives "COLOR|MAIN".
                sLookupName = sQuestion.Trim().ToUpper() + "|" + GroupName;
                if (NonDimensionPreferences.TryGetValue(sLookupName, out oPref)) {
                    if (oProcessedPreferenceKeys != null && !oProcessedPreferenceKeys.Contains(sLookupName)) {
                        oProcessedPreferenceKeys.Add(sLookupName);
                    }
                    // A question applies when it is visible or its common-logic value is
                    // VisibilityHide. When the caller asks for it, ShowInDEC must also be set.
                    bool bQuestionApplies = oQuestion.Visible || oQuestion.CommonLogicValue == CommonLogicValues.VisibilityHide;
                    if (CheckShowInDECFlag) {
                        bQuestionApplies = bQuestionApplies && oQuestion.ShowInDEC;
                    }

                    bool bMismatch = false;
                    if (bQuestionApplies) {
                        // The answer text is built from the question's current state, with
                        // NumericDisplayParameters setting how numbers are shown.
                        sAnswerValue = GetQuestionAnswerString(oQuestion, null, false, ref bHaveDirtyComboBox, NumericDisplayParameters);
                        Answer oMatchedAnswer;
                        string oMatchedGrilleApp;
                        float fMatchedNumericValue;
                        // If the question cannot map the preference to any answer, the row says
                        // the answer is never available for this unit.
                        if (oQuestion.GetPreferredAnswerValue(oPref.AnswerName, oPref.AnswerValue, out oMatchedAnswer, out oMatchedGrilleApp, out fMatchedNumericValue)) {
                            if (oMatchedAnswer != null && !oMatchedAnswer.Visible) {
                                sQuestionBackup = Resources.Strings.AnswerNotAvailableForThisConfiguration;
                            } else {
                                // MatchesPreference has three results: true gives no message,
                                // false marks a mismatch, and null marks the question as invalid.
                                bool? bMatchesPreference = oQuestion.MatchesPreference(oMatchedAnswer, oMatchedGrilleApp, fMatchedNumericValue);
                                if (bMatchesPreference.HasValue) {
                                    if (bMatchesPreference.Value) {
                                        sQuestionBackup = string.Empty;
                                    } else {
                                        sQuestionBackup = Resources.Strings.AnswerDoesNotMatchPreference;
                                        bMismatch = true;
                                    }
                                } else {
                                    sQuestionBackup = Resources.Strings.InvalidQuestion;
                                }
                            }
                        } else {
                            sQuestionBackup = Resources.Strings.AnswerNeverAvailableForThisUnit;
                        }
                    } else {
                        sAnswerValue = string.Empty;
                        sQuestionBackup = Resources.Strings.QuestionNotAvailableForThisConfiguration;
                    }

                    if (bMismatch || !MismatchesOnly) {
                        PreferencesInfo.Add(new PreferencesTabPieceOfInfo(Unit,
                            sQuestion,
                            sAnswerValue,
                            (!string.IsNullOrEmpty(oPref.AnswerName) ? oPref.AnswerName : oPref.AnswerValue),
                            sQuestionBackup));
                    }
                }
            }
        }

        /// <summary>
        /// Compares every question group's questions without the ShowInDEC check. It is used for
        /// window question groups and for mull-group wrapping questions.
        /// </summary>
        public static void ProcessPreferenceQuestionGroups(string GroupName, string Unit, QuestionGroupList QuestionGroups, HashSet<string> oProcessedPreferenceKeys,
                IDictionary<string, clsPreferences> NonDimensionPreferences,
                PreferencesTabPieceOfInfoList PreferencesInfo,
                NumericDisplayParameters NumericDisplayParameters, bool MismatchesOnly) {
            foreach (QuestionGroup oQuestionGroup in QuestionGroups) {
                ProcessPreferenceQuestions(GroupName, Unit, oQuestionGroup.Questions, false, oProcessedPreferenceKeys, NonDimensionPreferences, PreferencesInfo, NumericDisplayParameters, MismatchesOnly);
            }
        }
        /// <summary>
        /// Like ProcessPreferenceQuestions, but for dimensions. The key is the trimmed, upper-cased
        /// display name with no group part, and only visible dimensions are compared.
        /// </summary>
        public static void ProcessPreferenceDimensions(string Unit, DimensionList Dimensions, HashSet<string> oProcessedPreferenceKeys,
                IDictionary<string, clsPreferences> DimensionPreferences,
                PreferencesTabPieceOfInfoList PreferencesInfo,
                NumericDisplayParameters NumericDisplayParameters, bool MismatchesOnly) {

            clsPreferences oPref;
            string sQuestion, sAnswerValue, sQuestionBackup, sLookupName;
            bool? bMatchesPreference;
            bool bHaveDirtyComboBox = false;
            foreach (Dimension oDimension in Dimensions) {
                sQuestion = oDimension.DisplayName;
                sLookupName = sQuestion.Trim().ToUpper();
                if (DimensionPreferences.TryGetValue(sLookupName, out oPref)) {
                    if (oProcessedPreferenceKeys != null && !oProcessedPreferenceKeys.Contains(sLookupName)) {
                        oProcessedPreferenceKeys.Add(sLookupName);
                    }
                    bool bMismatch = false;
                    // Unlike questions, a dimension with a VisibilityHide value is not treated as
                    // applicable. A hidden dimension always gets the "question not available"
                    // text.
                    if (oDimension.Visible) {
                        sAnswerValue = GetDimensionAnswerString(oDimension, null, false, ref bHaveDirtyComboBox, NumericDisplayParameters);
                        Answer oMatchedAnswer;
                        string oMatchedGrilleApp;
                        float fMatchedNumericValue;
                        if (oDimension.GetPreferredAnswerValue(oPref.AnswerName, oPref.AnswerValue, out oMatchedAnswer, out oMatchedGrilleApp, out fMatchedNumericValue)) {
                            if (oMatchedAnswer != null && !oMatchedAnswer.Visible) {
                                sQuestionBackup = Resources.Strings.AnswerNotAvailableForThisConfiguration;
                            } else {
                                bMatchesPreference = oDimension.MatchesPreference(oMatchedAnswer, oMatchedGrilleApp, fMatchedNumericValue);
                                if (bMatchesPreference.HasValue) {
                                    if (bMatchesPreference.Value) {
                                        sQuestionBackup = string.Empty;
                                    } else {
                                        sQuestionBackup = Resources.Strings.AnswerDoesNotMatchPreference;
                                        bMismatch = true;
                                    }
                                } else {
                                    sQuestionBackup = Resources.Strings.InvalidQuestion;
                                }
                            }
                        } else {
                            sQuestionBackup = Resources.Strings.AnswerNeverAvailableForThisUnit;
                        }
                    } else {
                        sAnswerValue = string.Empty;
                        sQuestionBackup = Resources.Strings.QuestionNotAvailableForThisConfiguration;
                    }

                    if (bMismatch || !MismatchesOnly) {
                        PreferencesInfo.Add(new PreferencesTabPieceOfInfo(Unit,
                            sQuestion,
                            sAnswerValue,
                            (!string.IsNullOrEmpty(oPref.AnswerName) ? oPref.AnswerName : oPref.AnswerValue),
                            sQuestionBackup));
                    }
                }
            }
        }

        /// <summary>
        /// True as soon as any window in the list has a visible apply-image question. False for an
        /// empty list.
        /// </summary>
        public static bool ShowApplyImage(WindowList windows) {
            bool ret = false;
            foreach (AWindow window in windows) {
                if (window.ApplyImageQuestionVisible) {
                    ret = true;
                    break;
                }
            }
            return ret;
        }

        /// <summary>
        /// Returns the shared applied-image path of the windows whose apply-image question is
        /// visible. For paths "a", "a", "b" it returns mixedAnswerLabel, and if no window qualifies
        /// it returns an empty string.
        /// </summary>
        public static string GetAppliedImagePath(WindowList windows, string mixedAnswerLabel) {
            bool didone = false;
            string ret = string.Empty;
            foreach (AWindow window in windows) {
                if (window.ApplyImageQuestionVisible) {
                    if (!didone) {
                        ret = window.AppliedImagePath;
                        didone = true;
                    } else if (window.AppliedImagePath != ret) {
                        ret = mixedAnswerLabel;
                        break;
                    }
                }
            }
            return ret;
        }

        /// <summary>
        /// Returns an empty list when window is null. Otherwise it returns the sub-units that
        /// EnumerateThroughSubUnits yields with false for its flag.
        /// </summary>
        public static WindowList GetSubunitsForCommon(AWindow window) {
            WindowList ret = new WindowList();
            if (window != null) {
                foreach (AWindow subunit in EnumerateThroughSubUnits(window.SubUnits, false)) {
                    ret.Add(subunit);
                }
            }
            return ret;
        }
        /// <summary>
        /// Reads window.SubUnits straight away, so window must not be null.
        /// </summary>
        public static List<Guid> GetSubUnitIDs(AWindow window) {
            List<Guid> ret = new List<Guid>();
            foreach (AWindow subunit in EnumerateThroughSubUnits(window.SubUnits, false)) {
                ret.Add(subunit.ID);
            }
            return ret;
        }

        /// <summary>
        /// The flat list starts with the source window itself, followed by the sub-units that
        /// EnumerateThroughSubUnits yields with true for its flag.
        /// </summary>
        public static WindowList GetFlatWindowList(AWindow SourceWindow) {
            WindowList ret = new WindowList();
            ret.Add(SourceWindow);
            foreach (AWindow subunit in EnumerateThroughSubUnits(SourceWindow.SubUnits, true)) {
                ret.Add(subunit);
            }
            return ret;
        }

        /// <summary>
        /// Applies the image file name to each window in the flat list whose apply-image question
        /// is visible. Windows with a hidden question are left unchanged.
        /// </summary>
        public static void SetAppliedImage(AWindow window, string imageFileName) {
            var allSubunitWindows = GetFlatWindowList(window);
            WindowList allWindowsToApply = new WindowList();
            // The flat list from GetFlatWindowList also begins with window, so window is checked
            // here and again in the loop below.
            if (window.ApplyImageQuestionVisible) {
                allWindowsToApply.Add(window);
            }
            foreach (AWindow subUnitWindow in allSubunitWindows) {
                if (subUnitWindow.ApplyImageQuestionVisible) {
                    allWindowsToApply.Add(subUnitWindow);
                }
            }
            foreach (AWindow windowToApply in allWindowsToApply) {
                windowToApply.SetAppliedImage(imageFileName);
            }
        }

        /// <summary>
        /// Clears the applied image on the same set of windows that SetAppliedImage would change:
        /// those in the flat list whose apply-image question is visible.
        /// </summary>
        public static void ResetAppliedImage(AWindow window) {
            var allSubunitWindows = GetFlatWindowList(window);
            WindowList allWindowsToApply = new WindowList();
            if (window.ApplyImageQuestionVisible) {
                allWindowsToApply.Add(window);
            }
            foreach (AWindow subUnitWindow in allSubunitWindows) {
                if (subUnitWindow.ApplyImageQuestionVisible) {
                    allWindowsToApply.Add(subUnitWindow);
                }
            }
            foreach (AWindow windowToApply in allWindowsToApply) {
                windowToApply.ResetAppliedImage();
            }
        }
    }
}
