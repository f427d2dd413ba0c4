// What becomes of a vendor line's vendor-independent (dealer-set) pricing when the vendor quote is edited or merged
// back (used by the reset prompt and preference, the edit requests and the dealer/vendor merge). Names that the callers
// use for the same choice stand as aliases.
namespace ZALDETIA.CommonLibrary
{
    public enum IndependentPricingOptions
    {
        NoChange = 0,
        ResetPricing = 1,
        NoChangesToNeither = ResetPricing,
        ResetModifiedPricingOnly = 2,
        UpdateCustomerPriceToList = ResetModifiedPricingOnly,
        ResetModifiedPricingRetainOriginatingVendorPricing = 3,
        UpdateBothPricesToList = ResetModifiedPricingRetainOriginatingVendorPricing,
        KeepCustomPricingOnlyForLIM = 4,
        KeepIndependentPricing = KeepCustomPricingOnlyForLIM,
        NewUpdate = 5,
        NewRetain = 6,
        Ignore = 7,
        AlwaysRemove = 8,
        AlwaysKeep = 9,
        AlwaysKeepCustom = 10
    }
}
