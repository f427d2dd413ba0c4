/*
 * Turns the question-and-answer section tree into an ordered set of steps for a step-by-step flow.
 * GetActiveStepsFromQandA builds the steps in order: an optional product-selection step, then
 * either one step per section or steps shaped by a step-set definition that claims questions by
 * step question type and record ID. It then either prunes empty steps or collapses everything into
 * a single step. StepSetInformation holds the resulting ordered list and answers navigation
 * queries, while each StepInformation keeps its questions and a stop type that is recomputed after
 * building. FindFirstQuestionWithHardStop then chooses where the flow should start.
 */
using ZALDETIA.CommonLibrary;
using WeltaRia.BusinessLogic.Resources;
using System;
using System.Collections.Generic;
using System.Linq;

namespace WeltaRia.BusinessLogic
{
    /// <summary>
    /// Used to work through AProgrammingPoints steps for determining what steps are available, their order, and stuff
    /// </summary>
    public static class StepHelper
    {
        public static AvailableStepQuestionTypes GetStepQuestionTypeFromQuestion(QuestionInformation question)
        {
            // Maps a question's class to the step question type used as the first key in a step
            // definition; any class not listed falls back to WindowQuestion.
            AvailableStepQuestionTypes result = AvailableStepQuestionTypes.WindowQuestion;
            switch (question.QuestionClass)
            {
                // class of question determines which step they belong to...
                case QuestionClass.WindowDimension:
                case QuestionClass.WindowCommonDimension:
                case QuestionClass.CommonDimension:
                    result = AvailableStepQuestionTypes.WindowDimension;
                    break;

                case QuestionClass.WindowGroupSizing:
                case QuestionClass.WindowGroupTipToTipMeasurementEntryType:
                case QuestionClass.WindowGroupTipToTipDisplayOnly:
                case QuestionClass.WindowGroupDimension:
                case QuestionClass.WindowGroupTipToTipDimension:
                    result = AvailableStepQuestionTypes.WindowGroupDimension;
                    break;
               
                case QuestionClass.WindowQuestion:
                case QuestionClass.WindowCommonQuestion:
                case QuestionClass.WindowStartX:
                case QuestionClass.CommonQuestion:
                    result = AvailableStepQuestionTypes.WindowQuestion;
                    break;

                case QuestionClass.WrappingQuestion:
                    result = AvailableStepQuestionTypes.WrappingQuestion;
                    break;

                case QuestionClass.MullExtensibleQuestion:
                    result = AvailableStepQuestionTypes.MullExtensibleQuestion;
                    break;

                case QuestionClass.MullType:
                case QuestionClass.MullOption:
                case QuestionClass.MullValue:
                case QuestionClass.MullCustomValue:
                case QuestionClass.MullMirror:
                    result = AvailableStepQuestionTypes.MullQuestion;
                    break;

                case QuestionClass.WindowSetDimension:
                case QuestionClass.WindowSetTipToTipDimension:
                case QuestionClass.WindowSetTipToTipDimensionDisplayOnly:
                    result = AvailableStepQuestionTypes.WindowSetDimension;
                    break;
               
                case QuestionClass.WindowSetFacing:
                case QuestionClass.WindowSetSizing:
                case QuestionClass.WindowSetStartX:
                case QuestionClass.WindowSetStartXOverride:
                case QuestionClass.WindowSetStartY:
                case QuestionClass.WindowSetStartYOverride:
                case QuestionClass.WindowSetTipToTipMeasurementEntryType:
                case QuestionClass.WindowSetEndX:
                case QuestionClass.WindowSetEndY:
                    result = AvailableStepQuestionTypes.WindowSetQuestion;
                    break;

                case QuestionClass.WindowGrilleType:
                case QuestionClass.WindowGrillePattern:
                case QuestionClass.CommonGrilleType:
                case QuestionClass.CommonGrillePattern:
                    result = AvailableStepQuestionTypes.GrilleDetailsQuestions;
                    break;

                case QuestionClass.WindowGrilleTypeQuestion:
                case QuestionClass.CommonGrilleTypeQuestion:
                    result = AvailableStepQuestionTypes.GrilleTypeQuestion;
                    break;

                case QuestionClass.WindowGrillePatternQuestion:
                case QuestionClass.CommonGrillePatternQuestion:
                    result = AvailableStepQuestionTypes.GrillePatternQuestion;
                    break;

                case QuestionClass.IsSpecialOrder:
                case QuestionClass.RoomComment:
                case QuestionClass.IsSpecialOrderNotes:
                    result = AvailableStepQuestionTypes.OrderAndRoomCaptureQuestions;
                    break;
            }
            return result;
        }

