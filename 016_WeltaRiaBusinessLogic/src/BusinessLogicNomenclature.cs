using System;
using System.Collections.Generic;
using System.Linq;
using WeltaRia.Data;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia.CommonQAManagement;

namespace WeltaRia.BusinessLogic
{
    /// <summary>
    /// Nomenclature: a brand-neutral product description (the nomenclature, or assessment, window
    /// group) whose answers map, through the brand's nomenclature mapping rules, onto the questions of
    /// a brand's products. This class finds the rules for the answers given, applies them to a
    /// configured window group, searches the brands for matching products, and compares a
    /// configuration with its assessment.
    /// </summary>
    public static partial class BusinessLogicNomenclature
    {
        #region Questions and answers of a window group

        /// <summary>Every window (sub-units included) of the group with each of its question groups and questions.</summary>
        private static IEnumerable<Tuple<AWindow, QuestionGroup, Question>> EnumerateWindowQuestions(AWindowGroup windowGroup)
        {
            foreach (AWindow window in AllWindowsAndSubunits(windowGroup))
            {
                if (window.QuestionGroups == null) continue;
                foreach (QuestionGroup group in window.QuestionGroups)
                {
                    foreach (Question question in group.Questions)
                    {
                        yield return Tuple.Create(window, group, question);
                    }
                }
            }
        }

        private static WindowList AllWindowsAndSubunits(AWindowGroup windowGroup)
        {
            WindowList windows = new WindowList();
            foreach (AWindowset windowset in windowGroup.WindowSets)
            {
                windows.AddRange(AllWindowsAndSubunits(windowset));
            }
            return windows;
        }

        private static WindowList AllWindowsAndSubunits(AWindowset windowset)
        {
            WindowList windows = new WindowList(windowset.Windows);
            for (int i = 0; i < windows.Count; i++)
            {
                windows.AddRange(windows[i].SubUnits);
            }
            return windows;
        }

        /// <summary>The question and its current answer as a nomenclature question/answer pair.</summary>
        public static QAPair CreateQAPairFromQuestion(QuestionGroup questionGroup, Question question)
        {
            Answer answer = question.CurrentAnswer;
            QAPair pair = new QAPair(question.QuestionID, answer == null ? Guid.Empty : answer.ID);
            if (questionGroup != null)
            {
                pair.GroupID = questionGroup.ID;
                pair.GroupBackendName = questionGroup.BackendName;
                pair.GroupOrder = questionGroup.GroupOrder;
            }
            pair.QuestionBackendName = question.BackendName;
            pair.AnswerBackendName = answer == null ? null : answer.BackendName;
            pair.QuestionOrder = question.QuestionOrder;
            pair.QuestionLevel = QAPairQuestionLevel.Window;
            return pair;
        }

        /// <summary>The answered questions of the nomenclature window group as pairs, once per question.</summary>
        private static QAPairList GetAnsweredPairs(AWindowGroup nomenclatureWindowGroup)
        {
            QAPairList pairs = new QAPairList();
            foreach (var item in EnumerateWindowQuestions(nomenclatureWindowGroup))
            {
                Question question = item.Item3;
                if (question.CurrentAnswer != null && !question.IsNotAnswered(true) && !pairs.ContainsQuestionID(question.QuestionID))
                {
                    pairs.Add(CreateQAPairFromQuestion(item.Item2, question));
                }
            }
            return pairs;
        }

        /// <summary>
        /// The questions of the group the library puts in the given nomenclature question class
        /// (all questions for NomenclatureQuestionClass.All or None).
        /// </summary>
        private static List<Tuple<QuestionGroup, Question>> ClassifyQuestions(AWindowGroup windowGroup, NomenclatureRoles role, NomenclatureQuestionClass questionClass)
        {
            List<Tuple<QuestionGroup, Question>> questions = new List<Tuple<QuestionGroup, Question>>();
            foreach (var item in EnumerateWindowQuestions(windowGroup))
            {
                questions.Add(Tuple.Create(item.Item2, item.Item3));
            }
            if (questionClass == NomenclatureQuestionClass.All || questionClass == NomenclatureQuestionClass.None || windowGroup.LibraryObject == null)
            {
                return questions;
            }
            ClassifyNomenclatureQuestionsParams param = new ClassifyNomenclatureQuestionsParams(windowGroup, role, questionClass, questions, true);
            windowGroup.LibraryObject.ClassifyNomenclatureQuestions(param);
            return param.MatchingQuestions;
        }

        private static bool IsQuestionOfClass(Question question, AWindowGroup windowGroup, NomenclatureQuestionClass questionClass)
        {
            if (question == null) return false;
            foreach (var item in ClassifyQuestions(windowGroup, NomenclatureRoles.None, questionClass))
            {
                if (item.Item2 == question) return true;
            }
            return false;
        }

        /// <summary>The answered questions of the nomenclature window group that the library puts in the given class, as pairs.</summary>
        public static QAPairList GetNomenclatureAnswers(AWindowGroup nomenclatureWindowGroup, NomenclatureRoles role, NomenclatureQuestionClass questionClass)
        {
            HashSet<Guid> classQuestionIDs = new HashSet<Guid>(ClassifyQuestions(nomenclatureWindowGroup, role, questionClass).Select(x => x.Item2.QuestionID));
            QAPairList answers = new QAPairList();
            foreach (QAPair pair in GetAnsweredPairs(nomenclatureWindowGroup))
            {
                if (classQuestionIDs.Contains(pair.QuestionID))
                {
                    answers.Add(pair);
                }
            }
            return answers;
        }

