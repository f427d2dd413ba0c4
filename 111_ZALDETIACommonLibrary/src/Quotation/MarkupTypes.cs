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
		// Other names the pricing code gives the price-raising direction
		Dealer = Markup,
		NonCataloged = Markup,
		MarkupTypePercentage = Markup,
		OneStep = 3,
		PriceAfterMarkup = 4,
		None = Neither,
		MarkupPercent = 5,
		CPC = 6,
		NotSet = 7, NotApplicable = Neither
	}
}
