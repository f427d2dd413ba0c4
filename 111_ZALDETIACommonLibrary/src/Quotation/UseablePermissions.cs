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
		FilteredRemove = NotValidForProductGroup,
		FilteredPrompt = PricingNotValid,
		Filtered = NotValidForStartStopDate,
		All = Valid
	}
}
