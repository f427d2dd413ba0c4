namespace ZALDETIA.CommonLibrary.Quotation
{
	/// <summary>
	/// Whether an adjustment increases or decreases the price.
	/// </summary>
	public enum MarkupTypes : int
	{
		Markup,
		Discount,
		Neither,
		OneStep = 3,
		PriceAfterMarkup = 4,
		MarkupPercent = 5,
		CPC = 6,
		NotSet = 7, Cost = 8,
		List = 9,
		// Named by 152's helpers (ZALDETIA.HelperClasses).
		Installed = 10, MarginSpecific, MarkupSpecific, SupplyOnly,
		// Named by 029's pricing profile grid (its gross margin comes from the markup percent).
		DEFAULT = 14,
        // Named by 009 (line copy).
        Replace = 15, TotalMarkup = 16,
        // Named by 078 (CenterpointQuoteControls).
        NoContactPreference = 17,
        // Named by 123 (BaseQuoteHeader).
        Multiplier = 18, PriceMatrix = 19,
		// Named by 233 (QuotePrefs, PreferencesDisplay).
		Amount = 20, Percent = 21, Difference = 22, ErrorUnknown = 23, LineItemMargin = 24,
		// Named by 009 (Form1).
		Forward = 25,
		DisplayCustomerPrice,
		// Named by 232 (line item master container: a quote priced by sale price).
		SalePrice,
		Flat = 28,
		Percentage = 29,
		Pricing_Omega = 30,
		// Named by 070 (LineItemInfo).
		CostBasedMarkup = 31,
		ListBasedMarkup = 32,
	}
}
