/*
 * Lists the tabs that can be chosen as the default, with suffixed aliases that share each original
 * member's value.
 */
namespace WeltaRia
{
    public enum GraphicDecDefaultTabOptions
    {
        Unit,
        Pricing,
        CustomerPricing,
        Dimensions,
        Description,
        Performance,
        Preferences,
        Promotions,
        CustomTab1,
        CustomTab2,
        // Named by the configurator's screens (132).
        Custom1Tab = CustomTab1,
        Custom2Tab = CustomTab2,
        CustomerPricingTab = CustomerPricing,
        DescriptionTab = Description,
        PerformanceTab = Performance,
        PreferencesTab = Preferences,
        PricingTab = Pricing,
        PromotionsTab = Promotions
    }
}
