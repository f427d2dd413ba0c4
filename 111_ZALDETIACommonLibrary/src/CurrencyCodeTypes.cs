// CurrencyCodeTypes: missing from the first commit; written from its callers. The currency of a client; stored as its integer.
namespace ZALDETIA.CommonLibrary
{
    public enum CurrencyCodeTypes
    {
        US,
        CDN,
        USD = US,
        Canada = CDN
    }
}
