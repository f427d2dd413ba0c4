namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// Used by the "BeforeShowLineItemSelectForm" and "AfterLineItemSelectFormSearch" programming points
    /// </summary>
    public enum FormLISelectStringOptions
    {
        TitleIndex,
        FormDescriptionIndex,
        IDNumberIndex,

        /// <summary>
        /// Must stay last; it gives the option count, here 3.
        /// </summary>
        Count
    }
}
