namespace WeltaRia
{
    /// <summary>
    /// Unit is zero, so an unset value selects the Unit tab.
    /// </summary>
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
        CustomTab2
    }
}
