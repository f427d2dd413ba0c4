/*
 * Names timed operations by fixed codes in two ranges, with None as 0, the default of an unset
 * field. Codes 1 to 20 cover login, quote, report and line workflows, and codes 10000 to 10020
 * cover configurator interactions.
 */
using System.Diagnostics.CodeAnalysis;

#pragma warning disable 1591	// do not require xml comments for all public members

namespace ZALDETIA.AutoloaderLib
{
	public enum TimedInfoOperation
	{
		None = 0,
		Login = 1,
		QuoteSaveProcessing = 2,
		QuoteSaveWorkflow = 3,
		QuoteOrderProcessing = 4,
		QuoteOrderWorkflow = 5,
		QuoteDownload = 6,
		LineCreated = 7,
		ParadigmPlusOpen = 8,
		QuoteCopyProcessing = 9,
		QuoteCopyWorkflow = 10,
		QuoteAlternateProcessing = 11,
		QuoteAlternateWorkflow = 12,
		RemoteServerConnection = 13,
		Authentication = 14,
		LoginSync = 15,
		RetailLogin = 16,
		ViewReport = 17,
		PrintReport = 18,
		LineCopyWorkflow = 19,
		LineCopyToQuoteWorkflow = 20,
		/// <summary>
		/// ConfigurationAny opens the upper range at 10000, and the members after it count up by
		/// one to 10020. The lower range cannot collide with it unless it grows past 9999.
		/// </summary>
		ConfigurationAny = 10000,
		ConfigurationAccepted = 10001,
		ConfigurationEdited = 10002,
		ConfigurationAcceptToLineItem = 10003,
		WindowQuestionChange = 10004,
		WrappingQuestionChange = 10005,
		WindowDimensionChange = 10006,
		WindowsetDimensionChange = 10007,
		WindowGroupDimensionChange = 10008,
		GrilleAppChange = 10009,
		GrillePatternChange = 10010,
		GrilleAppQuestionChange = 10011,
		GrillePatternQuestionChange = 10012,
		LayoutQuestionChange = 10013,
		Pricing = 10014,
		LineItemDescription = 10015,
		StackUnit = 10016,
		ConfiguratorLaunchNew = 10017,
		FinalProductSelectionAnswerToDEC = 10018,
		ProductSelectionQuestionChange = 10019,
        ConfiguratorLaunchEdit = 10020
	}
}
