// clsQuoteFlag, used by FormQuoteFlagMessage and Form1.FormUpdates.
// A quote's follow-up flag and its message; fields, as the data access fills them by ref.
namespace WeltaRia
{
    public class clsQuoteFlag
    {
        public ZALDETIA.CommonLibrary.Quotation.QuoteFlags QuoteFlag;
        public string QuoteFlagMessage;
    }
}
