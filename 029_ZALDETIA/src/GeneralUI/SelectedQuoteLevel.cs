namespace ZALDETIA.GeneralUI {
    /// <summary>
    /// Quote is the default value, so an unset level means quote level.
    /// </summary>
    public enum SelectedQuoteLevel { 
        Quote,
        LineItem,
        // Named by 009 (FormLISelect): the quote (header) and line levels under their names there.
        HEADERDATA = Quote, LINE = LineItem
    }
}
