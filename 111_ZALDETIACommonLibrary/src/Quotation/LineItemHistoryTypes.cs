/*
 * Line item history kinds: line item, line item master, quick change (2).
 */
namespace ZALDETIA.CommonLibrary.Quotation
{
	public enum LineItemHistoryTypes : int
	{
        LineItem,
        LineItemMaster,
        QuickChange = 2,
	}
}
