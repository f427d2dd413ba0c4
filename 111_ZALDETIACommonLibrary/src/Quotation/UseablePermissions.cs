namespace ZALDETIA.CommonLibrary.Quotation
{
	/// <summary>
	/// Valid is 0. The other values give the reason a permission cannot be used.
	/// </summary>
	public enum UseablePermissions
	{
		Valid,
		NotValidForProductGroup,
		PricingNotValid,
		NotValidForStartStopDate,
	    // Members the business logic names (appended).
	    WriteProtectedIfNoFilteredSizes = 4,
		// Named by 152's helpers (ZALDETIA.HelperClasses).
		CannotUseOutsideDateRange = 5, NotInDateRangeForPricing, NotInDateRangeForShipping, NotUseable, PromptUseable, RequiresFeedback, RestrictedUseable, UnavailableCost,
		// Named by 123 baseShippingControl (the line may be edited and deleted).
		EditAndDelete
	}
}
