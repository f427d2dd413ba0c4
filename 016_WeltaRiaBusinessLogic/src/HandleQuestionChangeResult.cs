namespace WeltaRia.BusinessLogic
{
    public enum HandleQuestionChangeResult
    {
        /// <summary>
        /// AnswerApplied is 0 and so is the default.
        /// </summary>
        AnswerApplied,
        AnswerRejected,
        // 165's MullControlB names them.
        ValueChanged = AnswerApplied,
        Revert = AnswerRejected
    }
}
