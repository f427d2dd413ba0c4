// Which address a quote's e-mail or fax goes to by default.
namespace ZALDETIA.CommonLibrary
{
    public enum EmailAddressOptions
    {
        None = 0,
        Contact,
        ShipTo,
        ClientBillingEmail,
        ClientShippingEmail,
        ClientOrderAcknowledgement,
        ImportedQuoteContactEmail,
        ClientBillingFax,
        ClientInformationFax,
        CurrentUserFax,
        ClientShippingFax,
        ContactPrimaryEmail = Contact,
        UseShipTo = ShipTo
    }
}
