namespace ZALDETIA.CommonLibrary.PerformanceData
{
	/// <summary>
	/// Operations whose duration is timed. Members before ConfigurationAny are numbered by position
	/// from 0, so inserting one in the middle shifts every later value.
	/// </summary>
	public enum TimedInfoOperation
	{
		None,
		Login,
		QuoteSaveProcessing,
		QuoteSaveWorkflow,
		QuoteOrderProcessing,
		QuoteOrderWorkflow,
		QuoteDownload,
		LineCreated,
		ParadigmPlusOpen,
		QuoteCopyProcessing,
		QuoteCopyWorkflow,
		QuoteAlternateProcessing,
		QuoteAlternateWorkflow,
		RemoteServerConnection,
		Authentication,
		LoginSync,
		RetailLogin,
		ViewReport,
		PrintReport,
		LineCopyWorkflow,
		LineCopyToQuoteWorkflow,
		RetailLoginProcessingOnly,
		AssessmentCopyLineItem,
		BuildMoreAddLinesToUI,
		/// <summary>
		/// Setting this to 10000 starts a second block. Each member after it counts up from here,
		/// so ConfigurationAccepted is 10001 and ConfigurationEdited is 10002.
		/// </summary>
		ConfigurationAny = 10000,				// Arbitrary record: any configuration for anything
		ConfigurationAccepted,
		ConfigurationEdited,
		ConfigurationAcceptToLineItem,
		WindowQuestionChange,
		WrappingQuestionChange,
		WindowDimensionChange,
		WindowsetDimensionChange,
		WindowGroupDimensionChange,
		GrilleAppChange,
		GrillePatternChange,
		GrilleAppQuestionChange,
		GrillePatternQuestionChange,
		LayoutQuestionChange,
		Pricing,
		LineItemDescription,
		StackUnit,
		ConfiguratorLaunchNew,
		FinalProductSelectionAnswerToDEC,
		/// <summary>
		/// New members go at the end so that the implicit values of earlier members stay the same.
		/// </summary>
		ProductSelectionQuestionChange, // Times the questions in the product selection change
		ConfiguratorLaunchEdit,         // Configurator launch in edit mode
		WarmStart, // Times the configurator was launched for a warm start
		AssessmentLoadConfigurator,  // Times the configurator is indirectly launched to adjust for an assessment question change
		AssessmentQuestionChange, /// <summary>Times questions in the role-based assessment change</summary>
		BuildMoreLinesCreated, // Number of times import code is called
		BOMCalculation_Single,
		QuoteOpen, PPSLookup, SetAnswerString, Launch = ParadigmPlusOpen, QuoteSave = QuoteSaveProcessing,
		SystemLoginTime = Login, SplashScreenAuthentication = Authentication, SplashScreenLocalSynchronization = LoginSync
	}
}
