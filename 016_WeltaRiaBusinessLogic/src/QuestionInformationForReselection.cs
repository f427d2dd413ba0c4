/*
 * Builds a reselection record that ties a question to the section that holds it, to its parent
 * question when it is a differs breakout, and to whether that section is a dimensions section. One
 * constructor finds these values by searching a section tree for the same question instance, while
 * the other takes them directly from the caller.
 */
using System.Collections.Generic;

namespace WeltaRia.BusinessLogic
{
    public class QuestionInformationForReselection
    {
        public QuestionInformationForReselection(QuestionInformation selectedQuestion, List<QuestionSectionInformation> sections)
        {
            SelectedQuestion = selectedQuestion;

            var selectedQuestionPossibilities = QuestionSectionInformation.EnumerateQuestionsForReselect(sections);

            foreach (var nextQ in selectedQuestionPossibilities)
            {
                // Casting to object forces a reference comparison, so only the very same instance
                // matches; if none does, ParentQuestion, QuestionSection and SectionHeaderText
                // stay null and SectionIsDimensions stays false.
                if ((object)nextQ.SelectedQuestion == (object)SelectedQuestion)
                {
                    ParentQuestion = nextQ.ParentQuestion;
                    SectionIsDimensions = nextQ.SectionIsDimensions;
                    SectionHeaderText = nextQ.SectionHeaderText;
                    QuestionSection = nextQ.QuestionSection;

                    break;
                }
            }
        }

        public QuestionInformationForReselection(QuestionInformation selectedQuestion, QuestionInformation parentQuestion, QuestionSectionInformation questionSection)
        {
            SelectedQuestion = selectedQuestion;
            ParentQuestion = parentQuestion;
            // The dimensions flag and the header text are both read from the section, so
            // questionSection cannot be null here.
            SectionIsDimensions = questionSection.SectionType == QuestionSectionType.Dimensions;
            SectionHeaderText = questionSection.SectionName;
            QuestionSection = questionSection;
        }

        public QuestionInformation SelectedQuestion { get; set; }
        public QuestionInformation ParentQuestion { get; set; }
        public bool SectionIsDimensions { get; set; }
        public string SectionHeaderText { get; set; }
        public QuestionSectionInformation QuestionSection { get; set; }
    }
}
