namespace ZALDETIA.CommonLibrary.Quotation
{
	/// <summary>
	/// Numbered by position. Error comes last, after Finished.
	/// </summary>
	public enum SpecialOrderStatus
	{
		None,
		Pending,
		Pricing,
		Approval,
		Description,
		Terms,
		Drawing,
		BOM,
		Routing,
		ExtraData,
		Finished,
		Error,
		Complete = Finished,
	    // Members the business logic names (appended).
	    ApprovedByDesksnap = 12,
		// Named by 152's helpers (ZALDETIA.HelperClasses).
		InEngineering = 13, NeedsEngineering, ResubmitEngineering,
		// Named by 078 (CenterpointQuoteControls).
		Submitted = 16
	}
}
