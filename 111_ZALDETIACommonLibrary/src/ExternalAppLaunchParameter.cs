// A value handed to an external program that the configuration launches.
namespace ZALDETIA.CommonLibrary
{
    public enum ExternalAppLaunchParameter
    {
        None = 0,
        QuoteNumber,
        UserQuoteNumber,
        ExternalQuoteID,
        QuoteIntegrationID,
        ClientID,
        CompanyID,
        CusmtomerID,
        UserID,
        Username,
        LineItemNumber,
        DisplayLineItemNumber,
        ShippingLocation,
        NONE = None,
        SelectedLineNumber = LineItemNumber,
        SelectedLineDisplayNumber = DisplayLineItemNumber
    }
}
