using System;

namespace ZALDETIA.AutoloaderLib
{
	internal enum SortOrderEnum
	{
		Asc,
		Desc
	}

	public enum UpdatePermissionType
	{
		None = 0,
		DotNet = 1,
	}

	internal enum YesNoOptionEnum
	{
		YES, NO
	}	
	
	public enum PreferenceTypes
	{
		None,
		Product,
		Pricing
	}

	[Flags()]
	public enum SQLToAccessFilterType
	{
		/// <summary>
		/// Same flags layout as InstallForUsers: Client | ClientGrouping is 3.
		/// </summary>
		None = 0,
		Client = 1,
		ClientGrouping = 2
	}

	public enum PKCacheLocationType
	{
		/// <summary>
		/// Only None has an explicit value. Local through PatchCache take 1 to 4 by position, so
		/// new members belong at the end.
		/// </summary>
		None = 0,
		Local,						//Windowcommon/PKCache
		FullPKCache,				//Quoting App\Centerpoint4\CenterpointCache
		FullPKZipCache,				//Quoting App\Centerpoint4\Upgrades\CenterpointCache
		PatchCache					//Quoting App\Centerpoint4\PatchFiles
	}

	public enum ProcessType
	{		
		/// <summary>
		/// Values follow position from 0 (Configurator) to 16 (RetrievePKServerInfo). Inserting a
		/// member in the middle renumbers everything after it.
		/// </summary>
		Configurator,
		Application,
		PK,
		CenterPointDB,
		ReportingDB,
		DBIntegration,
		ConfiguratorsEntry,
		FileCopy,
		Additional,
		SqlToAccess,
		ZipFiles,
		BrandedDatabase,
		BrandedDatabaseAdditional,
		ApplicationInstall,
		PKVendorDBs,
		FilteringRules,
		RetrievePKServerInfo
	}

	/// <summary>
	/// An enumeration of user types
	/// </summary>
	public enum UserTypes
	{
		Internal,
		External,
		Disconnected
	}

	/// <summary>
	/// An enumeration of all the types of logging information sent to the web for failed 
	/// timed requests that we have implemented.
	/// </summary>
	public enum TimedInfoOperation
	{
		/// <summary>
		/// The members before the region take 0 to 22 by position, with AssessmentCopyLineItem at
		/// 22. Add new ones after it so the existing numbers stay fixed.
		/// </summary>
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

		#region ConfiguratorApplicationChanges - DO NOT REORDER THESE STATEMENTS!
		/// <summary>
		/// We will initially use this in the getExtendedListReturningWithDimensionsForCenterpoint
		/// method in order to see which Window Questions are being 'hit' in our reporting.
		/// We can also use this to get metrics on other APIs running.
		/// </summary>
		ConfigurationAny = 10000,

		/// <summary>
		/// Call this when a window or Layout line has been custom accepted.
		/// </summary>
		ConfigurationAccepted = 10001,

		/// <summary>
		/// Call this when a custom accepted line was invalidated.
		/// </summary>
		ConfigurationEdited = 10002,

		/// <summary>
		/// Call this when the user has pressed the Accept button and after it has 
		/// run through the Layout/Window Set and Finishing Selection Managers in
		/// the Application.
		/// </summary>
		ConfigurationAcceptToLineItem = 10003,

		/// <summary>
		/// Numbers in this block are explicit and continuous from 10000, so the next free value is
		/// 10024.
		/// </summary>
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
		ConfiguratorLaunchEdit = 10020,
		WarmStart = 10021,
		AssessmentLoadConfigurator = 10022,
		AssessmentQuestionChange = 10023,
		#endregion
	}

	/// <summary>
	/// An enumeration of all the OperationTypes for non-timed data that we want to capture for reporting.
	/// </summary>
	public enum OperationType
	{
		/// <summary>
		/// Members up to QuoteReportOptionSelected take 0 to 24 by position. Appending here stays
		/// clear of the explicit block that starts at 10000.
		/// </summary>
		None,
		LineCreated,
		QuoteCreated,
		QuoteOrdered,
		PreferencesUsed,
		GlobalChangesUsed,
		GlobalChangesFindAndReplaceUsed,
		GlobalChangesPricingUsed,
		QuoteCopyCreated,
		QuoteAlternateCreated,
		TrainingLinkUsed,
		AttributeDisplayUsed,
		QuoteEditedByAnotherUser,
		ContactDropDown,
		ContactDraggingDropping,
		QuoteReportPrinted,
		QuoteReportEmailed,
		QuoteReportFaxed,
		QuoteReportExported,
		InstallationChargesUsed,
		ActiveQuoteEffectiveDateField,
		QuoteReportViewed,
		QuoteReportFaxEmailWorkflow,
		QuoteReportPagesPrinted,
		QuoteReportOptionSelected,


