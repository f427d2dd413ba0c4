namespace WeltaRia.ProgrammingPoints
{
    public enum WarrantyUpdateContext
    {
        /// <summary>
        /// Standard is zero, the default context.
        /// </summary>
        Standard,
        ForServiceQuote,
        ForParentOfServiceQuote,
        ForQuote = Standard
    }
}
