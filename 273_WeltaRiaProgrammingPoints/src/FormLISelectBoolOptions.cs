namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// Used by the "BeforeShowLineItemSelectForm" and "AfterLineItemSelectFormSearch" programming points
    /// </summary>
    public enum FormLISelectBoolOptions
    {
        /// <summary>
        /// Members are used as array indexes, from 0 up to Count minus one.
        /// </summary>
        ShowAddIndex,
        ShowEditIndex,
        ShowRemoveIndex,
        ShowCheckIndex,
        ShowQuoteNameIndex,
        ShowOrderIndex,
        ShowAddBlankReturnLineIndex,
        ShowTemplateOptionsIndex,

        /// <summary>
        /// Must stay last; its value equals the number of options, here 8.
        /// </summary>
        Count
    }
}
