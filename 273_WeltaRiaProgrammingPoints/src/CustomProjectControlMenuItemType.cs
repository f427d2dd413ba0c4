namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// Used by the "ProvideCustomProjectControlMenu" programming point.
    /// Tells what type of menu item to provide.
    /// </summary>
    public enum CustomProjectControlMenuItemType
    {
        /// <summary>
        /// Unknown type. Do not use.
        /// </summary>
        Unknown,

        /// <summary>
        /// Adds options to menu that shows when you click on the Quote Name. Useful if you want to control what options are shown.
        /// </summary>
        QuoteName,
        // Named by 009 (the project tree/grid custom menu items).
        ProjectControlTree, Quote, NewQuoteFromQuote
    }
}
