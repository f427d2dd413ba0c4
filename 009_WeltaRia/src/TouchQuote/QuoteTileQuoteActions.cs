/*
 * Actions a quote tile can trigger; OpenMenu is first and so is the default.
 */
namespace WeltaRia.TouchQuote
{
    internal enum QuoteTileQuoteActions
    {
        OpenMenu,
        Open,
        EditHeader,
        Submit,
        Copy,
        Forms,
        Remove,
        Discount,
        StarterQuote,
        ShowQuoteDetails
    }
}
