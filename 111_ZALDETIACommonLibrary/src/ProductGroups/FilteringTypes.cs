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
		NonFiltered = NotFiltered,
		All = NotFiltered,
		NotSet = NotFiltered,
		Performance = NotFiltered,
		Filtered_NotExist = NotFiltered,
		NA = NotFiltered,
		NotApplicable = NotFiltered,
		Instock = NotFiltered,
		Display = NotFiltered,
		ShowObject = NotFiltered,
		HeaderOnly = ShowedByCentralizedProductRules,
		Allow = ShowedByCentralizedProductRules,
		Reporting = ShowedByCentralizedProductRules,
		AutoFiltered = ShowedByCentralizedProductRules,
		Catalog = ShowedByCentralizedProductRules,
		CustomMade = ShowedByCentralizedProductRules,
		ManualSelection = ShowedByCentralizedProductRules,
		FilteredIn = ShowedByCentralizedProductRules,
		Check = ShowedByCentralizedProductRules,
		Show = ShowedByCentralizedProductRules,
		Exclude = RemovedByCentralizedProductRules,
		Hide = RemovedByCentralizedProductRules,
		ALLOWED = RemovedByCentralizedProductRules,
		TreatAsCentralizedProductFilterSpecific = RemovedByCentralizedProductRules,
		InactiveUntilDate = FilteredBecauseOfProductGroupDates,
	    // Members the business logic names (appended).
	    Dynamic = 10,
	    FamilyFilter = 11,
	    WindowsetFilter = 12,
	    // 165's product tree never shows a window set marked so.
	    Invisible = 13
	}
}
