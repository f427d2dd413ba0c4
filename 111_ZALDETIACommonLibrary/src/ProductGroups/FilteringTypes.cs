namespace ZALDETIA.CommonLibrary.ProductGroups
{
	/// <summary>
	/// The reason a product-group item was shown or hidden. NotFiltered is the default value.
	/// </summary>
	public enum FilteringTypes
	{
		NotFiltered,
		FilteredBecauseOfProductGroupDates,
		RemovedByCentralizedProductRules,
		ShowedByCentralizedProductRules,
		Expression,
		CategoryGroup,
		AvailabilityProductGroup,
		HideOnePlus,
		FormulaFiltered,
		UnconditionallyVisible,
		None = NotFiltered,
		NoImpact = NotFiltered,
		NonFiltered = NotFiltered
	}
}
