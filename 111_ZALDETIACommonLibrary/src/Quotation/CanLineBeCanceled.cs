namespace ZALDETIA.CommonLibrary.Quotation
{
	/// <summary>
	/// The result of asking whether a line can be cancelled. It also covers lines that are already
	/// cancelled or deleted.
	/// </summary>
	public enum CanLineBeCanceled : int
	{
		CannotBeCanceled,
		CanBeCanceled,
		AlreadyCanceled,
		AlreadyDeleted,
		CannotBeUnCanceled,
		// Named by 152's helpers (ZALDETIA.HelperClasses).
		CanBeUncanceled = 5,
		// Named by 009 (WeltaRia.ClientApplication).
		Canceled = 12, CanceledByUnit = 13, IsVendorPO = 14, Uncanceled = 15,
		CanUncancel = CanBeUncanceled,
		Error = 16,
	}
}