        /// <summary>Clears every answered, unlocked question of the nomenclature window group; true when one was cleared.</summary>
        public static bool ClearNomenclatureAnswers(AWindowGroup nomenclatureWindowGroup)
        {
            bool changed = false;
            if (nomenclatureWindowGroup == null) return false;
            foreach (var item in EnumerateWindowQuestions(nomenclatureWindowGroup))
            {
                Question question = item.Item3;
                if (!question.Locked && question.CurrentAnswer != null)
                {
                    question.ClearAnswer();
                    changed = true;
                }
            }
            return changed;
        }

        public static bool AssessmentQuestionIsProductSelection(Question question, AWindowGroup assessmentWindowGroup)
        {
            return IsQuestionOfClass(question, assessmentWindowGroup, NomenclatureQuestionClass.ProductSelectionRequired | NomenclatureQuestionClass.ProductSelectionOptional);
        }

        public static bool AssessmentQuestionIsApplied(Question question, AWindowGroup assessmentWindowGroup)
        {
            return IsQuestionOfClass(question, assessmentWindowGroup, NomenclatureQuestionClass.QuestionsToApply);
        }

        /// <summary>
        /// Turns the product selection section into the nomenclature questions: the brand filter
        /// question (every product selection brand that is not a nomenclature brand, with the
        /// filter's brand as its answer, none for all brands) and then the nomenclature group's own
        /// question sections.
        /// </summary>
        public static void ChangeProductSelectionToNomenclature(QuestionSectionInformation productSelectionSection, AWindowGroup nomenclatureWindowGroup,
            NumericDisplayParameters numericDisplayParameters, Dictionary<Guid, Dictionary<Guid, Guid>> windowSetDimensionCache, MultiBrandDataAccess allDataAccess,
            AnswerTag brandIDFilterAnswer)
        {
            productSelectionSection.SubQuestions = new List<QuestionInformation>();
            productSelectionSection.SubSections = new List<QuestionSectionInformation>();

            QuestionInformation brandFilter = new QuestionInformation();
            brandFilter.QuestionClass = QuestionClass.NonemclatureBrandFilter;
            brandFilter.QuestionText = Resources.Strings.Brand;
            brandFilter.BrandID = nomenclatureWindowGroup.DataAccess.CurrentBrandID;
            brandFilter.StopType = StopTypeEnum.Continue;
            brandFilter.NomenclatureAnswerBrandIDs.AddRange(allDataAccess.ProductSelectionBrands.Where(x => !x.IsNomenclatureBrand).Select(x => x.CurrentBrandID));
            brandFilter.AnswerBrandID = brandIDFilterAnswer == null ? null : brandIDFilterAnswer.BrandID;
            brandFilter.AnswerText = brandIDFilterAnswer == null ? string.Empty : brandIDFilterAnswer.AnswerText;
            productSelectionSection.AddSubQuestion(brandFilter);

            foreach (QuestionSectionInformation section in BusinessLogicQandA.GetQuestionSectionsForWindowGroup(nomenclatureWindowGroup, numericDisplayParameters, false, false,
                new Dictionary<int, Guid>(), new Dictionary<Guid, Dictionary<int, Guid>>(), windowSetDimensionCache, new List<Guid>(), new Dictionary<int, Guid>(),
                new Dictionary<int, Guid>(), new Dictionary<Guid, Dictionary<Guid, Guid>>(), new Dictionary<Guid, Dictionary<Guid, Guid>>()))
            {
                productSelectionSection.AddSubSection(section);
            }
        }

        #endregion

        #region Versions and mapping rules

        /// <summary>
        /// The ID of the brand's nomenclature version for the nomenclature product (windowset) the
        /// window group describes; 0 when the brand maps none, or none for the role asked.
        /// </summary>
        private static int GetVersionID(IAppDataAccess dataAccess, AWindowGroup nomenclatureWindowGroup, NomenclatureRoles role)
        {
            if (dataAccess == null || nomenclatureWindowGroup == null || nomenclatureWindowGroup.WindowSets.Count == 0)
            {
                return 0;
            }
            NomenclatureVersion version = dataAccess.GetEffectiveNomenclatureVersion(nomenclatureWindowGroup.WindowSets[0].WSID);
            if (version == null || (role != NomenclatureRoles.None && version.Role != role))
            {
                return 0;
            }
            return dataAccess.GetNomenclatureVersionID(version);
        }

