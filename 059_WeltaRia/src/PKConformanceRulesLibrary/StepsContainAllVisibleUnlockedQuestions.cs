/*
 * Checks that each step set reported by the data access covers the window group's generated
 * question-and-answer questions. Differs-breakout questions are not checked, and neither are
 * locked questions that lack an unlocked sub-question. The window-group overload builds the
 * sections once through GetQuestionSectionsForWindowGroup. For each step set it then calls
 * GetUnlockedQuestionsNotInStepSet, which compares all enumerated questions against the questions
 * of that set's active steps. Every missing question becomes one failure and one message line
 * naming the step set, section and question text. The overload without a window group throws, so
 * the rule needs a loaded window group.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.PKConformanceRules;
using WeltaRia;
using WeltaRia.BusinessLogic;
using WeltaRia.Data;

namespace PKConformanceRulesLibrary
{
    public class StepsContainAllVisibleUnlockedQuestions : ARunPKConformanceRule
    {
        public override PKEnvironment Environment { get; set; }
        public override PKConformanceRule ConformanceRule { get; set; }

        public override bool Conforms(out string message, out int failedRecordCount)
        {
            //This override will normally be called when no parent configuration has been opened in P+
            //For the scope of this conformance rule, this override should never be used
            //If this conformance rule goes beyond the configuration level, then it will be necessary to override Conforms(out string message, out int failedRecordCount) and clear child configuration's database caches then open them in memory
            throw new Exception(Strings.TheConformanceRuleIsNotSupportedInThisContext);
        }

        public override bool Conforms(AWindowGroup windowGroup, out string message, out int failedRecordCount)
        {
            message = string.Empty;
            failedRecordCount = 0;

            StringBuilder messageBuilder = new StringBuilder();
            // The explicit cast throws InvalidCastException if the group's DataAccess does not
            // implement IAppDataAccess.
            IAppDataAccess dataAccess = (IAppDataAccess)windowGroup.DataAccess;
            var stepSetNames = dataAccess.GetStepSetNames();

            // Without step sets there is nothing to compare, so the rule conforms with an empty
            // message before any sections are built.
            if (stepSetNames.Count == 0)
            {
                return true; //no steps
            }

            var tolerance = CommonFunctions.GetTolerance(MeasurementTypesFractionTolerance.SixtyFour);
            var numericDisplayParameters = new NumericDisplayParameters(dataAccess.BackendMeasurementType, dataAccess.BackendMeasurementType, tolerance);
            // Sections are generated once and reused for every step set below.
            var sections = GetQuestionSectionsForWindowGroup(windowGroup);

            if (sections.Count == 0)
            {
                return true; //no questions
            }

            foreach (var name in stepSetNames)
            {
                List<QuestionSectionInformation.QuestionInformationWithParents> missingQuestions = GetUnlockedQuestionsNotInStepSet(sections, name.ID, dataAccess);

                if (missingQuestions.Count != 0)
                {
                    // Each missing question adds one failure and one line, so a question absent
                    // from two step sets counts twice.
                    failedRecordCount += missingQuestions.Count;

                    foreach (var missingQuestionWithParents in missingQuestions)
                    {
                        // The header is written once for the whole message, not once per step set.
                        if (messageBuilder.Length == 0)
                        {
                            messageBuilder.AppendLine(Strings.StepsMissingQuestionsMessageHeader);
                            messageBuilder.AppendLine();
                        }

                        string section = missingQuestionWithParents.ParentSection.SectionName;
                        // The reported section is the immediate parent's name unless the top-level
                        // parent is a Category section; e.g. a question in subsection Glass under
                        // category Options is reported under Options.
                        if (missingQuestionWithParents.TopLevelParentSection.SectionType == QuestionSectionType.Category)
                        {
                            section = missingQuestionWithParents.TopLevelParentSection.SectionName;
                        }

                        // Format arguments, in order: step-set name, chosen section name, question
                        // text.
                        messageBuilder.AppendLine(string.Format(Strings.StepsMissingQuestionsMessageLine, name.Name, section, missingQuestionWithParents.Question.QuestionText));
                    }
                }
            }

            message = messageBuilder.ToString();
            return failedRecordCount == 0;
        }

        /// <summary>
        /// Builds the group's question-and-answer sections: it determines the selected objects and
        /// visual indicators from the group, then passes them with empty preference and mapping
        /// collections to GenerateDECModeQandA.
        /// </summary>
        private static List<QuestionSectionInformation> GetQuestionSectionsForWindowGroup(AWindowGroup windowGroup)
        {
            List<Guid> windowsSelections, quantitiesSelections, suffixes, priceBreaks;
            WindowList windows;
            MullList mainMulls, subMulls;
            BusinessLogicQandA.DetermineSelectedObjects(false, windowGroup, null, out windowsSelections, out quantitiesSelections, out windows, out suffixes, out mainMulls, out priceBreaks, out subMulls);

            Dictionary<Guid, VisualIndicator> visualIndicatorParts;
            Dictionary<AWindow, VisualIndicator> visualIndicatorWindows;
            Dictionary<AWindowset, VisualIndicator> visualIndicatorWindowSets;
            BusinessLogicQandA.DetermineVisualIndicators(out visualIndicatorParts, out visualIndicatorWindows, out visualIndicatorWindowSets, windows, mainMulls, subMulls);

            var preferencesForWindowIDList = new Dictionary<string, ZALDETIA.CommonLibrary.Preferences.clsPreferences>();
            var preferencesForObjectCategoryList = new Dictionary<string, ZALDETIA.CommonLibrary.Preferences.clsPreferences>();
            var numericDisplayParameters = new NumericDisplayParameters(windowGroup.DataAccess.BackendMeasurementType, windowGroup.DataAccess.BackendMeasurementType, CommonFunctions.GetTolerance(MeasurementTypesFractionTolerance.SixtyFour));
            bool specialOrderApproved = false;
            // The special-order flag comes only from the first mull window group and stays false
            // when there is none.
            if (windowGroup.aMullWindowGroups != null && windowGroup.aMullWindowGroups.Count != 0)
            {
                specialOrderApproved = windowGroup.aMullWindowGroups[0].OnceSpecialOrderApproved;
            }

            return BusinessLogicQandA.GenerateDECModeQandA(new GenerateDecModeQandAParams(windowsSelections, windows, windowGroup, preferencesForWindowIDList, preferencesForObjectCategoryList, new Dictionary<int, Guid>(), false, quantitiesSelections, new Dictionary<Guid, Dictionary<int, Guid>>(),
                numericDisplayParameters, new Dictionary<Guid, Dictionary<Guid, Guid>>(), new List<Guid>(), visualIndicatorWindows, visualIndicatorParts, mainMulls, subMulls, new Dictionary<int, Guid>(), new Dictionary<int, Guid>(), -1, new Dictionary<Guid, Dictionary<Guid, Guid>>(), new Dictionary<Guid, Dictionary<Guid, Guid>>(),
                windowGroup.DataAccess.UserObject, specialOrderApproved, false, false, true, true, true));
        }

        /// <summary>
        /// Returns, in enumeration order, each question from the sections that no active step of
        /// the given step set contains, skipping differs-breakout questions and fully locked
        /// questions.
        /// </summary>
        private static List<QuestionSectionInformation.QuestionInformationWithParents> GetUnlockedQuestionsNotInStepSet(List<QuestionSectionInformation> sections, int stepSetID, IAppDataAccess dataAccess)
        {
            //get visible questions for step
            AvailableStepSetInformation availableStepSetInformation = dataAccess.GetStepSetInformation(stepSetID);
            List<QuestionInformation> visibleQuestionsInStepSet = new List<QuestionInformation>();
            // The questions of all active steps are flattened into one list for the membership
            // test below.
            StepSetInformation stepsInformation = StepHelper.GetActiveStepsFromQandA(sections, availableStepSetInformation, false, (HashSet<QuestionInformation>)null);
            foreach (var step in stepsInformation.Steps)
            {
                visibleQuestionsInStepSet.AddRange(step.Questions);
            }

            var result = new List<QuestionSectionInformation.QuestionInformationWithParents>();
            var allSectionQuestions = QuestionSectionInformation.EnumerateQuestionsWithParents(sections);
            foreach (var sectionQuestion in allSectionQuestions)
            {
                if (sectionQuestion.Question.IsDiffersBreakoutQuestion)
                {
                    continue;
                }

                if (sectionQuestion.Question.IsLocked)
                {
                    // A locked question is still checked when at least one sub-question is
                    // unlocked; with null, empty or all-locked sub-questions it is skipped.
                    if (sectionQuestion.Question.SubQuestions == null ||
                        sectionQuestion.Question.SubQuestions.Any((x => !x.IsLocked)) == false)
                    {
                        continue;
                    }
                }

                // List.Contains scans the flattened list, so each check costs time proportional to
                // the number of step questions.
                if (!visibleQuestionsInStepSet.Contains(sectionQuestion.Question))
                {
                    result.Add(sectionQuestion);
                }
            }

            return result;
        }
    }
}
