namespace WeltaRia.BusinessLogic
{
    /// <summary>
    /// Types of grid dimensions.
    /// </summary>
    public enum AnswerGridDimensionTypes
    {
        /// <summary>
        /// Explicit values keep the meaning stable if members are reordered.
        /// </summary>
        None = 0,
        WindowCallSize = 1,
        WindowsetCallSize = 2,
        // Named by the configurator's screens (132).
        CallSize = 3,
        QuestionWindow = 4,
        QuestionWindowset = 5
    }
}
