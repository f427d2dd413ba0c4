namespace DorroTo.LineItemControl
{
    using System.Windows;

    /// <summary>
    /// Interface for Custom Line Item Controls
    /// </summary>
    public interface ICustomLineItemControl
    {
        /// <summary>
        /// Property returning a reference to the display data
        /// </summary>
        LineItemDisplayData LineItemInformation { get; set; }
        /// <summary>
        /// Read-only here, so the control alone decides whether an expander button is shown; a
        /// consumer of this interface can test it but cannot switch it on or off.
        /// </summary>
        bool ShowExpanderButton { get; }

        /// <summary>
        /// Called to clear the data items in the control
        /// </summary>
        void ClearData();

        /// <summary>
        /// Called to refresh the control
        /// </summary>
        /// <param name="state">Information on the state the control is being requested; e.g. Excel Export - which can be handled
        /// differently</param>
        void RenderDataFull(bool clearExistingControls, UIElement parentContainer, Visibility state);
    }
}
