// AdditionalDisplayRows: which extra promotional row of a line a value is shown in (used by 273's line item hover
// text parameters and the line item display control).
namespace ZALDETIA.CommonLibrary
{
    public enum AdditionalDisplayRows
    {
        None,
        PromotionalRow1,
        PromotionalRow2,
        PromotionalRow3
    }
}
