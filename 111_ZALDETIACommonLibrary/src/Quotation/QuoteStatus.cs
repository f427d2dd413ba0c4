namespace ZALDETIA.CommonLibrary.Quotation
{
	/// <summary>
	/// Values up to QuoteTemplate match HistoryAction shifted by 5. For example, Ordered is 4 here
	/// and 10 in HistoryAction. After that the two enums differ, so convert between them by name.
	/// </summary>
	public enum QuoteStatus : int
	{
        None,
        PendingCertification,
        Certified,
        PendingOrderAck,
        Ordered,
        Scheduled,
        Manufactured,
        Shipped,
        PendingLeadTime,
        PendingSave,
        Deleted,
        PendingIntegration,
        InProduction,
        Invoiced,
        SaveToServer,
        Engineering,
        Canceled,
        PendingOrder,
        PendingWorkOrder,
        OrderHeld,
        PendingCreditHold,
        PendingPrePayNumber,
		Contracted,
		PendingBooked,
		Booked,
		PendingExtraServerProcessing,
		QuoteTemplate,
		PendingVerification,
		Verified,
        PendingMachineIntegration,
        PendingWorkflow,
        PendingMultiSiteSync,
        PendingDealerIntegration,
        ReadOnly,
        Rejected,
        // The statuses of a dealer vendor quote.
        NotSent,
        Sent,
        InvoicepartialProcessed,
        Open,
        Estimate,
        InBetween,
        QuoteUnknown,
        InProcessing,
        Undefined = None,
        FULLY_DELETED = Deleted,
        NotProcessed = InProcessing + 1,
		OrderReview,
		UnCertifyPending
	}
}
