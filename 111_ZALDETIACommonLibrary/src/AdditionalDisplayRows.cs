// AdditionalDisplayRows: missing from the first commit; written from its callers (273's line item hover text
// parameters and the line item display control: which extra promotional row of a line a value is shown in).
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
