namespace ZALDETIA.CommonLibrary.Quotation
{
	public enum QuoteVerificationStatuses
	{
		None,
		Pending,
		InProgress,
		Complete,
		Verified = Complete,
		// Named by 152's helpers (ZALDETIA.HelperClasses).
		Unverified = 4,
		// Named by 009 (Form1).
		VVACTION_NONE = 5
	}
}
