// FaxNumberForFaxFormOptionsFlags: missing from the first commit; written from its caller (the fax form tests the
// configuration's FaxNumberToOptions against it bit by bit). Which fax numbers the fax form offers; the configuration's
// default (1) offers the contacts' numbers.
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
