namespace WeltaRia.BusinessLogic
{
    /// <summary>
    /// Specifies the stage of question answering in which a window question should appear.
    /// </summary>
    internal enum GlobalChangeQuestionStages
    {
        /// <summary>
        /// The member order follows the order in which the stages appear.
        /// </summary>
        WindowBeforeGrilles,
        GrilleApp,
        GrilleAppQuestion,
        GrillePattern,
        GrillePatternQuestion,
        WindowAfterGrilles,
        Wrapping
    }
}
