namespace ZALDETIA.CommonLibrary.Quotation
{
	public enum LineItemSourceType
	{
		LineItem,
		SetupCharge,
		// Named by 152's helpers (ZALDETIA.HelperClasses).
		InventoryParts = 2, ProjectStock,
		CIMDealer
	}
}
