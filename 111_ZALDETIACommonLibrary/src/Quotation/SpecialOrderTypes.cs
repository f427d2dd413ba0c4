namespace ZALDETIA.CommonLibrary.Quotation
{
	public enum SpecialOrderTypes
	{
		None,
		LineItem,
		Quote,
		QuoteOptional,
		// Named by 152's helpers (ZALDETIA.HelperClasses).
		PurchaseOrderLine = 4
	}
}
