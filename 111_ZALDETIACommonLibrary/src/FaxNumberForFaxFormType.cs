// FaxNumberForFaxFormType: whose fax number the fax form offers.
namespace ZALDETIA.CommonLibrary
{
    public enum FaxNumberForFaxFormType
    {
        Client = 0,
        ClientShippingAddress = 1,
        ClientShipAddress = ClientShippingAddress,
        ClientShipToContact = 2,
        ClientShipTo = ClientShippingAddress,
        ClientMain = Client,
        CurrentUser = 3,
        Preference = 4,
        // Members the business logic names (appended).
        ShipToLocation = 5,
        ShippingBranch = 6,
        User = 7
    }
}
