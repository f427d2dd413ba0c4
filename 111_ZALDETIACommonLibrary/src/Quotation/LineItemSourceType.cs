namespace ZALDETIA.CommonLibrary.Quotation
{
	public enum LineItemSourceType
	{
		LineItem,
		SetupCharge,
		// Named by 152's helpers (ZALDETIA.HelperClasses).
		InventoryParts = 2, ProjectStock,
		CIMDealer,
		// Named by 232 (a line from outside the quote: its row shows no number or expander).
		External,
		Stock = 6,
	}
}
