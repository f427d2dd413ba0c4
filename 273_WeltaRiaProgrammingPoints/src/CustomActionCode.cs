namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// Used by "BeforeCutomCommandDispatched" and "AfterCustomCommandDispatched" programming points
    /// </summary>
    public enum CustomActionCode
    {
        /// <summary>
        /// Members have no explicit values, so inserting one in the middle renumbers every member
        /// after it.
        /// </summary>
        Default,
        NoAction,
        CreateQuote,

        /// <summary>
        /// Reserved
        /// </summary>
        CopyQuote,

        /// <summary>
        /// Reserved
        /// </summary>
        CreatePO,

        /// <summary>
        /// Causes lines to reload from PostQuote and QSBackup, as well as markes Quote dirty. Should be used to trick Paradigm update into updating a quote
        /// </summary>
        RefreshLinesAndMarkQuoteDirty,
        /// <summary>
        /// Appended last so the numeric values of earlier members stay the same.
        /// </summary>
        CloseQuote,
        // Named by 009 (Form1).
        CloseCurrentQuote = CloseQuote + 1, ContinueDefault, ContinueProcessing, CreateChild, CreateParent, PerformCheckForCanOpenQuoteAndCallNewQuote, PerformCheckForCanOpenQuoteAndCallNewQuoteUsingClone, RefreshLinesForCurrentQuote, StopDefault
    }
}
