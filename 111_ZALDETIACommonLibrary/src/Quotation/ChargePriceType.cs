// How a charge's price is given: a flat amount (the default) or a fraction of the total.
namespace ZALDETIA.CommonLibrary.Quotation
{
    public enum ChargePriceType
    {
        flat = 0,
        pct = 1,
        Percent = pct,
        Price = flat,
        // Named by 078 (CenterpointQuoteControls).
        FlatFee = flat
    }
}
