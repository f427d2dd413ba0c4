// DiscountAmountTypes: missing from the first commit; written from its callers. How a discount amount is read.
namespace ZALDETIA.CommonLibrary
{
    public enum DiscountAmountTypes
    {
        Percent = 0
    }
}
