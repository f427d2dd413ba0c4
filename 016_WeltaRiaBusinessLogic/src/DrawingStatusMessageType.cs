namespace WeltaRia.BusinessLogic
{
    /// <summary>
    /// Drawing status message type.
    /// Each enum value stands for a message.
    /// ProductSelection: 'Select a ...'
    /// ProductSelectionAdditional: 'Select any remaining ...'
    /// ProductSelectionComplete: 'Selection Complete'
    /// Dimensions: 'Enter ...'
    /// DimensionsAdditional: 'Enter any remaining ...'
    /// DimensionsComplete: 'Dimensions Complete'
    /// Questions: 'Enter ...'
    /// QuestionsAdditional: 'Enter any remaining ...'
    /// SpecialOrderCannotBeDisplayed: 'Special Order Cannot be Displayed'
    /// </summary>
    public enum DrawingStatusMessageType
    {
        /// <summary>
        /// The order follows the summary above: each section has a prompt, then an "any remaining"
        /// prompt, then a complete state.
        /// </summary>
        ProductSelection,
        ProductSelectionAdditional,
        ProductSelectionComplete,
        Dimensions,
        DimensionsAdditional,
        DimensionsComplete,
        Questions,
        QuestionsAdditional,
        SpecialOrderCannotBeDisplayed,
        // Named by the configurator's drawing (132).
        NotRenderable_HeadMullion
    }
}
