/*
 * Checks a loaded window group and fails every question that shows more than one visible answer
 * but none with the backend name "Unanswered". The window-group overload walks each windowset,
 * each window in it, each question group and each question. For each offending question it adds
 * one report line to a shared StringBuilder and one failure to the count. The header lines are
 * written only before the first failure, so a conforming group returns an empty message. The other
 * overload always throws.
 */
using ZALDETIA.CommonLibrary.PKConformanceRules;
using WeltaRia;
using WeltaRia.Data;
using System;
using System.Data.SqlClient;
using System.Text;
using System.Windows;
using System.Windows.Forms;

namespace PKConformanceRulesLibrary
{
    public class ConfigurationHasNoUnansweredQAWorkflow : ARunPKConformanceRule
    {
        public override PKEnvironment Environment { get; set; }
        public override PKConformanceRule ConformanceRule { get; set; }

        /// <summary>
        /// Throws unconditionally, so callers must use the window-group overload for this rule.
        /// </summary>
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

            for (int x = 0; x < windowGroup.WindowSets.Count; x++)
            {
                AWindowset windowset = windowGroup.WindowSets[x];
                for (int y = 0; y < windowset.Windows.Count; y++)
                {
                    foreach (QuestionGroup questionGroup in windowset.Windows[y].QuestionGroups)
                    {
                        foreach (Question question in questionGroup.Questions)
                        {
                            var answerlist = question.GetVisibleAnswers();
                            // Questions with zero or one visible answer are never checked; e.g.
                            // visible answers Red, Blue, Green with no "Unanswered" gives one
                            // failure.
                            if (answerlist.Count > 1)
                            {
                                bool found = false;
                                foreach (Answer answer in answerlist)
                                {
                                    // Exact, case-sensitive match on BackendName, so "unanswered"
                                    // does not count.
                                    if (answer.BackendName == "Unanswered")
                                    {
                                        found = true;
                                        break;
                                    }
                                }

                                // No deduplication: a question reached through several windows is
                                // reported and counted each time it is reached.
                                if (!found)
                                {
                                    if (messageBuilder.Length == 0)
                                    {
                                        messageBuilder.AppendLine(Strings.TheFollowingQuestionsHaveAvailableAnswersButNoUnansweredOption);
                                        messageBuilder.AppendLine();
                                        messageBuilder.AppendLine(Strings.QuestionGroupQuestionAvailableAnswers);
                                        messageBuilder.AppendLine();
                                    }

                                    // The last field is the number of visible answers, e.g. "Frame
                                    // - Colour - 3".
                                    messageBuilder.AppendLine(questionGroup.Name + " - " + question.DisplayName + " - " + answerlist.Count);
                                    ++failedRecordCount;
                                }
                            }
                        }
                    }
                }
            }

            message = messageBuilder.ToString();
            return failedRecordCount == 0;
        }
    }
}
