/*
 * Carries the window group, question group, question and answer in play when custom logic runs
 * after an answer is selected, plus settable members the logic can fill in. The four context
 * members are set only by a constructor, and the second constructor copies them from a before-step
 * object so the same context passes from the before step to the after step.
 */
using ZALDETIA.CommonLibrary;

namespace WeltaRia
{
	public class AfterRunCustomLogicForAnswerSelectionParameters
	{
        public AfterRunCustomLogicForAnswerSelectionParameters(
            AWindowGroup windowGroup, QuestionGroup questionGroup, Question question, Answer answer)
        {
            WindowGroup = windowGroup;
            CurrentQuestionGroup = questionGroup;
            CurrentQuestion = question;
            CurrentAnswer = answer;
        }

        /// <summary>
        /// Reads four properties from beforeParams, so a null argument throws
        /// NullReferenceException; the settable members keep their defaults of null or false.
        /// </summary>
        public AfterRunCustomLogicForAnswerSelectionParameters(BeforeRunCustomLogicForAnswerSelectionParameters beforeParams)
        {
            WindowGroup = beforeParams.WindowGroup;
            CurrentQuestionGroup = beforeParams.CurrentQuestionGroup;
            CurrentQuestion = beforeParams.CurrentQuestion;
            CurrentAnswer = beforeParams.CurrentAnswer;
        }

        #region Properties

        public AWindowGroup WindowGroup { get; private set; }
        public QuestionGroup CurrentQuestionGroup { get; private set; }
        public Question CurrentQuestion { get; private set; }
        public Answer CurrentAnswer { get; private set; }
        public string CustomSettings { get; set; }
        public bool CustomLogicCompleted { get; set; }
        public string ErrorMessage { get; set; }
        public bool RefreshUI { get; set; }

        #endregion
    }
}
