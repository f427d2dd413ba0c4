// The customer pricing options of a line: flags, tested with &.
using System;

namespace ZALDETIA.CommonLibrary.Quotation
{
    [Flags]
    public enum CustomerPricingOptions
    {
        Standard = 0,
        IgnoreProfiles = 1,
        MarkupPctSetByConfigurator = 2, Default = Standard,
        // Named by 078 (CenterpointQuoteControls).
        UsePricingOptions = Standard, IgnorePricingOptions = IgnoreProfiles,
        // Named by 233's pricing global changes, which combine the options as flags: none set, and the pricing profile flag.
        None = Standard, PricingProfile = 4,
        // Named by 232's pricing worksheet (a percentage given together with an amount).
        PercentageWithAmount = 8
    }
}
