namespace ZALDETIA.CommonLibrary.Quotation
{
	public enum SpecialOrderTypes
	{
		None,
		LineItem,
		Quote,
		QuoteOptional
	}
}
