namespace ZALDETIA.CommonLibrary.Quotation
{
	/// <summary>
	/// A snapshot of the quote open in the session. As a struct it is copied on assignment, but the
	/// two clsQuotation fields still refer to the same objects.
	/// </summary>
	public struct CurrentQuote
	{
		public clsQuotation oCurrentOpenQuote;
		public CurrentQuoteSource eCurrentQuoteSource;
		public DirtyStatus eIsDirty;
		public OpenedLockStatus eOpenedLockStatus;
		public clsQuotation ParentQuote;
		public bool QuoteOpenAsDirty;
		/// <summary>
		/// The PO number the quote had when it was opened: booking puts it back when the PO number entered since is a
		/// duplicate (009 Form1). Nothing fills it yet, so the duplicate is cleared.
		/// </summary>
		public string txtOriginalPONumber;
	}

	/// <summary>
	/// Empty is the default, meaning that no quote is open.
	/// </summary>
	public enum CurrentQuoteSource
	{
		Empty,
		New,
		Edit,
		// Named by 009 (Form1).
		FROMLIB = Edit + 1, MyCopy, NoQuote, None, NotFound, Opening, Unknown
	}
}
