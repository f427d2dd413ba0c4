// DiscountTypes: the kind of a discount.
namespace ZALDETIA.CommonLibrary
{
    public enum DiscountTypes
    {
        None = 0
    }
}