        /// <summary>
        /// For each answered nomenclature question of the class asked (only the given pairs when
        /// onlyThesePairs is set), the brand's mapping rules for its answer; null when the brand has
        /// no nomenclature version for the group.
        /// </summary>
        public static Dictionary<QAPair, NomenclatureMappingRuleList> GetSelectedAnswersToMappingRules(AWindowGroup nomenclatureWindowGroup, IAppDataAccess dataAccess,
            QAPairList onlyThesePairs, NomenclatureRoles role, NomenclatureQuestionClass questionClass)
        {
            int versionID = GetVersionID(dataAccess, nomenclatureWindowGroup, role);
            if (versionID <= 0)
            {
                return null;
            }
            Dictionary<QAPair, NomenclatureMappingRuleList> allRules = dataAccess.GetAllNomenclatureMappingRulesPerNomenclatureAnswer(versionID);
            Dictionary<QAPair, NomenclatureMappingRuleList> selected = new Dictionary<QAPair, NomenclatureMappingRuleList>();
            if (allRules == null)
            {
                return selected;
            }

            HashSet<Guid> classQuestionIDs = new HashSet<Guid>(ClassifyQuestions(nomenclatureWindowGroup, role, questionClass).Select(x => x.Item2.QuestionID));
            foreach (QAPair pair in onlyThesePairs ?? GetAnsweredPairs(nomenclatureWindowGroup))
            {
                NomenclatureMappingRuleList rules;
                if (classQuestionIDs.Contains(pair.QuestionID) && !selected.ContainsKey(pair) && allRules.TryGetValue(pair, out rules))
                {
                    selected.Add(pair, rules);
                }
            }
            return selected;
        }

        /// <summary>
        /// The nomenclature version and nomenclature product (windowset ID) that a configuration maps
        /// back to, for the assessment's product; both 0 when there is none.
        /// </summary>
        public static void GetNomenclatureVersionAndWSIDForReverseMapping(AWindowGroup configuration, AWindowGroup assessment, int windowsetIndex, NomenclatureRoles role,
            out int nomenclatureVersion, out int nomenclatureWSID)
        {
            nomenclatureVersion = 0;
            nomenclatureWSID = 0;
            if (configuration == null || assessment == null || assessment.WindowSets.Count == 0 || configuration.WindowSets.Count <= windowsetIndex)
            {
                return;
            }
            IAppDataAccess dataAccess = configuration.DataAccess as IAppDataAccess;
            if (dataAccess == null) return;
            NomenclatureVersion version = dataAccess.GetEffectiveNomenclatureVersion(assessment.WindowSets[0].WSID);
            if (version == null || (role != NomenclatureRoles.None && version.Role != role))
            {
                return;
            }
            if (!dataAccess.DoesNomenclatureVersionsToWindowSetsContainWSID(dataAccess.GetNomenclatureVersionID(version), configuration.WindowSets[windowsetIndex].WSID))
            {
                return;
            }
            nomenclatureVersion = dataAccess.GetNomenclatureVersionID(version);
            nomenclatureWSID = version.WindowSetID;
        }

        #endregion

        #region Applying nomenclature to a configuration

        /// <summary>
        /// Applies the nomenclature group's answers to the configured group through the mapping
        /// rules of its brand: each mapped window answer is set on every window (or sub-unit) of a
        /// windowset the rule covers that asks that question, unless the question is locked (or,
        /// with onlyUnansweredQuestions, already answered). Layout answers a windowset does not have
        /// are listed in updateLayoutQuestions; with applyDimensions the nomenclature dimensions are
        /// copied onto dimensions of the same kind (also when the answers applied are imported ones:
        /// typed text or dimensions). Only the windowset at windowsetIndex is changed when one is
        /// given. Answers no rule could apply come back in failedAnswers (with
        /// failAnswersWithoutRules, also those no rule maps for the configured windowsets),
        /// dimensions that could not be set in failedDimensions.
        /// </summary>
        public static void ApplyNomenclature(AWindowGroup nomenclatureWindowGroup, AWindowGroup configuredWindowGroup, bool onlyUnansweredQuestions,
            out QAPairList failedAnswers, out DimensionList failedDimensions, out LimitationList limitations, ref UpdateLayoutQuestionList updateLayoutQuestions,
            bool applyDimensions, Dictionary<QAPair, NomenclatureMappingRuleList> selectedAnswersToRules = null, IAppDataAccess dataAccess = null,
            NomenclatureRoles role = NomenclatureRoles.None, QAPairList onlyThesePairs = null, bool hasImportedAnswers = false, int? windowsetIndex = null,
            bool failAnswersWithoutRules = false)
        {
            failedAnswers = new QAPairList();
            List<AWindowset> windowsets = windowsetIndex == null ? configuredWindowGroup.WindowSets.Cast<AWindowset>().ToList()
                : new List<AWindowset> { configuredWindowGroup.WindowSets[windowsetIndex.Value] };
            failedDimensions = new DimensionList();
            limitations = new LimitationList();

            if (selectedAnswersToRules == null)
            {
                selectedAnswersToRules = GetSelectedAnswersToMappingRules(nomenclatureWindowGroup, dataAccess ?? configuredWindowGroup.DataAccess as IAppDataAccess,
                    onlyThesePairs, role, NomenclatureQuestionClass.QuestionsToApply);
            }

            if (selectedAnswersToRules != null)
            {
                Applicator applicator = new Applicator(configuredWindowGroup);
                foreach (KeyValuePair<QAPair, NomenclatureMappingRuleList> pair in selectedAnswersToRules)
                {
                    bool applied = false;
                    bool anyRule = false;
                    foreach (AWindowset windowset in windowsets)
                    {
                        WindowList windows = AllWindowsAndSubunits(windowset);
                        foreach (NomenclatureMappingRule rule in pair.Value.GetRulesForWindowSet(windowset.WSID, windowset.SeriesID))
                        {
                            if (!rule.HasAnyMappedAnswers()) continue;
                            anyRule = true;
                            applied |= ApplyWindowAnswers(rule, windows, applicator, onlyUnansweredQuestions);
                            applied |= CollectLayoutAnswers(rule, windowset, ref updateLayoutQuestions);
                        }
                    }
                    if ((anyRule || failAnswersWithoutRules) && !applied)
                    {
                        failedAnswers.Add(pair.Key);
                    }
                }
            }

            if ((applyDimensions || hasImportedAnswers) && nomenclatureWindowGroup.WindowSets.Count > 0)
            {
                foreach (Dimension source in nomenclatureWindowGroup.WindowSets[0].Dimensions)
                {
                    if (source.Value <= 0) continue;
                    bool set = false;
                    foreach (AWindowset windowset in windowsets)
                    {
                        Dimension target = windowset.Dimensions.FindByType(source.MeasurementKind);
                        if (target != null && !target.Locked)
                        {
                            windowset.TrackDimensionChange(target, source.Value, AnsweredBy.Application);
                            set = true;
                        }
                    }
                    if (!set)
                    {
                        failedDimensions.Add(source);
                    }
                }
            }
        }

