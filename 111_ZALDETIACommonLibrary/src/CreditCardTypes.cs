// CreditCardTypes: the card type of a payment.
namespace ZALDETIA.CommonLibrary
{
    public enum CreditCardTypes
    {
        None = 0,
        // Members the business logic names (appended).
        AmericanExpress = 1,
    }
}
