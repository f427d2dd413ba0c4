/*
 * Two explicitly numbered enums: new-quote question control kinds and their restriction settings.
 */
namespace ZALDETIA.ApplicationConfiguration
{
	public enum NewQuoteQuestionControlType
	{
		NoControl = 0,
		TextBox = 1,
		DropDown = 2,
		Date = 3
	}

	public enum NewQuoteQuestionControlSettings
	{
		NoSetting = 0,
		FutureOnly = 1,
		PastOnly = 2
	}
}
