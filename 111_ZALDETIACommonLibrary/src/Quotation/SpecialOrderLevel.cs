/*
 * Whether a special order applies per line item (0) or per quote (1).
 */
namespace ZALDETIA.CommonLibrary.Quotation
{
    public enum SpecialOrderLevel
    {
        LineItem,
        Quote
    }
}
