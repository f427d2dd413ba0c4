/*
 * Lists the answer sort orders: none, or by price ascending or descending.
 */
namespace WeltaRia.DECGraphic
{
    public enum AdvancedAnswerSortType
    {
        None,
        PriceLowToHigh,
        PriceHighToLow
    }
}
