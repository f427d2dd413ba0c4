// clsISO4217, used by the pricing trace to round a price. ISO 4217 minor units: a currency without a fraction has 0
// decimals.
namespace ZALDETIA.CommonLibrary
{
    public static class clsISO4217
    {
        public const int CurrencyDecimalNoFraction = 0;
    }
}
