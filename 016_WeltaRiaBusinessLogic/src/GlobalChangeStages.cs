namespace WeltaRia.BusinessLogic
{
    /// <summary>
    /// The stages of global change iteration.
    /// QuestionsBeforeGrilles = window questions that occur before the grill tab
    /// Grilles = grill tab
    /// QuestionsAfterGrilles = window questions that occur after the grill tab
    /// Wrapping = wrapping tab
    /// </summary>
    internal enum GlobalChangeStages
    {
        /// <summary>
        /// The member order is the order of iteration: questions before grilles, then grilles, then
        /// questions after grilles, then wrapping.
        /// </summary>
        WindowQuestionsBeforeGrilles,
        Grilles,
        WindowQuestionsAfterGrilles,
        Wrapping
    }
}