        public static StepSetInformation GetActiveStepsFromQandA(List<QuestionSectionInformation> qaSections, AvailableStepSetInformation stepSetDefinition, bool includeProductSelection, HashSet<QuestionInformation> collapsedStepQAList)
        {
            // Step IDs are 0 for product selection, the definition's IDs or 1, 2, 3 and so on in
            // the fallback, and -2 for the collapsed step, matching the constants on
            // StepInformation.
            StepSetInformation result = new StepSetInformation(stepSetDefinition);

            if (includeProductSelection)
            {
                // Only the first ProductSelection section is used. Its questions are taken without
                // breakouts, and the step is kept only if it has at least one question.
                var productSelectionSection = qaSections.FirstOrDefault(x => x.SectionType == QuestionSectionType.ProductSelection);
                if (productSelectionSection != null)
                {
                    StepInformation stepInfo = new StepInformation(0, productSelectionSection.SectionName, 0, null);
                    stepInfo.Questions.AddRange(productSelectionSection.EnumerateQuestions(true, false));
                    if (stepInfo.Questions.Count > 0)
                    {
                        result.Steps.Add(stepInfo);
                    }
                }
            }

            // Without a definition, every non-product section becomes its own step, numbered from
            // 1 in list order. For example, sections [ProductSelection, A, B] give A the ID and
            // order 1 and give B 2.
            if (stepSetDefinition == null)
            {
                // this is fallback to safety, shouldn't happen
                int displayOrder = 1;
                foreach (var section in qaSections)
                {
                    if (section.SectionType == QuestionSectionType.ProductSelection)
                    {
                        continue;
                    }

                    StepInformation stepInfo = new StepInformation(displayOrder, section.SectionName, displayOrder, null);
                    ++displayOrder;

                    // Breakouts are left out, so a step lists only parent questions; empty steps
                    // added here are removed by the pruning below.
                    stepInfo.Questions.AddRange(section.EnumerateQuestions(true, false));

                    result.Steps.Add(stepInfo);
                }
            }
            else
            {
                // for each step definition, create a StepInformation and attach QuestionInformation instances into it
                foreach (var stepInfo in stepSetDefinition.GetSortedSteps())
                {
                    // Steps follow the definition's sorted order, and each keeps a link to the
                    // definition entry it came from.
                    StepInformation stepResult = new StepInformation(stepInfo.ID, stepInfo.DisplayName, stepInfo.DisplayOrder, stepInfo);
                    stepResult.Questions.AddRange(GetQuestionsForStep(qaSections, stepInfo));

                    result.Steps.Add(stepResult);
                }
            }

            // When a collapse set is given, every step, including the product-selection step, is
            // scanned. Questions found in the set are gathered into one step with ID -2, which
            // replaces all the others. This step is kept even if it is empty, unlike in the
            // pruning branch.
            if (collapsedStepQAList != null)
            {
                StepInformation stepInfo = new StepInformation(-2, Strings.RequiredMullingQuestions, 0, null);
                // Search steps for the right questions
                foreach (StepInformation step in result.Steps)
                {
                    foreach (QuestionInformation question in step.Questions)
                    {
                        if (collapsedStepQAList.Contains(question))
                        {
                            stepInfo.Questions.Add(question);
                        }
                    }
                }

                result.Steps.Clear();
                result.Steps.Add(stepInfo);
            }
            else
            {
                // prune any steps that are empty of questions
                result.Steps.RemoveAll(x => x.Questions.Count == 0);
            }

            // Stop types are computed only after the final step list exists, so a collapsed step
            // gets the stop type of just the questions it gathered.
            foreach (StepInformation stepInfo in result.Steps)
            {
                stepInfo.RefreshStepStopType();
            }

            return result;
        }

