// CurrencyCodeTypes: the currency of a client; stored as its integer.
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
