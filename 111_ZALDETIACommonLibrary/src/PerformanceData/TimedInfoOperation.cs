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
		QuoteOpen, PPSLookup, SetAnswerString,
	    // Members the business logic names (appended).
	    AssessmentTiming_GenerateDescription = 10029,
	    AssessmentTiming_Pricing = 10030,
	    CalcAndSetUnitTotalWithOption = 10031,
	    CommonDLL_GenerateDescriptions = 10032,
	    CommonDLL_Pricing = 10033,
	    ConfiguratorProductPricingFromLineItemMaster = 10034,
	    ConfiguratorSessionCanceledTime = 10035,
	    ConfigureEdit = 10036,
	    ConfigureTotal = 10037,
	    ConfigureUntilFinishClick = 10038,
	    EditEditLineTotalTime = 10039,
	    GenerateBOMMulti = 10040,
	    GenerateDescriptionForUnit = 10041,
	    GenerateDescriptions = 10042,
	    MultiUnitConfiguratorLineGrab_GenerateDescriptions = 10043,
	    MultiUnitConfiguratorLineGrab_RunPricingScripts = 10044,
	    NULL_OPERATION = 10045,
	    NotApplicable = 10046,
	    PSBL_RefreshQuestions = 10047,
	    QnA_DimensionQuestion = 10048,
	    QnA_GrilleApplication = 10049,
	    QnA_GrilleApplicationQuestion = 10050,
	    QnA_GrillePattern = 10051,
	    QnA_GrillePatternQuestion = 10052,
	    QnA_WindowQuestion = 10053,
	    UpdateLayoutQuestionStructure = 10054,
	    UserChangeCommonDimensionValue = 10055,
	    UserChangeCommonQuestionValue = 10056,
	    UserChangeWindowGroupDimensionValue = 10057,
	    UserChangeWindowsetDimensionValue = 10058,
	    UserGrilleAppChange = 10059,
	    UserGrilleAppQuestionChange = 10060,
	    UserGrillePatternChange = 10061,
	    UserGrillePatternQuestionChange = 10062,
	    Wrapping = 10063,
	    jiNotSet = 10064,
		OrderConfigsInQuote = 10065,
		// Named by 009 (WeltaRia.ClientApplication).
		CopyLineItemMaster = 10066,
		// Named by 009 (Form1).
		ApplicationCloseTime = 10067, CPEntireLogin, CopyQuote, CopyTime, FaxReport, ImportQuote, Order, ParadigmConnectToRemoteDatabase, TimeBetweenLoginCompletionAndMainScreen,
		// Named by 009 (WeltaRia.ClientApplication).
		Copy = 10175,
		// Named by 009 (Form1.CreateAlternateAndCopy, Form1.HotkeysAndAdminMenus).
		CreateAlternateBeforeClone = 10176, CreateAlternate = 10177, OrderPKRules = 10178,
		BuildANumberOfVariationsOnALinesSeriesInMs = 10179,
		CloseConfiguratorSelectLineType = 10180,
		ConfigurationSessionEnvironmentCleanUp = 10181,
		ConfigurationSessionInMsCostCalculated = 10182,
		CopyLineInQuote = 10183,
		CreateNewLine = 10184,
		// Named by the older DEC controls (243).
		NoOperation = 10185,
		Undefined = 10186,
		// Named by the configurator's screens (132).
		ApplyDimensionToWindowSet = 10187,
		ApplyDimensionToWindowSetGroup = 10188,
		ApplyDimensionToWindowSetGroupGroup = 10189,
		ApplyQuestionToGrilleapplication = 10190,
		ApplyQuestionToGrillepattern = 10191,
		ApplyQuestionToMullWindowGroup = 10192,
		ApplyQuestionToWindow = 10193,
		AssessmentApplyMultiChoice1St = 10194,
		GenerateDescription = 10195,
		NoTimingEntry = 10196,
		TabDescriptionGenerateDescriptions = 10197,
		UnknownOrNA = 10198,
		// Named by 165 (the product selection form: from the configurator's launch to its first showing).
		ConfiguratorStartupTime = 10199,
		// Named by the configurator's screens (132).
		CompleteProductSelection = 10200,
		FirstLoadForEdit = 10201,
		HandleFirstLoad = 10202,
		InvalidOrUnspecified = 10203,
		SelectProductSelectionAnswer = 10204,
		// Named by the configurator's screens (132).
		DECConfiguratorUsageTime = 10205,
		SpecLSoftDECConfiguratorUsage = 10206,
		// Named by 059's window and door configurator (appended).
		CalculatePriceEDI = 10207,
		ConfiguratorNewQuickProject = 10208,
		EditWindowGroup = 10209,
		EditWindowGroup_Conversion = 10210,
		EditWindowGroup_Datebase = 10211,
		RetrieveDataFromIWindowDoorViaLineItemMaster = 10212,
		UpdatePricingLineItem = 10213,
		confignew = 10214,
		configsetup = 10215,
		dec = 10216,
		// Named by 132's steps configurator (appended).
		Configurator = 10217,
		ConfiguratorEditLine = 10218,
		ProductSelectionWhereCurrentTreeIsNull = 10219,
		noop = 10220
	}
}
