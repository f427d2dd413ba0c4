namespace WeltaRia.DECGraphic.Steps
{
    /// <summary>
    /// Identifies the ways in which questions are display in "step" mode or
    /// the DEC alt config.
    /// </summary>
    public enum StepsQuestionDisplayType
    {
        /// <summary>
        /// Question that should not have predefined answers, instead they are
        /// presented in a text box where the contractor can input an number
        /// that must be within a specified range.
        /// </summary>
        FreeTextNumeric,

        /// <summary>
        /// Question that should be displayed using groupings of large icons.
        /// </summary>
        MultiChoiceLargeIcons,

        /// <summary>
        /// Question that should be displayed using groupings of small icons.
        /// </summary>
        MultiChoiceSmallIcons,

        /// <summary>
        /// Question that should be displayed in a dropdown format.
        /// </summary>
        MultiChoiceDropDown,

        /// <summary>
        /// Question that should be displayed using radio buttons.
        /// </summary>
        MultiChoiceRadioButtons
    }
}