        private static bool ApplyWindowAnswers(NomenclatureMappingRule rule, WindowList windows, Applicator applicator, bool onlyUnansweredQuestions)
        {
            bool applied = false;
            if (rule.WindowAnswers == null) return false;
            foreach (QAPair windowAnswer in rule.WindowAnswers)
            {
                foreach (AWindow window in windows)
                {
                    QuestionGroup group;
                    Question question;
                    Answer answer;
                    if (window.QuestionGroups == null || !windowAnswer.FindInList(window.QuestionGroups, out group, out question, out answer) || answer == null)
                    {
                        continue;
                    }
                    if (question.Locked || (onlyUnansweredQuestions && !question.IsNotAnswered(true)))
                    {
                        continue;
                    }
                    if (question.CurrentAnswer != null && question.CurrentAnswer.ID == answer.ID)
                    {
                        applied = true;
                        continue;
                    }
                    applied |= applicator.ApplyQuestionToWindow(group, question, answer.ID, window, AnsweredBy.Application);
                }
            }
            return applied;
        }

        private static bool CollectLayoutAnswers(NomenclatureMappingRule rule, AWindowset windowset, ref UpdateLayoutQuestionList updateLayoutQuestions)
        {
            if (rule.LayoutAnswers == null || rule.LayoutAnswers.Count == 0 || rule.MatchesLayoutQuestions(windowset))
            {
                return rule.LayoutAnswers != null && rule.LayoutAnswers.Count > 0;
            }
            foreach (QAPair layoutAnswer in rule.LayoutAnswers)
            {
                foreach (Question question in windowset.LayoutQuestions)
                {
                    if (question.QuestionID != layoutAnswer.QuestionID && question.BackendName != layoutAnswer.QuestionBackendName) continue;
                    foreach (Answer answer in question.Answers)
                    {
                        if (answer.ID == layoutAnswer.AnswerID || answer.BackendName == layoutAnswer.AnswerBackendName)
                        {
                            if (updateLayoutQuestions == null) updateLayoutQuestions = new UpdateLayoutQuestionList();
                            updateLayoutQuestions.Add(new UpdateLayoutQuestion(question, answer));
                            break;
                        }
                    }
                }
            }
            return true;
        }

        /// <summary>
        /// True when some windowset of the configuration has a rule, for the assessment's answers,
        /// with layout answers the windowset's layout does not match.
        /// </summary>
        public static bool HasLayoutQuestionMismatches(AWindowGroup configuredWindowGroup, AWindowGroup assessmentWindowGroup)
        {
            Dictionary<QAPair, NomenclatureMappingRuleList> selected = GetSelectedAnswersToMappingRules(assessmentWindowGroup, configuredWindowGroup.DataAccess as IAppDataAccess,
                null, NomenclatureRoles.None, NomenclatureQuestionClass.All);
            if (selected == null) return false;
            foreach (AWindowset windowset in configuredWindowGroup.WindowSets)
            {
                foreach (NomenclatureMappingRuleList rules in selected.Values)
                {
                    foreach (NomenclatureMappingRule rule in rules.GetRulesForWindowSet(windowset.WSID, windowset.SeriesID))
                    {
                        if (rule.HasMappedAnswers(QAPairQuestionLevel.Layout) && !rule.MatchesLayoutQuestions(windowset))
                        {
                            return true;
                        }
                    }
                }
            }
            return false;
        }

        #endregion

        #region Comparing a configuration with its assessment

        /// <summary>True when the rule's window answers are the current answers on the windows.</summary>
        private static bool RuleHolds(NomenclatureMappingRule rule, WindowList windows)
        {
            if (rule.WindowAnswers == null || rule.WindowAnswers.Count == 0) return false;
            foreach (QAPair windowAnswer in rule.WindowAnswers)
            {
                bool holds = false;
                foreach (AWindow window in windows)
                {
                    QuestionGroup group;
                    Question question;
                    Answer answer;
                    if (window.QuestionGroups != null && windowAnswer.FindInList(window.QuestionGroups, out group, out question, out answer) &&
                        answer != null && question.CurrentAnswer != null && question.CurrentAnswer.ID == answer.ID)
                    {
                        holds = true;
                        break;
                    }
                }
                if (!holds) return false;
            }
            return true;
        }

