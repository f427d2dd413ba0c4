namespace WeltaRia.DECGraphic
{
    /// <summary>
    /// Controls how the configurator scrolls to display the selected question.
    /// </summary>
    internal enum QuestionSelectedScrollBehavior
    {
        /// <summary>
        /// The default scroll behavior is to determine if the question is already in view and do nothing if it is.
        /// If the question is not in view, it will be scrolled into view using a BringIntoView method on the widget
        /// that displays that question, if there is one.
        /// </summary>
        BringIntoView,

        /// <summary>
        /// The question will be moved as close to the middle of the window as possible.
        /// </summary>
        ScrollToMiddle,

        /// <summary>
        /// If the question is in the bottom half of the window at the time of the request, it will be moved
        /// as close to the middle of the window as possible.
        /// </summary>
        ScrollToMiddleIfInBottomHalf,

        /// <summary>
        /// If the question is in the top half of the window at the time of the request, it will be moved
        /// as close to the middle of the window as possible.
        /// </summary>
        ScrollToMiddleIfInTopHalf,
        // Named by the configurator's screens (132).
        DoNotMove = 4,
        TryAutoFocus = 5
    }
}
