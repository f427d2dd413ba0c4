// A contact's shipping field that the configuration makes required (missing from the first commit).
namespace ZALDETIA.CommonLibrary
{
    public enum ContactShippingRequiredField
    {
    }
}