		Accept = 10000,                      // Custom files: Clicked Accept button on configurator
		AcceptAndCopy = 10001,              // Custom files: Clicked Accept & Copy button on configurator
		AcceptAndNew = 10002,               // Custom files: Clicked Accept & New button on configurator
		LimitationDoubleClick = 10003,      // Custom files: Double-clicked a limitation question
		PricingTab = 10004,                 // Custom files: Pricing tab clicked
		DescriptionTab = 10005,             // Custom files: Description tab clicked
		ChangeButton = 10006,               // Custom files: Change button clicked
		ViewDataBOM = 10007,                // Custom files: BOM button clicked
		ViewDataPricing = 10008,            // Custom files: Pricing button clicked
		QuestionsAnsweredByPref = 10009,    // Custom files: Question answered by preference
		QuestionDefaultedByPK = 10010,      // Custom files: Question defaulted by PK
		QuestionsUnanswered = 10011,        // Custom files: Question unanswered
		PKCacheWindowMiss = 10012,          // Window-related information
		PKCacheWindowHit = 10013,
		PKCacheGrilleAppMiss = 10014,
		PKCacheGrilleAppHit = 10015,
		PKCacheGrillePatternMiss = 10016,
		PKCacheGrillePatternHit = 10017,
		PKCachePKLibraryMiss = 10018,
		PKCachePKLibraryHit = 10019,
		QuickCodeApplied = 10020,
		FinishSelected = 10021,             // Clicked Finish button after Selected a DesignIQ Design Configuration
		FinishAndCopySelected = 10022,      // Clicked Finish + Copy button after Selected a DesignIQ Design Configuration
		FinishAndNewSelected = 10023,       // Clicked Finish + New button after Selected a DesignIQ Design Configuration
		ZeroSearchResult = 10024,           // Design IQ search result designs count when 0 
		PickingNomenclature = 10025,        // Design IQ search nomenclature index was changed
		MyFavorite = 10026,                 // Design IQ favourite checkbox was checked and unchecked by the user
		LookDimensionWorkflowFinished = 10027, // Look Dimension workflow finished after "Continue" button was pressed
		StandardSizedRecommendationUsed = 10028, // Standard sized recommendation (from Look Dimension) was used
		FeatureSearch = 10029,              // Feature name get typed into Feature text box
		SortByPrice = 10030,                // Sort by price button clicked
		InfoLinkLaunched = 10031,           // Info link launched by user
		ApplyEditsGloballySelected = 10032,     // Apply Edits Globally -> Select (autoloader)
		ApplyEditsGloballyRejected = 10033,     // Apply Edits Globally -> Reject (autoloader)
		ApplyLineDefaultsSelected = 10034,      // Apply Line Default -> Select (autoloader)
		ApplyLineDefaultsRejected = 10035,      // Apply Line Default -> Reject (autoloader)
		WarmStartErrorOrWarning = 10036,        // Used by Warm Start. Indicates that loading the warm start has triggered an error
												//  or warning.
		UsedGuidedProductSelection = 10037, // User selects guided product selection path from either SS mode or lookdim start modal
		AssessmentQuestionMultipleSelectChangeCount = 10038, // Used in Assessments, how many times does a user change their answers to multi-select questions
		VisualizationDrawingButtonSelected = 10039,

		/// <summary>
		/// 20001 to 20004 are not assigned, and neither is anything from 10040 to 19999.
		/// </summary>
		ApplyAutoloaderUpdates = 20000,         // All the apply autoloader updates goes here
		ApplyAutoloaderUpdaterUpdates = 20005,  // Autoloader updater updates

	}

	public enum PerformanceDataFileType
	{
		None,
		Autoloader,
		ParadigmPlus,
		Configurator,
		Integration
	}

	public enum UnZipType
	{
		Invalid,				// Make clear that Invalid is the default value. Assigned so we know something happened
		UnZip,					// No-frills unzip (used if the file was not Base64-encoded when zipped)
		UnZipUnBase64,			// Unzip, then convert back from Base64 (the normal operation of most of our updates)
		UnZipUnBase64Chunk,		// Unzip, then convert back from Base64, chunk into db (SQL->Access)
		UnZipChunk				// Unzip, chunk into db (SQL->Access external)
	}

	public enum ZipTypes
	{
		Zip = 0,
		Compression = 1,
		GZip = 2
	}

	/// <summary>
	/// This is the typing of the preferred service (by version).
	/// You will want to increment one of these numbers any time one of the Web Methods 
	/// gets updated such that the version needed is dependent on the new method
	/// and not on the old method.
	/// </summary>
	public enum SecureServicesVersion
	{
		/// <summary>
		/// No member has the value 0, so default(SecureServicesVersion) and an unset field hold 0,
		/// which matches no named version. Each later version is one higher than the one before.
		/// </summary>
		Base = 1,
		InitialChanges = 2,
		PreferencesGlobalChangesTranslations = 3,
		BrandVersionFilterRules = 4,
		CentralizedProductFilterRuleVersions = 5,
		/// <summary>
		/// This is not implemented for all QuotingApps yet.
		/// </summary>
		GlobalSettings = 6,
		PricingProfile = 7,
		EncryptionChanges = 8,
		AddServiceToQuote = 9,
		LocalLeadTimeCodes = 10,
		TableSynchronizationData = 11,
		UTF8WithBOMInsteadOfDefaultEncoding = 12,
		UsersToTwoStepCompanies = 13,
	}

	public enum QuotingApplicationUI
	{
		/// <summary>
		/// Unspecified is 0, the value an unset field of this type holds.
		/// </summary>
		Unspecified = 0,
		CenterPoint = 1,
		TouchQuoteForWindows = 2,
		// Named by 009 (WeltaRia.ClientApplication).
		Paradigm = 8,
		// Named by 009 (Form1).
		QuotingClient = 9
	}

	public enum IPCStatus
	{
		/// <summary>
		/// Error is a third state, so this cannot be mapped onto a bool. Only True is 1.
		/// </summary>
		False = 0,
		True = 1,
		Error = 2
	}
}
