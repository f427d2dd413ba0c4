// clsQuoteFlag: missing from the first commit; written from its callers (FormQuoteFlagMessage, Form1.FormUpdates).
// A quote's follow-up flag and its message; fields, as the data access fills them by ref.
namespace WeltaRia
{
    public class clsQuoteFlag
    {
        public ZALDETIA.CommonLibrary.Quotation.QuoteFlags QuoteFlag;
        public string QuoteFlagMessage;
    }
}
