namespace ZALDETIA.CommonLibrary.Quotation
{
	public enum SpecialOrderWorkStatuses
	{
		None,
		Open,
		WIP,
		Return,
		Inactive = 4,
	}
}
