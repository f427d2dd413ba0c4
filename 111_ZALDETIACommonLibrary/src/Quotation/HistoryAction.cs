namespace ZALDETIA.CommonLibrary.Quotation
{
	/// <summary>
	/// Members before EngineeringComplete are numbered by position, 0 to 32. Later members have
	/// fixed numbers from 99 up, so 33 to 98 are unused. Changes in the first part must keep its
	/// order.
	/// </summary>
	public enum HistoryAction : int
	{
        Add,
        Edit,
        Delete,
        ReNumber,
        Other,
        Print,
        Copy,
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
		/// <summary>
		/// Fixed values start here. New actions take the next number after the last one, which is
		/// 114.
		/// </summary>
		EngineeringComplete = 99,
		Verified = 100,

        QuoteTaskModified = 101, // BCS-42978: Indicates one of the quote level tasks has been modified.
        QuoteTaskCompleted = 102, // BCS-42978: Indicates one of the quote level tasks has been marked as completed.
        AdHocTaskCreated = 103, // BCS-42978: Indicates an ad hoc task was created by the user.

		WorkflowStarted = 104, // BCS-42978: Indicates a workflow activity was started directly by the user.
        WorkflowCompleted = 105, // BCS-42978: Indicates a workflow activity was completed by the user.
        WorkflowCancelled = 106, // BCS-42978: Indicates a workflow activity was cancelled by the user.
        BomRegenerated = 107,     // BCS-58392: Indicates a line/order BOM has been regenerated
        MissingLine = 108,       // If the line doesn't exist on the server, we are adding a dummy line to allow the users to cancel the quote
        Unlocked = 109, // When the quote is unlocked after closing the quote
		ServerUpdatePK = 110,
        ForceReorderFromVendor = 111,
        ScreensReleased = 112,
        RestoredFromArchive = 113,
        NONE = 114,
        QuoteLocked = 115,
        QuoteUpdated = 116,
        ForcedToOrderFromSpecifiedVendor = 117,
        QuickHistory = 118,
        QuoteRevisionAdded = 119,
        ScreenLineReadyForRelease = 120,
        UpdateLock = 121,
        VerificationComplete = 122,
        VerificationUpdateBom = 123,
        zaldetiaOrderPad_WorkFlow_Cancelled = 124,
        // Named by 152's helpers (ZALDETIA.HelperClasses).
        WorkflowTaskSet = 125, WorkflowUpdate,
        // Named by 219 (the workflow screens).
        CreateAdHocTask = 127, Workflow = 128,
        // Named by 194 (ResourceScheduling's quote notes).
        NotesChanged = 129
	}
}
