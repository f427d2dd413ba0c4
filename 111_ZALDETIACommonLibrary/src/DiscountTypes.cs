// DiscountTypes: missing from the first commit; written from its callers. The kind of a discount.
namespace ZALDETIA.CommonLibrary
{
    public enum DiscountTypes
    {
        None = 0
    }
}
