namespace ZALDETIA.CommonLibrary.Quotation
{
	public enum LineItemSourceType
	{
		LineItem,
		SetupCharge
	}
}
