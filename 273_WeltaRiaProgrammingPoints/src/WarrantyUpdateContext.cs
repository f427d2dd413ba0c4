/*
 * Warranty update contexts: Standard 0, ForServiceQuote 1, ForParentOfServiceQuote 2, and
 * ClonedLineItem 4.
 */
namespace WeltaRia.ProgrammingPoints
{
    public enum WarrantyUpdateContext
    {
        Standard,
        ForServiceQuote,
        ForParentOfServiceQuote,
        /// <summary>
        /// Shares value 0 with Standard, so the two compare equal and ToString may print either
        /// name.
        /// </summary>
        ForQuote = Standard,
        // Named by 152's helpers (ZALDETIA.HelperClasses).
        ClonedLineItem = 4
    }
}
