/*
 * Internal enum of quote-note locations; implicit values 0–7 follow declaration order, so
 * reordering renumbers them.
 */
namespace ZALDETIA.ApplicationConfiguration
{
    internal enum QuoteNoteVisibility
    {
        QuoteAndLineItem,
        Quote,
        LineItem,
        VerificationTab,
        QuoteAndVerificationTabs,
        LineItemAndVerificationTab,
        AllLocations,
        QuoteAndLineItemAndVerificationTabs
    }
}