        /// <summary>
        /// Walks every non-product section depth-first and keeps a question only if the step's
        /// definition lists it under its step question type and record ID. Questions absent from
        /// the definition are left out of this step.
        /// </summary>
        private static IList<QuestionInformation> GetQuestionsForStep(List<QuestionSectionInformation> questionSections, AvailableStepInformation stepInfo)
        {
            // we need to find the questions from each section one at a time and find out what steps they belong to
            var allQs = new List<Tuple<AvailableStepQuestion, QuestionInformation>>();

            // each available step question type is contained in a question
            Dictionary<AvailableStepQuestionTypes, Dictionary<string, AvailableStepQuestion>> groupedQuestions = stepInfo.Questions;

            foreach (var questionSection in questionSections)
            {
                if (questionSection.SectionType == QuestionSectionType.ProductSelection)
                {
                    continue;
                }

                foreach (var question in questionSection.EnumerateQuestions())
                {
                    // Breakouts are skipped here and are reached through their parent question,
                    // which ContainsQuestion, the stop-type refresh and
                    // FindFirstQuestionWithHardStop all look into.
                    if (question.IsDiffersBreakoutQuestion)
                    {
                        continue;
                    }

                    var questionStepType = GetStepQuestionTypeFromQuestion(question);

                    Dictionary<string, AvailableStepQuestion> stepTypeQuestions = null;
                    AvailableStepQuestion stepQuestion = null;
                    // Both dictionary lookups must succeed; a step type with no entry in the
                    // definition excludes the question without raising an error.
                    if (groupedQuestions.TryGetValue(questionStepType, out stepTypeQuestions) && stepTypeQuestions.TryGetValue(question.GetQuestionRecordID(), out stepQuestion))
                    {
                        var pair = new Tuple<AvailableStepQuestion, QuestionInformation>(stepQuestion, question);
                        allQs.Add(pair);
                    }
                }
            }

            // LINQ OrderBy is stable, so questions that share a DisplayOrder keep the order in
            // which the sections were walked.
            return allQs.OrderBy(x => x.Item1.DisplayOrder).ThenBy(x => x.Item2.IsDiffersBreakoutQuestion).ThenBy(x => x.Item2.DiffersBreakoutIndex).Select(x => x.Item2).ToList();
        }

        public static QuestionInformation FindFirstQuestionWithHardStop(StepSetInformation stepSet, out StepInformation stepForQuestion)
        {
            QuestionInformation result = null;
            QuestionInformation firstQuestion = null; // default to the first if no stepInfo has a hard stop
            StepInformation stepResult = null;
            StepInformation firstStepInfo = null; // default to the first stepInfo if no stepInfo has a hard stop
            // Step 0, the product-selection step, is skipped. A question's breakouts are checked
            // only when the question itself does not stop. If nothing stops, the first question of
            // the first other step is returned, and both results are null when no such question
            // exists.
            foreach (var stepInfo in stepSet.Steps)
            {
                if (stepInfo.ID != 0)
                {
                    foreach (var question in stepInfo.Questions)
                    {
                        if (firstQuestion == null)
                        {
                            firstQuestion = question;
                            firstStepInfo = stepInfo;
                        }

                        // if this question requires auto advance to stop, set it as the target step
                        if (BusinessLogicQandA.StopAtQuestionForAutoAdvance(question, true, false))
                        {
                            result = question;
                            stepResult = stepInfo;
                            // This break only leaves the question loop; the check after the loop
                            // leaves the step loop.
                            break;
                        }
                        else if (question.HasDiffersBreakoutQuestions)
                        {
                            foreach (var subQ in question.SubQuestions)
                            {
                                if (BusinessLogicQandA.StopAtQuestionForAutoAdvance(subQ, true, false))
                                {
                                    result = subQ;
                                    stepResult = stepInfo;
                                    break;
                                }
                            }

                            // The breakout loop's break does not reach the question loop, so the
                            // result is checked again here.
                            if (result != null)
                            {
                                break;
                            }
                        }
                    }

                    if (result != null)
                    {
                        break;
                    }
                }
            }

            if (result == null && firstQuestion != null)
            {
                result = firstQuestion;
                stepResult = firstStepInfo;
            }

            stepForQuestion = stepResult;
            return result;
        }
    }

