namespace ZALDETIA.CommonLibrary.Quotation
{
	/// <summary>
	/// An int-backed true/false, where False is 0 and True is 1.
	/// </summary>
	public enum CanceledStatus : int
	{
		False,
		True,
		// Named by 123 (BaseQuoteHeader).
		Deleted = 2,
		// Named by 009 (Form1).
		Enabled = 3, QuotedNoActionTaken
	}
}
