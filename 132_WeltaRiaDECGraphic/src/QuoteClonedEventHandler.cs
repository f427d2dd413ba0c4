#region Using Directives


using WeltaRia.UI;

#endregion

namespace WeltaRia.DECGraphic
{
    /// <summary>
    /// Represents the method that handles the QuoteCloned event.
    /// </summary>
    public delegate void QuoteClonedEventHandler(object sender, QuoteClonedEventArgs e);
}
