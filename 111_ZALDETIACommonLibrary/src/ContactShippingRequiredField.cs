// A contact's shipping field that the configuration makes required.
namespace ZALDETIA.CommonLibrary
{
    public enum ContactShippingRequiredField
    {
    }
}
