// When the vendor-independent pricing of a line item master may change.
namespace ZALDETIA.CommonLibrary.Quotation
{
    public enum AllowVendorIndependentPricingChanges
    {
        Never = 0,
        OrderedVendorQuotesOnly = 1,
        Always = 2,
        Disabled = Never,
        EnabledStyleCodeAndLine = 3,
        // Named by 152's helpers (ZALDETIA.HelperClasses).
        OnWithVendorParts = 4,
        // Named by 078 (CenterpointQuoteControls).
        AllowAllVendorChanges = 5,
        // Members the business logic names (appended).
        NoDependentVendorPricing = 6,
        // Named by 009 (WeltaRia.ClientApplication).
        Standard = 7,
        // Named by 009 (Form1).
        CompanyPreferenceDriven = 8, EnterPricing, ShowAll, Yes_AllowManufacturerToChangeAllVendorPrices,
        // Named by 009 (Form1.CreateAlternateAndCopy).
        IntegratedAltsOnly = 12
    }
}
