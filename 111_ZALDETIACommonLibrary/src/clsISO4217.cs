// clsISO4217: missing from the first commit; written from its caller (the pricing trace rounds a price with it). ISO 4217
// minor units: a currency without a fraction has 0 decimals.
namespace ZALDETIA.CommonLibrary
{
    public static class clsISO4217
    {
        public const int CurrencyDecimalNoFraction = 0;
    }
}
