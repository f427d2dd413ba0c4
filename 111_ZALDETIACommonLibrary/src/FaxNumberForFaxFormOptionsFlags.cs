// FaxNumberForFaxFormOptionsFlags: which fax numbers the fax form offers (the fax form tests the configuration's
// FaxNumberToOptions against it bit by bit); the configuration's default (1) offers the contacts' numbers.
namespace ZALDETIA.CommonLibrary
{
    [System.Flags]
    public enum FaxNumberForFaxFormOptionsFlags
    {
        None = 0,
        Contacts = 1,
        ClientInformationFax = 2,
        ClientBillingFax = 4,
        ClientShippingFax = 8,
        CurrentUserFax = 16
    }
}