    public class StepSetInformation
    {
        public StepSetInformation(AvailableStepSetInformation stepSetDefinition)
        {
            Steps = new List<StepInformation>();
            StepSetDefinition = stepSetDefinition;
        }

        public AvailableStepSetInformation StepSetDefinition { get; private set; }
        public List<StepInformation> Steps { get; private set; }

        /// <summary>
        /// Returns the step after the one with currentStepID, in list order. For example, with IDs
        /// [0, 3, 5], 3 gives 5 and 5 gives null. The collapsed step ID -2, an unknown ID and the
        /// last step all give null.
        /// </summary>
        public StepInformation GetNextStep(int currentStepID)
        {
            StepInformation result = null;

            if (currentStepID != -2)
            {
                bool next = false;
                foreach (var stepInfo in this.Steps)
                {
                    if (next)
                    {
                        result = stepInfo;
                        break;
                    }
                    else if (stepInfo.ID == currentStepID)
                    {
                        next = true;
                    }
                }
            }

            return result;
        }

        public StepInformation GetStepByID(int stepID)
        {
            // Returns the first step with that ID, or null.
            return Steps.FirstOrDefault(x => x.ID == stepID);
        }

        public StepInformation FindStepForQuestion(QuestionInformation question)
        {
            // Returns the first step that holds the question directly or as a breakout, or null.
            return Steps.FirstOrDefault(x => x.ContainsQuestion(question));
        }
    }

    public class StepInformation
    {
        /// <summary>
        /// ID of the step built from the product-selection section, which
        /// FindFirstQuestionWithHardStop skips.
        /// </summary>
        public const int PRODUCT_SELECTION_STEP_ID = 0;
        public const int STEP_NOT_FOUND_STEP_ID = -1;
        /// <summary>
        /// ID of the single step built from the collapse set; GetNextStep returns null for it.
        /// </summary>
        public const int SINGLE_COLLAPSED_STEP_ID = -2;

        public StepInformation(int id, string displayName, int displayOrder, AvailableStepInformation stepDefinition)
        {
            ID = id;
            DisplayName = displayName;
            DisplayOrder = displayOrder;
            StopType = StopTypeEnum.None;
            Questions = new List<QuestionInformation>();
            StepDefinition = stepDefinition;
        }

        public AvailableStepInformation StepDefinition { get; private set; }
        public int ID { get; set; }
        public string DisplayName { get; set; }
        public int DisplayOrder { get; set; }
        public StopTypeEnum StopType { get; set; }
        public List<QuestionInformation> Questions { get; private set; }

        /// <summary>
        /// Indicates that this step contains the question or set of question with diff breakouts is contained in the step.
        /// </summary>
        /// <param name="question"></param>
        /// <returns></returns>
        public bool ContainsQuestion(QuestionInformation question)
        {
            // First does a reference check against the step's own questions, then a lookup among
            // each question's breakouts, so asking for a breakout finds its parent's step.
            foreach (var q in this.Questions)
            {
                if ((object)q == (object)question)
                {
                    return true;
                }
                else if (q.SubQuestions != null && q.SubQuestions.Contains(question))
                {
                    return true;
                }
            }

            return false;
        }

        public void RefreshStepStopType()
        {
            // Questions added after building leave StopType unchanged until this method runs
            // again.
            var stype = StopTypeEnum.None;
            foreach (var q in this.Questions)
            {
                // Keeps the strictest stop type found; it starts at None for an empty step.
                stype = CommonFunctions.GetStricterStopType(stype, q.StopTypeIncludingSubQuestions);
            }

            this.StopType = stype;
        }
    }
}
