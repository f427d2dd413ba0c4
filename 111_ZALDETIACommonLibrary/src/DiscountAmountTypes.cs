// DiscountAmountTypes: how a discount amount is read.
namespace ZALDETIA.CommonLibrary
{
    public enum DiscountAmountTypes
    {
        Percent = 0
    }
}
