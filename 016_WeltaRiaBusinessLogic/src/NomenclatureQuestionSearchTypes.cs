namespace WeltaRia.BusinessLogic
{
    /// <summary>
    /// Enum - question search type.
    /// </summary>
    public enum NomenclatureQuestionSearchTypes
    {
        /// <summary>
        /// Answered only, or all multi-choice questions.
        /// </summary>
        AnsweredMultiChoice,
        AllMultiChoice
    }
}
