namespace ZALDETIA.CommonLibrary.Quotation
{
	/// <summary>
	/// An int-backed true/false, where False is 0 and True is 1.
	/// </summary>
	public enum CanceledStatus : int
	{
		False,
		True,
		NotCanceled = False,
		CancelTrue = True,
		Canceled = True,
		IsActive = False,
		Yes = True,
		Uncancel = False,
		Cancelled = True,
		// Named by 123 (BaseQuoteHeader).
		Deleted = 2,
		// Named by 009 (WeltaRia.ClientApplication).
		Uncanceled = False,
		// Named by 009 (Form1).
		Enabled = 3, QuotedNoActionTaken,
		// Named by 087 (the invoice XML creator) (appended).
		YesLine = True
	}
}
