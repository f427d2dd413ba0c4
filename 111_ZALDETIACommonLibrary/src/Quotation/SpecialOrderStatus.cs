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
	    // Members the business logic names (appended).
	    ApprovedByDesksnap = 12,
		// Named by 152's helpers (ZALDETIA.HelperClasses).
		InEngineering = 13, NeedsEngineering, ResubmitEngineering,
		// Named by 078 (CenterpointQuoteControls).
		Submitted = 16,
		// Named by 009 (special order list, mass change, line copy).
		Quoting_Complete = 17, Final_Canceled, Canceled, NotApplicable,
		// Named by 006 (a cancelled special order sent back to the queue).
		STATUS_REQUEUED = 21,
		// Named by 078 (FormSpecialOrder: the engineering steps of a special order).
		OfflineApprovalReceived = 22, Engineering_Ready_for_Approval, SalesChangesComplete, DrawingComplete, QuotePricedForBOM, Engineering_Complete,
		// Named by 225 (a manual line asks for a special order).
		Requesting = 28,
		// Named by the older DEC controls (243).
		Denied = 29,
		// Named by the configurator's screens (132).
		AlwaysOn = 30,
		undefined = 31,
	}
}