        /// <summary>
        /// The assessment questions whose answers the configuration does not carry: those with
        /// window-answer rules for the configured windowsets of which none holds on its windows.
        /// </summary>
        public static AssessmentMismatchQuestionList DetermineAssessmentQAndAMismatches(AWindowGroup configuration, AWindowGroup assessment)
        {
            AssessmentMismatchQuestionList mismatches = new AssessmentMismatchQuestionList();
            if (configuration == null || assessment == null) return mismatches;
            Dictionary<QAPair, NomenclatureMappingRuleList> selected = GetSelectedAnswersToMappingRules(assessment, configuration.DataAccess as IAppDataAccess,
                null, NomenclatureRoles.None, NomenclatureQuestionClass.QuestionsToApply);
            if (selected == null) return mismatches;

            foreach (KeyValuePair<QAPair, NomenclatureMappingRuleList> pair in selected)
            {
                bool anyRule = false;
                bool holds = false;
                foreach (AWindowset windowset in configuration.WindowSets)
                {
                    WindowList windows = AllWindowsAndSubunits(windowset);
                    foreach (NomenclatureMappingRule rule in pair.Value.GetRulesForWindowSet(windowset.WSID, windowset.SeriesID))
                    {
                        if (!rule.HasMappedAnswers(QAPairQuestionLevel.Window)) continue;
                        anyRule = true;
                        holds |= RuleHolds(rule, windows);
                    }
                }
                if (anyRule && !holds)
                {
                    mismatches.Add(new AssessmentMismatchQuestion(AssessmentMismatchQuestion.AssessmentMismatchTypes.Question, pair.Key.QuestionID, pair.Key.QuestionBackendName));
                }
            }
            return mismatches;
        }

        /// <summary>
        /// The assessment's mismatches with the configuration (only its windowset at ownerIndex when
        /// given): the assessment's questions (with their groups) whose answers the configuration does
        /// not carry, the assessment's dimensions no configured windowset has at the same size, and
        /// whether the configuration has no windowset or one the assessment's product does not map to.
        /// </summary>
        public static void DetermineAssessmentQAndAMismatches(AWindowGroup WindowGroup, AWindowGroup AssessmentWindowGroup,
            out List<Tuple<QuestionGroup, Question>> Mismatches, out List<Dimension> DimensionMismatches,
            out AssessmentWindowSetMismatchType WindowSetMismatchType, int? OwnerIndex)
        {
            Mismatches = new List<Tuple<QuestionGroup, Question>>();
            DimensionMismatches = new List<Dimension>();
            WindowSetMismatchType = AssessmentWindowSetMismatchType.None;
            if (WindowGroup == null || AssessmentWindowGroup == null) return;

            List<AWindowset> windowsets = new List<AWindowset>();
            for (int i = 0; i < WindowGroup.WindowSets.Count; i++)
            {
                if (OwnerIndex == null || OwnerIndex.Value == i) windowsets.Add(WindowGroup.WindowSets[i]);
            }
            if (windowsets.Count == 0)
            {
                WindowSetMismatchType = AssessmentWindowSetMismatchType.NoWindowSet;
                return;
            }
            int nomenclatureVersion, nomenclatureWSID;
            GetNomenclatureVersionAndWSIDForReverseMapping(WindowGroup, AssessmentWindowGroup, WindowGroup.WindowSets.IndexOf(windowsets[0]), NomenclatureRoles.None,
                out nomenclatureVersion, out nomenclatureWSID);
            if (nomenclatureVersion == 0)
            {
                WindowSetMismatchType = AssessmentWindowSetMismatchType.DifferentWindowSet;
            }

            Dictionary<QAPair, NomenclatureMappingRuleList> selected = GetSelectedAnswersToMappingRules(AssessmentWindowGroup, WindowGroup.DataAccess as IAppDataAccess,
                null, NomenclatureRoles.None, NomenclatureQuestionClass.QuestionsToApply);
            if (selected != null)
            {
                foreach (KeyValuePair<QAPair, NomenclatureMappingRuleList> pair in selected)
                {
                    bool anyRule = false;
                    bool holds = false;
                    foreach (AWindowset windowset in windowsets)
                    {
                        WindowList windows = AllWindowsAndSubunits(windowset);
                        foreach (NomenclatureMappingRule rule in pair.Value.GetRulesForWindowSet(windowset.WSID, windowset.SeriesID))
                        {
                            if (!rule.HasMappedAnswers(QAPairQuestionLevel.Window)) continue;
                            anyRule = true;
                            holds |= RuleHolds(rule, windows);
                        }
                    }
                    if (!anyRule || holds) continue;
                    foreach (var item in EnumerateWindowQuestions(AssessmentWindowGroup))
                    {
                        if (item.Item3.QuestionID == pair.Key.QuestionID)
                        {
                            Mismatches.Add(Tuple.Create(item.Item2, item.Item3));
                            break;
                        }
                    }
                }
            }

            if (AssessmentWindowGroup.WindowSets.Count > 0)
            {
                foreach (Dimension source in AssessmentWindowGroup.WindowSets[0].Dimensions)
                {
                    if (source.Value <= 0) continue;
                    bool same = false;
                    foreach (AWindowset windowset in windowsets)
                    {
                        Dimension target = windowset.Dimensions.FindByType(source.MeasurementKind);
                        same |= target != null && Math.Abs(target.Value - source.Value) < 0.001;
                    }
                    if (!same) DimensionMismatches.Add(source);
                }
            }
        }

