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
		InactiveUntilDate = FilteredBecauseOfProductGroupDates,
	    // Members the business logic names (appended).
	    Dynamic = 10,
	    FamilyFilter = 11,
	    WindowsetFilter = 12,
	    // 165's product tree never shows a window set marked so.
	    Invisible = 13
	}
}
