namespace ZALDETIA.CommonLibrary.Quotation
{
	public enum LineItemHistoryTypes : int
	{
        LineItem,
        LineItemMaster,
        LI = LineItem,
        LI_MASTER = LineItemMaster,
        Standard = LineItem,
        QuickChange = 2,
	}
}
