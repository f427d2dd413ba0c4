namespace ZALDETIA.CommonLibrary.Quotation
{
	public enum QuoteVerificationStatuses
	{
		None,
		Pending,
		InProgress,
		Complete,
		Verified = Complete,
	}
}
