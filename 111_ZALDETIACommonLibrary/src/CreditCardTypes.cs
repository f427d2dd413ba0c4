// CreditCardTypes: missing from the first commit; written from its callers. The card type of a payment.
namespace ZALDETIA.CommonLibrary
{
    public enum CreditCardTypes
    {
        None = 0,
        // Members the business logic names (appended).
        AmericanExpress = 1,
    }
}
