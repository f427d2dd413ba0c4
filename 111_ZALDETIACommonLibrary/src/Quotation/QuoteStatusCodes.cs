// The status code constants of the quote (class Quote, named as the callers name it): acIGNORE marks a PO status code
// as not yet set, below the real codes, which start at 0.
namespace ZALDETIA.CommonLibrary.Quotation
{
    public static class Quote
    {
        public const int acIGNORE = -1;
    }
}
