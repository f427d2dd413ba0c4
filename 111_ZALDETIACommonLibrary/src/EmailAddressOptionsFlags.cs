// The set of addresses that a quote's e-mail or fax may be sent to.
namespace ZALDETIA.CommonLibrary
{
    [System.Flags]
    public enum EmailAddressOptionsFlags
    {
        None = 0,
        Contact = 1,
        ClientBillingEmail = 2,
        ClientShippingEmail = 4,
        ClientOrderAcknowledgement = 8,
        ImportedQuoteContactEmail = 16,
        ClientPrimaryEmail = Contact,
        All = Contact | ClientBillingEmail | ClientShippingEmail | ClientOrderAcknowledgement | ImportedQuoteContactEmail
    }
}
