/*
 * Sets and carries forward answers to a window set's layout questions. Choice answers are set by
 * ID and numeric or text answers by string, each through TrackLayoutQuestionChange, and each call
 * can write a timed performance record. SetAnswersForUpdatedLayout moves answers from an update
 * list or an older window set into a new one and can fill in defaults. DetermineNextLayout steps
 * through untried answer combinations, keeping its attempt history in a dictionary the caller owns
 * and passes back on each call. A required-answer map built from nomenclature mapping rules limits
 * which answers the default and next-layout choices may pick, and the static helpers report
 * whether visible, unlocked questions still need input.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.PerformanceData;
using WeltaRia.Data;

namespace WeltaRia.BusinessLogic
{
    /// <summary>
    /// The two fields are used only for performance records, so the attempt history and the
    /// required-answer map live in caller-owned dictionaries passed into each call.
    /// </summary>
    public class BusinessLogicLayoutQuestions
    {
        /// <summary>
        /// May be null, in which case SetAnswer writes no performance records.
        /// </summary>
        private ConfiguratorAppObject m_oConfigApp = null;
        /// <summary>
        /// Passed through unchanged into each performance record.
        /// </summary>
        private bool m_bForCombinedProductSelectionAndDEC = false;

        public BusinessLogicLayoutQuestions(ConfiguratorAppObject configApp, bool forCombinedProductSelectionAndDEC)
        {
            m_oConfigApp = configApp;
            m_bForCombinedProductSelectionAndDEC = forCombinedProductSelectionAndDEC;
        }

        /// <summary>
        /// Only the first visible question of NumberWide type gets the answer, recorded as answered
        /// by the frontend, and the answer object is passed on as given. Nothing happens when
        /// showNumberWide is false or the answer is null.
        /// </summary>
        public void DefaultNumberWideQuestion(AWindowset windowSet, bool showNumberWide, Answer numberWideAnswer)
        {
            if (showNumberWide && numberWideAnswer != null)
            {
                foreach (Question question in windowSet.LayoutQuestions)
                {
                    if (question.Visible && question.LayoutQuestionType == LayoutQuestionTypes.NumberWide)
                    {
                        windowSet.TrackLayoutQuestionChange(question, numberWideAnswer, AnsweredBy.Frontend);
                        break;
                    }
                }
            }
        }

        /// <summary>
        /// Looks the answer up by ID in the question's own answers and tracks a change only when
        /// the lookup gives a visible answer that is not already current. A hidden, unknown or
        /// already selected ID is therefore a silent no-op. Question types other than single or
        /// multi choice throw, and no performance record is written for them.
        /// </summary>
        public void SetAnswer(Question question, Guid newAnswer, AWindowset windowSet, AnsweredBy answeredBy = AnsweredBy.NA)
        {
            // The start time is taken before tracking, so the record covers
            // TrackLayoutQuestionChange and whatever work it does.
            DateTime start = DateTime.Now;
            if (question.QuestionType == QuestionTypes.SingleChoice || question.QuestionType == QuestionTypes.MultiChoice)
            {
                Answer answer = question.Answers[newAnswer];
                if (answer != null && answer.Visible && answer != question.CurrentAnswer)
                {
                    windowSet.TrackLayoutQuestionChange(question, answer, answeredBy);
                }
            }
            else
            {
                throw new Exception(@"Unhandled question type of: " + question.QuestionType.ToString());
            }
            DateTime stop = DateTime.Now;
            // A record is written only when an app object exists, recording is on and the static
            // recorder is set; if any of these is missing, timing is skipped without error.
            if (m_oConfigApp != null && m_oConfigApp.RecordPerformanceData && AddPerformanceDataStatic.AddPerformanceDataObject != null)
            {
                AddPerformanceDataStatic.AddPerformanceDataObject.InsertConfiguratorPerformanceRecordTimed(start, stop,
                                                                         TimedInfoOperation.UpdateLayoutQuestionStructure,
                                                                         true, ConfiguratorTypes.SwitchLaunch,
                                                                         string.Empty, m_oConfigApp.ConfiguratorSessionID,
                                                                         m_bForCombinedProductSelectionAndDEC, windowSet.DataAccess.CurrentBrandID);
            }
        }

        /// <summary>
        /// For NumberFractional, double.TryParse in the current culture is tried first and only a
        /// failed parse goes to the fraction converter: "2.5" parses directly, while "1/2" fails
        /// TryParse and is converted as a fraction. Text is passed through unchanged. Unlike the
        /// Guid overload, there is no check against the current value, so every call tracks a
        /// change.
        /// </summary>
        public void SetAnswer(Question question, string newAnswer, AWindowset windowSet, AnsweredBy answeredBy = AnsweredBy.NA)
        {
            DateTime start = DateTime.Now;
            if (question.QuestionType == QuestionTypes.NumberFractional)
            {
                double newValue = 0;
                if (!double.TryParse(newAnswer, out newValue))
                {
                    newValue = GeneralMath.ConvertFractionToDecimal(newAnswer);
                }
                // The parsed value is narrowed to float before it is tracked.
                windowSet.TrackLayoutQuestionChange(question, (float)newValue, answeredBy);
            }
            else if (question.QuestionType == QuestionTypes.Text)
            {
                windowSet.TrackLayoutQuestionChange(question, newAnswer, answeredBy);
            }
            else
            {
                throw new Exception(@"Unhandled question type of: " + question.QuestionType.ToString());
            }
            DateTime stop = DateTime.Now;
            if (m_oConfigApp != null && m_oConfigApp.RecordPerformanceData && AddPerformanceDataStatic.AddPerformanceDataObject != null)
            {
                AddPerformanceDataStatic.AddPerformanceDataObject.InsertConfiguratorPerformanceRecordTimed(start, stop,
                                                                         TimedInfoOperation.UpdateLayoutQuestionStructure,
                                                                         true, ConfiguratorTypes.SwitchLaunch,
                                                                         string.Empty, m_oConfigApp.ConfiguratorSessionID,
                                                                         m_bForCombinedProductSelectionAndDEC, windowSet.DataAccess.CurrentBrandID);
            }
        }

        /// <summary>
        /// Sets the answer of layout questions in newWS to the existing answers in oldWS or to the update answers in updatedLayout.
        /// </summary>
        /// <param name="newWS">WindowSet to update</param>
        /// <param name="updatedLayout">Updated answers to apply to newWS</param>
        /// <param name="oldWS">WindowSet to retrieve previous answers from</param>
        public void SetAnswersForUpdatedLayout(AWindowset newWS, UpdateLayoutQuestionList updatedLayout, AWindowset oldWS, bool applyDefaults,
                                               Dictionary<Guid, HashSet<Guid>> questionIDToRequiredAnswerIDs)
        {
            // For each new question, a matching entry in updatedLayout wins. Otherwise a visible,
            // unlocked question copies the matching old answer and then, if asked, falls back to a
            // default. Questions answered from the update list never get defaults here.
            foreach (Question newQuestion in newWS.LayoutQuestions)
            {
                UpdateLayoutQuestion updLyt = null;
                if (updatedLayout != null)
                {
                    // The loop does not stop at a match, so when several entries share a
                    // BackendName and QuestionType, the last one is used.
                    foreach (UpdateLayoutQuestion q in updatedLayout)
                    {
                        if (newQuestion.BackendName == q.Question.BackendName && newQuestion.QuestionType == q.Question.QuestionType)
                        {
                            updLyt = q;
                        }
                    }
                }
                if (updLyt != null)
                {
                    switch (updLyt.Question.QuestionType)
                    {
                        case QuestionTypes.NumberFractional:
                            // The round-trip "R" format keeps the digits needed for SetAnswer's
                            // parse to read back the same value, since both sides use the current
                            // culture.
                            SetAnswer(newQuestion, updLyt.Answer.FloatValue.ToString("R"), newWS, AnsweredBy.NA);
                            break;
                        case QuestionTypes.Text:
                            SetAnswer(newQuestion, updLyt.Answer.StringValue, newWS, AnsweredBy.NA);
                            break;
                        case QuestionTypes.SingleChoice:
                        case QuestionTypes.MultiChoice:
                            // Only the ID is passed, so the answer takes effect only if that ID
                            // names a visible, non-current answer of the new question.
                            SetAnswer(newQuestion, updLyt.Answer.ID, newWS, AnsweredBy.NA);
                            break;
                    }
                }
                else if (newQuestion.Visible && !newQuestion.Locked)
                {
                    // Hidden or locked questions with no update entry keep whatever answer the new
                    // window set already gave them.
                    if (oldWS != null)
                    {
                        // Every old question with the same BackendName and QuestionType is applied
                        // in order, so a later duplicate overrides an earlier one. A choice
                        // question with no current answer leaves the new question untouched.
                        foreach (Question oldQ in oldWS.LayoutQuestions)
                        {
                            if (newQuestion.BackendName == oldQ.BackendName && newQuestion.QuestionType == oldQ.QuestionType)
                            {
                                switch (oldQ.QuestionType)
                                {
                                    case QuestionTypes.NumberFractional:
                                        SetAnswer(newQuestion, oldQ.CurrentFloatValue.ToString("R"), newWS, AnsweredBy.NA);
                                        break;
                                    case QuestionTypes.Text:
                                        SetAnswer(newQuestion, oldQ.CurrentStringValue, newWS, AnsweredBy.NA);
                                        break;
                                    case QuestionTypes.SingleChoice:
                                    case QuestionTypes.MultiChoice:
                                        if (oldQ.CurrentAnswer != null)
                                        {
                                            SetAnswer(newQuestion, oldQ.CurrentAnswer.ID, newWS, AnsweredBy.NA);
                                        }
                                        break;
                                }
                            }
                        }
                    }
                    // Defaults run after copying, so they apply only when the copied answer was
                    // missing or not accepted and the question still counts as unanswered.
                    if (applyDefaults && newQuestion.IsNotAnswered(true))
                    {
                        ApplyDefaultOrFirstAnswer(newWS, newQuestion, questionIDToRequiredAnswerIDs);
                    }
                }
            }
        }

        /// <summary>
        /// Picks from visible, non-blank answers, limited to the required IDs when the map has an
        /// entry for this question. The first such answer for which IsDefaultAnswer holds wins;
        /// otherwise the first eligible answer in collection order is used. Example: answers A
        /// (hidden), B and C (default) with required {B, C} give C, and with required {B} give B.
        /// When no answer is eligible, nothing changes.
        /// </summary>
        private void ApplyDefaultOrFirstAnswer(AWindowset windowSet, Question layoutQ, Dictionary<Guid, HashSet<Guid>> questionIDToRequiredAnswerIDs)
        {
            // A null map and a missing key both mean no restriction.
            if (questionIDToRequiredAnswerIDs == null || !questionIDToRequiredAnswerIDs.TryGetValue(layoutQ.QuestionID, out HashSet<Guid> requiredAnswerIDs))
            {
                requiredAnswerIDs = null;
            }
            Answer defaultAnswer = null;
            Answer firstAnswer = null;
            foreach (Answer layoutA in layoutQ.Answers)
            {
                if (layoutA.Visible && !layoutA.IsBlankAnswer() && (requiredAnswerIDs == null || requiredAnswerIDs.Contains(layoutA.ID)))
                {
                    if (layoutA.IsDefaultAnswer(layoutQ.DefaultAnswer, layoutQ.QuestionType))
                    {
                        defaultAnswer = layoutA;
                        break;
                    }
                    else if (firstAnswer == null)
                    {
                        firstAnswer = layoutA;
                    }
                }
            }
            if (defaultAnswer != null)
            {
                SetAnswer(layoutQ, defaultAnswer.ID, windowSet, AnsweredBy.NA);
            }
            else if (firstAnswer != null)
            {
                SetAnswer(layoutQ, firstAnswer.ID, windowSet, AnsweredBy.NA);
            }
        }

        /// <summary>
        /// determines the next highest layout question in the query structure and returns a set of updates to the layout
        /// to make input from the user an easier process
        /// </summary>
        /// <param name="windowSet"></param>
        /// <returns></returns>
        public UpdateLayoutQuestionList DetermineNextLayout(AWindowset windowSet, Dictionary<Guid, HashSet<Guid>> questionIDToRequiredAnswerIDs,
                                                            Dictionary<Guid, HashSet<Guid>> questionIDToAttemptedAnswerIDs)
        {
            // Works like an odometer over multi-choice questions, going from the last question to
            // the first. Example with Q0 and Q1, each offering a and b, both currently a: the
            // first call marks Q1's a as tried and returns [Q1=b, Q0=a]. The next call finds Q1
            // exhausted, clears its history, moves Q0 to b and returns [Q0=b]. An empty list means
            // every eligible question was exhausted and all histories were cleared.
            UpdateLayoutQuestionList returnList = new UpdateLayoutQuestionList(windowSet.LayoutQuestions.Count);
            bool foundNextAnswer = false;
            for (int i = windowSet.LayoutQuestions.Count - 1; i >= 0; i--)
            {
                Question question = windowSet.LayoutQuestions[i];
                // Ineligible questions lose their attempt history, so a question that becomes
                // eligible again starts from scratch.
                if (!question.IsMultiChoice() || !question.Visible || question.Locked)
                {
                    questionIDToAttemptedAnswerIDs.Remove(question.QuestionID);
                    continue;
                }
                // The history set is created on first sight and stored in the caller's dictionary,
                // so later calls see the same set.
                if (!questionIDToAttemptedAnswerIDs.TryGetValue(question.QuestionID, out HashSet<Guid> alreadyAttemptedAnswers))
                {
                    alreadyAttemptedAnswers = new HashSet<Guid>();
                    questionIDToAttemptedAnswerIDs.Add(question.QuestionID, alreadyAttemptedAnswers);
                }
                // The current answer counts as tried, so it is never offered again as the next
                // answer for that question.
                if (question.CurrentAnswer != null)
                {
                    alreadyAttemptedAnswers.Add(question.CurrentAnswer.ID);
                }
                // Once a later question has advanced, each earlier eligible question is returned
                // with its current answer unchanged; this answer may be null.
                if (foundNextAnswer)
                {
                    returnList.Add(new UpdateLayoutQuestion(question, question.CurrentAnswer));
                    continue;
                }
                if (questionIDToRequiredAnswerIDs == null || !questionIDToRequiredAnswerIDs.TryGetValue(question.QuestionID, out HashSet<Guid> requiredAnswerIDs))
                {
                    requiredAnswerIDs = null;
                }
                // An answer qualifies only if it is visible, untried, not blank and allowed by any
                // requirement for this question; the first one in collection order is taken.
                foreach (Answer answer in question.Answers)
                {
                    if (answer.Visible && !alreadyAttemptedAnswers.Contains(answer.ID) && !answer.IsBlankAnswer() &&
                        (requiredAnswerIDs == null || requiredAnswerIDs.Contains(answer.ID)))
                    {
                        {
                            {
                                returnList.Add(new UpdateLayoutQuestion(question, answer));
                                foundNextAnswer = true;
                                break;
                            }
                        }
                    }
                }
                // An exhausted question has its history reset, so its answers can be tried again
                // after an earlier question advances.
                if (!foundNextAnswer)
                {
                    questionIDToAttemptedAnswerIDs.Remove(question.QuestionID);
                }
            }
            return returnList;
        }

        /// <summary>
        /// Builds a map from layout question ID to required answer IDs. For each selected
        /// nomenclature answer, its rules for this window set and series are used only if there is
        /// at least one rule and every rule maps layout answers. For each layout question that
        /// every one of those rules maps, the union of their answers becomes the requirement, and
        /// requirements from different nomenclature answers are intersected. Example: rules giving
        /// {x} and {y} yield {x, y}; a second nomenclature answer yielding {y, z} narrows this to
        /// {y}.
        /// </summary>
        private Dictionary<Guid, HashSet<Guid>> GetRequiredLayoutAnswersForSearchResult(AWindowGroup nomenclatureWG, AWindowset brandWS,
                                                                                        Dictionary<QAPair, NomenclatureMappingRuleList> selectedAnswersToRules, 
                                                                                        NomenclatureRoles role)
        {
            // With no layout questions there is nothing to constrain, so an empty map is returned
            // before any rules are looked up.
            if (brandWS.LayoutQuestions.Count == 0)
            {
                return new Dictionary<Guid, HashSet<Guid>>(0);
            }

            if (selectedAnswersToRules == null)
            {
                // Rules are looked up only when none were given, using the nomenclature window
                // group, the role and the SearchResultOutput question class.
                selectedAnswersToRules = BusinessLogicNomenclature.GetSelectedAnswersToMappingRules(nomenclatureWG, (IAppDataAccess)brandWS.DataAccess, null, 
                                                                         role, NomenclatureQuestionClass.SearchResultOutput);
            }
            if (selectedAnswersToRules == null || selectedAnswersToRules.Count == 0)
            {
                return new Dictionary<Guid, HashSet<Guid>>(0);
            }

            //now check if any of these answers have mapped answers to the brand window set
            Dictionary<Guid, HashSet<Guid>> questionIDToRequiredAnswerIDs = new Dictionary<Guid, HashSet<Guid>>(brandWS.LayoutQuestions.Count);
            foreach (KeyValuePair<QAPair, NomenclatureMappingRuleList> pair in selectedAnswersToRules)
            {
                NomenclatureMappingRuleList rulesForBrand = pair.Value.GetRulesForWindowSet(brandWS.WSID, brandWS.SeriesID);
                bool foundRuleWithLayoutAnswers = false;
                // Needs at least one rule with layout answers; an empty rule list fails here and
                // is skipped.
                foreach (NomenclatureMappingRule rule in rulesForBrand)
                {
                    if (rule.HasMappedAnswers(QAPairQuestionLevel.Layout))
                    {
                        foundRuleWithLayoutAnswers = true;
                        break;
                    }
                }
                if (!foundRuleWithLayoutAnswers)
                {
                    continue;
                }
                //only set the required answers if ALL the rules for this nom ans have mapped layout answers
                bool allRulesHaveMappedLayoutAnswers = true;
                // Every rule must map layout answers; a single rule without them drops this
                // nomenclature answer entirely.
                foreach (NomenclatureMappingRule rule in rulesForBrand)
                {
                    if (!rule.HasMappedAnswers(QAPairQuestionLevel.Layout))
                    {
                        allRulesHaveMappedLayoutAnswers = false;
                        break;
                    }
                }
                if (!allRulesHaveMappedLayoutAnswers)
                {
                    continue;
                }
                foreach (Question layoutQ in brandWS.LayoutQuestions)
                {
                    HashSet<Guid> requiredAnswersForCurrentQ = new HashSet<Guid>();
                    bool allRulesHaveTheQuestionAsMapped = true;
                    // Stops at the first rule that does not map this question, and the partly
                    // built set is then discarded.
                    foreach (NomenclatureMappingRule rule in rulesForBrand)
                    {
                        bool thisRuleHasTheQ = false;
                        foreach (QAPair layoutQA in rule.LayoutAnswers)
                        {
                            if (layoutQA.QuestionID == layoutQ.QuestionID)
                            {
                                requiredAnswersForCurrentQ.Add(layoutQA.AnswerID);
                                thisRuleHasTheQ = true;
                            }
                        }
                        if (!thisRuleHasTheQ)
                        {
                            allRulesHaveTheQuestionAsMapped = false;
                            break;
                        }
                    }
                    if (allRulesHaveTheQuestionAsMapped && requiredAnswersForCurrentQ.Count > 0)
                    {
                        //need to merge the new required answers into the existing set of required answers
                        if (questionIDToRequiredAnswerIDs.TryGetValue(layoutQ.QuestionID, out HashSet<Guid> allRequiredAnswersForQ))
                        {
                            // The same question constrained by several nomenclature answers keeps
                            // only the answers all of them allow, and the set can become empty.
                            allRequiredAnswersForQ.IntersectWith(requiredAnswersForCurrentQ);
                        }
                        else
                        {
                            questionIDToRequiredAnswerIDs.Add(layoutQ.QuestionID, requiredAnswersForCurrentQ);
                        }
                    }
                }
            }

            return questionIDToRequiredAnswerIDs;
        }

        /// <summary>
        /// Passed by ref so that a map computed here goes back to the caller for reuse, for example
        /// by DetermineNextLayout or LayoutQuestionsNeedInput. Each eligible, constrained question
        /// whose current answer is missing or not allowed is re-picked through
        /// ApplyDefaultOrFirstAnswer. Questions already holding an allowed answer are left alone.
        /// </summary>
        public void ApplyRequiredAnswersForSearchResult(AWindowGroup nomenclatureWG, AWindowset brandWS, ref Dictionary<Guid, HashSet<Guid>> questionIDToRequiredAnswerIDs, NomenclatureRoles role)
        {
            if (questionIDToRequiredAnswerIDs == null)
            {
                questionIDToRequiredAnswerIDs = GetRequiredLayoutAnswersForSearchResult(nomenclatureWG, brandWS, null, role);
            }
            if (questionIDToRequiredAnswerIDs.Count == 0)
            {
                return;
            }
            foreach (Question brandLayoutQ in brandWS.LayoutQuestions)
            {
                if (brandLayoutQ.IsMultiChoice() && brandLayoutQ.Visible && !brandLayoutQ.Locked && questionIDToRequiredAnswerIDs != null && questionIDToRequiredAnswerIDs.TryGetValue(brandLayoutQ.QuestionID, out HashSet<Guid> requiredAnswerIDs))
                {
                    if (brandLayoutQ.CurrentAnswer == null || !requiredAnswerIDs.Contains(brandLayoutQ.CurrentAnswer.ID))
                    {
                        ApplyDefaultOrFirstAnswer(brandWS, brandLayoutQ, questionIDToRequiredAnswerIDs);
                    }
                }
            }
        }

        // in this case, we are done, because all layout questions that are displayable, have answers
        // not true if all layout questions (displayable and hidden) have answers
        public static bool LayoutQuestionsNeedInput(AWindowset windowSet, out Question questionToSelect, Dictionary<Guid, HashSet<Guid>> questionIDToRequiredAnswerIDs)
        {
            questionToSelect = null;
            // Returns the first visible, unlocked question that has more than one visible answer
            // or is unanswered. When the question has a requirement, it needs input only if at
            // least two of its visible answers are allowed. Example: with three visible answers,
            // required {a, b} selects the question, while required {a} lets the search move on,
            // even if the question is unanswered.
            foreach (Question question in windowSet.LayoutQuestions)
            {
                if (question.Visible && !question.Locked)
                {
                    if (question.VisibleAnswerCount() > 1 || question.IsNotAnswered())
                    {
                        bool needsInput = true;
                        if (questionIDToRequiredAnswerIDs != null && questionIDToRequiredAnswerIDs.TryGetValue(question.QuestionID, out HashSet<Guid> requiredAnswerIDs))
                        {
                            bool foundOne = false;
                            needsInput = false;
                            foreach (Answer answer in question.Answers)
                            {
                                if (answer.Visible && requiredAnswerIDs.Contains(answer.ID))
                                {
                                    if (foundOne)
                                    {
                                        needsInput = true;
                                        break;
                                    }
                                    foundOne = true;
                                }
                            }
                        }
                        if (needsInput)
                        {
                            questionToSelect = question;
                            return true;
                        }
                    }
                }
            }
            return false;
        }

        /// <summary>
        /// Checks only whether a visible, unlocked question is unanswered, ignoring answer counts
        /// and required-answer maps.
        /// </summary>
        public static bool HaveUnansweredLayoutQuestions(AWindowset windowSet)
        {
            foreach (Question question in windowSet.LayoutQuestions)
            {
                if (question.Visible && !question.Locked && question.IsNotAnswered())
                {
                    return true;
                }
            }
            return false;
        }
    }
}
