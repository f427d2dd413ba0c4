namespace ZALDETIA.CommonLibrary.Quotation
{
	/// <summary>
	/// Archived still takes the next position so the values before it stay the same.
	/// </summary>
	public enum ChildQuoteTypes : int
	{
		None = 0,
		Return,
		Credit,
		ContractAdjustment,
		ServiceOrder,
		Remake,
		TemplateOption,
		Archived,   // Deprecated value; no quote should have this option
		Print,
		Revision,
		EngineerSpec,
		Option = TemplateOption,
	}
}