        /// <summary>
        /// Marks the configuration's questions against the assessment: a question a rule for the
        /// assessment's answers maps matches when its answer is the mapped one and does not match
        /// otherwise.
        /// </summary>
        public static void FlagMatchesAssessment(AWindowGroup windowGroup, AWindowGroup assessmentWindowGroup, List<QuestionSectionInformation> sections)
        {
            Dictionary<QAPair, NomenclatureMappingRuleList> selected = GetSelectedAnswersToMappingRules(assessmentWindowGroup, windowGroup.DataAccess as IAppDataAccess,
                null, NomenclatureRoles.None, NomenclatureQuestionClass.QuestionsToApply);
            if (selected == null) return;

            Dictionary<Guid, HashSet<Guid>> mappedAnswersPerQuestion = new Dictionary<Guid, HashSet<Guid>>();
            foreach (AWindowset windowset in windowGroup.WindowSets)
            {
                foreach (NomenclatureMappingRuleList rules in selected.Values)
                {
                    foreach (NomenclatureMappingRule rule in rules.GetRulesForWindowSet(windowset.WSID, windowset.SeriesID))
                    {
                        if (rule.WindowAnswers == null) continue;
                        foreach (QAPair windowAnswer in rule.WindowAnswers)
                        {
                            HashSet<Guid> answers;
                            if (!mappedAnswersPerQuestion.TryGetValue(windowAnswer.QuestionID, out answers))
                            {
                                answers = new HashSet<Guid>();
                                mappedAnswersPerQuestion[windowAnswer.QuestionID] = answers;
                            }
                            answers.Add(windowAnswer.AnswerID);
                        }
                    }
                }
            }

            foreach (QuestionInformation question in QuestionSectionInformation.EnumerateQuestions(sections))
            {
                HashSet<Guid> answers;
                if (question.Question == null || !mappedAnswersPerQuestion.TryGetValue(question.Question.QuestionID, out answers))
                {
                    continue;
                }
                bool matches = question.Question.CurrentAnswer != null && answers.Contains(question.Question.CurrentAnswer.ID);
                question.MatchesPreference = matches;
                question.DoesNotMatchPreference = !matches;
                question.MatchesAssessment = matches;
            }
        }

        /// <summary>
        /// Maps a configuration back onto its assessment: for each rule of the nomenclature version
        /// whose window answers hold on the configuration, the rule's nomenclature answer is set on
        /// the assessment (only on unanswered questions with onlyUnansweredQuestions, only the given
        /// pairs when onlyThesePairs is set). unmappedInputs lists, by question backend name, the
        /// answer backend names of nomenclature questions no holding rule answered.
        /// </summary>
        public static void UpdateSpecificNomenclatureVersionWindowGroup(AWindowGroup configuration, AWindowGroup assessment, QAPairList onlyThesePairs, int nomenclatureWSID,
            int nomenclatureVersion, bool onlyUnansweredQuestions, out Dictionary<string, string[]> unmappedInputs, NomenclatureRoles role)
        {
            unmappedInputs = new Dictionary<string, string[]>();
            IAppDataAccess dataAccess = configuration.DataAccess as IAppDataAccess;
            if (dataAccess == null || assessment == null || assessment.WindowSets.Count == 0 || assessment.WindowSets[0].WSID != nomenclatureWSID)
            {
                return;
            }
            NomenclatureMappingRuleList rules = dataAccess.GetAllNomenclatureMappingRules(nomenclatureVersion);
            if (rules == null) return;

            Applicator applicator = new Applicator(assessment);
            WindowList assessmentWindows = AllWindowsAndSubunits(assessment);
            HashSet<Guid> answeredQuestions = new HashSet<Guid>();
            Dictionary<string, List<string>> candidates = new Dictionary<string, List<string>>();

            foreach (AWindowset windowset in configuration.WindowSets)
            {
                WindowList windows = AllWindowsAndSubunits(windowset);
                foreach (NomenclatureMappingRule rule in rules.GetRulesForWindowSet(windowset.WSID, windowset.SeriesID))
                {
                    QAPair nomenclatureAnswer = rule.NomenclatureAnswer;
                    if (nomenclatureAnswer == null || (onlyThesePairs != null && !onlyThesePairs.ContainsQuestionID(nomenclatureAnswer.QuestionID)))
                    {
                        continue;
                    }
                    string questionName = nomenclatureAnswer.QuestionBackendName ?? nomenclatureAnswer.QuestionID.ToString();
                    if (!RuleHolds(rule, windows))
                    {
                        List<string> names;
                        if (!candidates.TryGetValue(questionName, out names))
                        {
                            names = new List<string>();
                            candidates[questionName] = names;
                        }
                        names.Add(nomenclatureAnswer.AnswerBackendName);
                        continue;
                    }
                    foreach (AWindow window in assessmentWindows)
                    {
                        QuestionGroup group;
                        Question question;
                        Answer answer;
                        if (window.QuestionGroups == null || !nomenclatureAnswer.FindInList(window.QuestionGroups, out group, out question, out answer) || answer == null)
                        {
                            continue;
                        }
                        if (onlyUnansweredQuestions && !question.IsNotAnswered(true)) continue;
                        applicator.ApplyQuestionToWindow(group, question, answer.ID, window, AnsweredBy.Application);
                        answeredQuestions.Add(question.QuestionID);
                    }
                    candidates.Remove(questionName);
                    answeredQuestions.Add(nomenclatureAnswer.QuestionID);
                }
            }

            foreach (KeyValuePair<string, List<string>> candidate in candidates)
            {
                unmappedInputs[candidate.Key] = candidate.Value.ToArray();
            }
        }

