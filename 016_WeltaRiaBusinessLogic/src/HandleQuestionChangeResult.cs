/*
 * Two outcomes of a question change: the answer is applied or rejected.
 */
namespace WeltaRia.BusinessLogic
{
    public enum HandleQuestionChangeResult
    {
        AnswerApplied,
        AnswerRejected
    }
}
