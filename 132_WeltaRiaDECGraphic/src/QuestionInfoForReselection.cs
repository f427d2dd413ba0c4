/*
 * Captures, from a question control, its question info, its parent section's name and whether that
 * section is of the Dimensions type.
 */
using WeltaRia.BusinessLogic;

namespace WeltaRia.DECGraphic
{
    public class QuestionInfoForReselection
    {
        public QuestionInformation QuestionInformation;
        public QuestionInformation ParentQuestionInformation;
        public bool SectionIsDimensions;
        public string SectionHeaderText;

        public QuestionInfoForReselection(QuestionControlWPF QuestionControl)
        {
            QuestionInformation = QuestionControl.QuestionInfo;

            QuestionHeaderControlWPF oSection = QuestionControl.ParentSection;
            SectionIsDimensions = oSection.QuestionSectionInformation.SectionType == QuestionSectionType.Dimensions;
            SectionHeaderText = oSection.QuestionSectionInformation.SectionName;

            // For a differs-breakout question, the controls of the same section are scanned for
            // one whose DiffersBreakoutQuestions contains this control; the last match wins, and
            // with no match ParentQuestionInformation stays null.
            if (QuestionInformation.IsDiffersBreakoutQuestion)
            {
                foreach (QuestionControlWPF oQuestionControl in oSection.GetQuestionControls())
                {
                    if ((oQuestionControl.DiffersBreakoutQuestions != null) && (oQuestionControl.DiffersBreakoutQuestions.Contains(QuestionControl)))
                    {
                        ParentQuestionInformation = oQuestionControl.QuestionInfo;
                    }
                }
            }
        }

    }
}