        /// <summary>
        /// Maps the configuration back onto its nomenclature group, as it stands after a change;
        /// true when that changed a nomenclature answer (the product matches found for it are then
        /// stale).
        /// </summary>
        public static bool UpdateNomenclatureAnswers(AWindowGroup configuration, AWindowGroup nomenclatureWindowGroup, AddFormBusinessLogic addFormBusinessLogic)
        {
            int nomenclatureVersion, nomenclatureWSID;
            GetNomenclatureVersionAndWSIDForReverseMapping(configuration, nomenclatureWindowGroup, 0, NomenclatureRoles.None, out nomenclatureVersion, out nomenclatureWSID);
            if (nomenclatureVersion <= 0)
            {
                return false;
            }
            HashSet<Tuple<Guid, Guid>> before = new HashSet<Tuple<Guid, Guid>>(GetAnsweredPairs(nomenclatureWindowGroup).Select(x => Tuple.Create(x.QuestionID, x.AnswerID)));
            Dictionary<string, string[]> unmappedInputs;
            UpdateSpecificNomenclatureVersionWindowGroup(configuration, nomenclatureWindowGroup, null, nomenclatureWSID, nomenclatureVersion, false, out unmappedInputs, NomenclatureRoles.None);
            return !before.SetEquals(GetAnsweredPairs(nomenclatureWindowGroup).Select(x => Tuple.Create(x.QuestionID, x.AnswerID)));
        }

        #endregion

        #region Product search

        /// <summary>
        /// The products of each product selection brand (or of the one brand asked, for a brandID of
        /// 0 or more) that the nomenclature group's answers find, through each brand's version for
        /// the role; with productSearchQuestionsOnly only the questions the library classes as
        /// product search questions are searched on.
        /// </summary>
        public static NomenclatureSearchResultList GetNomenclatureSearchResults(MultiBrandDataAccess allDataAccess, AWindowGroup nomenclatureWindowGroup, int brandID,
            bool productSearchQuestionsOnly, NomenclatureRoles role)
        {
            NomenclatureSearchResultList results = new NomenclatureSearchResultList();
            if (allDataAccess == null || nomenclatureWindowGroup == null) return results;

            QAPairList criteria = GetAnsweredPairs(nomenclatureWindowGroup);
            if (productSearchQuestionsOnly)
            {
                HashSet<Guid> searchQuestionIDs = new HashSet<Guid>(ClassifyQuestions(nomenclatureWindowGroup, role, NomenclatureQuestionClass.ProductSearch).Select(x => x.Item2.QuestionID));
                criteria = new QAPairList(criteria.Where(x => searchQuestionIDs.Contains(x.QuestionID)));
            }

            foreach (IAppDataAccess dataAccess in allDataAccess.ProductSelectionBrands)
            {
                if (brandID >= 0 && dataAccess.CurrentBrandID != brandID) continue;
                int versionID = GetVersionID(dataAccess, nomenclatureWindowGroup, role);
                if (versionID <= 0) continue;
                NomenclatureSearchResultList brandResults = dataAccess.RunNomenclatureSearch(versionID, criteria);
                if (brandResults == null) continue;
                foreach (NomenclatureSearchResult result in brandResults)
                {
                    if (result.BrandID == 0) result.BrandID = dataAccess.CurrentBrandID;
                    results.Add(result);
                }
            }
            return results;
        }

        /// <summary>
        /// Gives each brand of the search results a clone of its data access in clonedDataAccess (once
        /// per brand), for pricing the results on another thread.
        /// </summary>
        public static void CloneDataAccessForNomenclatureSearch(NomenclatureSearchResultList nomenclatureResults, IDictionary<int, IAppDataAccess> allDataAccess,
            Dictionary<int, IAppDataAccess> clonedDataAccess)
        {
            foreach (NomenclatureSearchResult result in nomenclatureResults)
            {
                IAppDataAccess dataAccess;
                if (!clonedDataAccess.ContainsKey(result.BrandID) && allDataAccess.TryGetValue(result.BrandID, out dataAccess))
                {
                    clonedDataAccess.Add(result.BrandID, (IAppDataAccess)dataAccess.Clone());
                }
            }
        }

