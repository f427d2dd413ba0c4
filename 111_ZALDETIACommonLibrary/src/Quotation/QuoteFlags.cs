namespace ZALDETIA.CommonLibrary.Quotation
{
	public enum QuoteFlags
	{
		None,
		FollowUp,
        // Named by 009 (FormQuoteFlagMessage, project grid).
        Red
	}
}
