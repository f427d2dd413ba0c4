namespace ZALDETIA.CommonLibrary.Quotation
{
	public enum QuoteFlags
	{
		None,
		FollowUp
	}
}