        /// <summary>
        /// Converts a search result into a configured group on the result's brand: its product,
        /// with the nomenclature group's answers (and, when the search needs them, its dimensions)
        /// applied, and the feature searched for (an answer backend name) set. Null when the
        /// product is gone, the worker is cancelled, a dimension could not be set, the feature is
        /// not offered or the group has a hard stop (listed in limitations).
        /// </summary>
        public static AWindowGroup ValidateNomenclatureSearchResult(NomenclatureSearchResult result, AWindowGroup nomenclatureWindowGroup, IAppDataAccess dataAccess,
            ConfiguratorAppObject configAppObject, System.ComponentModel.BackgroundWorker worker, string featureSearchBackendName,
            GetNomenclatureSearchSettingsParams searchSettings, out QAPairList unmappedAnswers, out DimensionList unmappedDimensions, out LimitationList limitations,
            out bool displayedInPML)
        {
            unmappedAnswers = null;
            unmappedDimensions = null;
            limitations = new LimitationList();
            // The caller sets it once it shows the result in the product match list.
            displayedInPML = false;

            AWindowset windowset = (AWindowset)dataAccess.GetWindowSet(result.WindowSetID);
            if (windowset == null || (worker != null && worker.CancellationPending))
            {
                return null;
            }
            AWindowGroup configured = AddFormBusinessLogic.GetNewWindowGroupFromExistingGroup(dataAccess, nomenclatureWindowGroup);
            configured.WindowSets.Add(windowset);
            windowset.ApplyLayoutChangesWrap();
            windowset.FillWindowsWrap();

            UpdateLayoutQuestionList updateLayoutQuestions = null;
            ApplyNomenclature(nomenclatureWindowGroup, configured, false, out unmappedAnswers, out unmappedDimensions, out limitations, ref updateLayoutQuestions,
                searchSettings.DimensionsRequiredForSearch, null, dataAccess, NomenclatureRoles.ProductMatchSearch);
            if (unmappedDimensions.Count > 0)
            {
                return null;
            }

            if (!string.IsNullOrEmpty(featureSearchBackendName))
            {
                bool offered = false;
                Applicator applicator = new Applicator(configured);
                foreach (var item in EnumerateWindowQuestions(configured))
                {
                    Answer feature = item.Item3.Answers.Cast<Answer>().FirstOrDefault(x => x.BackendName == featureSearchBackendName);
                    if (feature != null)
                    {
                        offered |= applicator.ApplyQuestionToWindow(item.Item2, item.Item3, feature.ID, item.Item1, AnsweredBy.Application);
                    }
                }
                if (!offered)
                {
                    return null;
                }
            }

            BusinessLogicQandA.RunUpdateTheWorld(configured, false, false, false, false);
            foreach (Limitations limitation in configured.CalcAllLimitations(false))
            {
                if (limitation.IsHardStop)
                {
                    limitations.Add(limitation);
                }
            }
            return limitations.Count > 0 ? null : configured;
        }

        /// <summary>How the product match list shows the result's price, as the brand's library gives it.</summary>
        public static ProductMatchDisplayProperties GetProductMatchDisplayProperties(AWindowGroup convertedResult, IAppDataAccess dataAccess, int windowSetID)
        {
            ProductMatchDisplayProperties properties = new ProductMatchDisplayProperties();
            GetProductMatchDisplayPropertiesParams parameters = new GetProductMatchDisplayPropertiesParams(convertedResult, properties);
            parameters.WSID = windowSetID;
            ((MIREVELLibrary)dataAccess.GetLibrary()).GetProductMatchDisplayProperties(parameters);
            return properties;
        }

        /// <summary>
        /// Builds the configuration for an assessment by itself: the first product found for the
        /// assessment's answers that converts, with its preferences, the assessment applied and
        /// every question left unanswered given its first answer. Null when no product converts.
        /// </summary>
        public static AWindowGroup PerformAutoBuild(clsLineItemMaster lineItemMaster, AWindowGroup assessmentWindowGroup, MultiBrandDataAccess allDataAccess,
            bool screensRequired, NumericDisplayParameters numericDisplayParameters, bool specialOrderUnitByDefault, ConfiguratorAppObject configAppObject)
        {
            if (assessmentWindowGroup == null || assessmentWindowGroup.WindowSets.Count == 0)
            {
                return null;
            }
            GetNomenclatureSearchSettingsParams searchSettings = new GetNomenclatureSearchSettingsParams(assessmentWindowGroup.WindowSets[0]);
            assessmentWindowGroup.LibraryObject.GetNomenclatureSearchSettings(searchSettings);

            foreach (NomenclatureSearchResult result in GetNomenclatureSearchResults(allDataAccess, assessmentWindowGroup, -1, false, NomenclatureRoles.Assessment))
            {
                IAppDataAccess dataAccess;
                QAPairList unmappedAnswers;
                DimensionList unmappedDimensions;
                LimitationList limitations;
                bool displayed;
                AWindowGroup configured = allDataAccess.All.TryGetValue(result.BrandID, out dataAccess)
                    ? ValidateNomenclatureSearchResult(result, assessmentWindowGroup, dataAccess, configAppObject, null, null, searchSettings,
                        out unmappedAnswers, out unmappedDimensions, out limitations, out displayed)
                    : null;
                if (configured == null)
                {
                    continue;
                }
                configured.ScreensRequired = screensRequired;
                int windowPreferencesUsed = 0, grillePreferencesUsed = 0;
                BusinessLogicDEC.BetweenInitialProductSelectionAndDEC(configured, assessmentWindowGroup, out limitations, specialOrderUnitByDefault,
                    ref windowPreferencesUsed, ref grillePreferencesUsed, NomenclatureRoles.Assessment, null, null);
                BusinessLogicQandA.AnswerUnansweredQuestions(configured, numericDisplayParameters, allDataAccess, configAppObject, AnsweredBy.Application, null);
                return configured;
            }
            return null;
        }

        /// <summary>The product selection brands' IDs in a random order (a fresh order each call).</summary>
        public static List<int> GetRandomizedBrandOrder(MultiBrandDataAccess allDataAccess)
        {
            Random random = new Random();
            return allDataAccess.ProductSelectionBrands.Select(x => x.CurrentBrandID).OrderBy(x => random.Next()).ToList();
        }

        #endregion
    }
}
