using System.Linq;

namespace ZALDETIA.CommonLibrary.PerformanceData
{
	/// <summary>
	/// Usage-metric codes recorded per session. The numbers are explicit, so adding or reordering
	/// members leaves existing codes unchanged. Codes below 9000 count user actions. Codes from
	/// 9000 count startup and connection failures. Codes from 10000 count product-selection events.
	/// </summary>
	public enum OperationType
	{
                /// <summary>
                /// Zero is the default of an uninitialised field, so it means that no operation was
                /// set.
                /// </summary>
                None = 0,
                LineCreated = 1,                      // the number of lines being created in a session
                QuoteCreated = 2,                     // the number of quotes being created in a session
                QuoteOrdered = 3,                     // the number of quotes being ordered in a session
                PreferencesUsed = 4,                  // the number of times various changes in the preferences is selected
                GlobalChangesUsed = 5,                // the number of times GlobalChanges are done
                GlobalChangesFindAndReplaceUsed = 6,  // the number of times GlobalChanges FindAndReplace is used
                GlobalChangesPricingUsed = 7,         // the number of times GlobalChanges for pricing is used
                QuoteCopyCreated = 8,                 // the number of times a project is copied
                QuoteAlternateCreated = 9,            // the number of times an alternate is made
                TrainingLinkUsed = 10,                // total amount of times training link btn is used
                AttributeDisplayUsed = 11,            // number of times the attribute being displayed from editing a line
                QuoteEditedByAnotherUser = 12,        // the total number of times a quote is being edited by another user
                ContactDropDown = 13,                 // the number of times a contact is set via the contact drop down
                ContactDraggingDropping = 14,         // the number of times a contact is set via the drag and dropping
                QuoteReportPrinted = 15,              // the number of quote reports printed
                QuoteReportEmailed = 16,              // the number of quote reports emailed
                QuoteReportFaxed = 17,                // the number of quote reports faxed
                QuoteReportExported = 18,             // the number of quote reports exported
                InstallationChargesUsed = 19,         // the number of times Setup Charges is configured on a line
                /// <summary>
                /// This value is fixed at 20 even though the comment after it is incomplete.
                /// Changing the number would change what stored records with code 20 mean.
                /// </summary>
                ActiveQuoteEffectiveDateField = 20,   // the number of times per session ZALDETIA_BCSCalculatedPriceEffectiveDate is 
                QuoteReportViewed = 21,				  // the number of quote reports viewed
                QuoteReportFaxEmailWorkflow = 22,	  // the number of quote reports faxed or emailed through workflow
                QuoteReportPagesPrinted = 23,          // number of pages printed
		        QuoteReportOptionSelected = 24, //the number of times the quote report option has been used from global changes window and from the REPORT menu.
                /// <summary>
                /// Codes 25 and 26 come after 24. A new user-action code continues at 27 and stays
                /// below 9000.
                /// </summary>
                BuildMoreAccepted = 25,                // 	Build & Price: Number of times per session that an import is accepted and the import processing starts
                BuildMoreDistinctLinesAdded = 26,      // 	Build & Price: Number of distinct lines added to the import dialog per session (this is the total before grouping)
                /// <summary>
                /// Failure codes start at 9000, so they stay apart from the growing list of
                /// user-action codes.
                /// </summary>
                DuplicateProcesses = 9000,            // number of times the application fails to start due to duplicate processes
                DNSLookupFailure = 9001,              // occurs when a server name points to a ip address and there is a mismatch
                WebServiceConnectionFailure = 9002,   // the web service cannot be reached
                AutoloaderUpdatesRequired = 9003,     // triggered when object server has mismatched library versions
                AuthenticationFailure = 9004,         // indicates that an SSL connection couldn't be established

		/* DataSchema Start */
                Accept = 10000,                      //  the number of times the OK button is selected in the product selection
                AcceptAndCopy = 10001,               //  the number of times the OK-COPY button is selected in the product selection
                AcceptAndNew = 10002,                //  the number of times the OK-NEW button is selected in the product selection
                LimitationDoubleClick = 10003,       //   the number of times the limitations are double-clicked
                PricingTab = 10004,                  //  the number of times the pricing tab is accessed
                DescriptionTab = 10005,              //  the number of times the description tab is opened
                ChangeButton = 10006,                //  the number of times a window or layout is changed in the product selection
                ViewDataBOM = 10007,                 //  the number of times the BOM is viewed in the data view
                ViewDataPricing = 10008,             //  the number of times the pricing is viewed in the data view
                QuestionsAnsweredByPref = 10009,     //  the total number of questions that are answered by preference for each line
                QuestionDefaultedByPK = 10010,       //  the total number of questions defaulted by product key for each line
                QuestionsUnanswered = 10011,         // the total number of questions unanswered for each line
                PKCacheWindowMiss = 10012,           // total number of windows requiring query per line
                PKCacheWindowHit = 10013,            // total number of windows available per line
                PKCacheGrilleAppMiss = 10014,        // total number of grille applications requiring query per line
                PKCacheGrilleAppHit = 10015,         // total number of grille applications available per line
                PKCacheGrillePatternMiss = 10016,    // total number of grille patterns requiring query per line
                PKCacheGrillePatternHit = 10017,     // total number of grille patterns available per line
                PKCachePKLibraryMiss = 10018,        //  total number of PKDs requiring query per line
                PKCachePKLibraryHit = 10019,         // total number of PKDs available per line
                QuickCodeApplied = 10020,            // number of quickcodes being applied 
                FinishSelected = 10021,              // the number of times the Finish button is selected
                FinishAndCopySelected = 10022,       // the number of times the Finish and Copy button is selected
                FinishAndNewSelected = 10023,        // the number of times the Finish and New button is selected
                ZeroSearchResult = 10024,            //  the number of times the product selection returns no results due to search criteria
                PickingNomenclature = 10025,         //  the number of time the product selection is used for picking nomenclature
                MyFavorite = 10026,                  //   the number of time the My Favourite feature is used in the brick system
                LookDimensionWorkflowFinished = 10027, //  the number of time when the size recommendation is focused on look but with correct size or is accepted automatically by the number of finish (Layout and window step depends on whether they are correct)
                StandardSizedRecommendationUsed = 10028,//   the number of time the finish button is selected with a standard size to look opening chosen based on the size recommendation
                FeatureSearch = 10029,               // feature search, also part of hardware search but may be reused for other indutries in the future
                SortByPrice = 10030,                 //the number of times that the user prefers to sort by price
                InfoLinkLaunched = 10031,            // the number of times the information link on the selection screen is selected
				ApplyEditsGloballySelected = 10032,  // BCS-67100 the number of times the Apply Edits Globally button is selected while editing the BCS-66780 line
				ApplyEditsGloballyRejected = 10033,  // BCS-67100 the number of times the user rejects to Apply Edits Globally when prompted after they have modified the BCS-66780 line
				ApplyLineDefaultsSelected = 10034,	 // BCS-67100 the number of times the Apply Line Defaults To All button is selected while editing the BCS-66780 line
				ApplyLineDefaultsRejected = 10035,	 // BCS-67100 the number of times the user rejects to Apply Line Defaults To All when prompted after they have modified the BCS-66780 line
				WarmStartErrorOrWarning = 10036,     // the number of times a warning or error is shown in the warm start acceptance workflow

                /// <summary>
                /// Numbering continues from 10036 with no gap, even across the blank lines.
                /// </summary>
                UsedGuidedProductSelection = 10037, // PK wizard usage.

                AssessmentQuestionMultipleSelectChangeCount = 10038, // number of changes to assessment question of type multiple select
                VisualizationDrawingButtonSelected = 10039, // visualization drawing button selected in product selection
                /* DataSchema End */
	    // Members the business logic names (appended).
	    ConfigureFinish = 10040,
	    ConfigureFinishAndCopy = 10041,
	    ConfigureFinishAndNew = 10042,
	    GPSUseVIMProductionSelection = 10043,
	    GuidedProductSelectionFindMenu = 10044,
	    IgnorePreviousLineChanges = 10045,
	    MyFavoritesUse = 10046,
	    ProductSelectionQuickCode = 10047,
	    UsePreviousLineChanges = 10048,
	    UsedStandardSizeRecommendationCB = 10049,
	    WindowSizeCB = 10050,
	    ApplyingSpecificationChangesToOtherLines = 10051,
	    CancelingApplySpecificationChangesToOtherLines = 10052,
                RunReport = 10053,
                Add = 10054,
                // Named by 078 (CenterpointQuoteControls).
                ClientChange = 27,
        // Named by 154 (UpdatePK).
        Default = 28, ChargeLine = 29,
        // Named by 123 (BaseQuoteHeader).
        EffectiveDateOverrideSwitch = 10055,
                // Named by 009 (WeltaRia.ClientApplication).
                CopyLineItemWithSetupCharge = 10056,
                // Named by 009 (WeltaRia.ClientApplication).
                AssessmentsRequestingAdditionalConfigurations = 10164,
                // Named by 009 (Form1).
                APReportOption = 10165, Copy, NewQuote, OpenQuote, Order, ServiceChargesReset,
                AddLine = 10171,
                AttributeDisplayActivated = 10172,
                BuildAllActivated = 10173,
                BuildAllLinesCreated = 10174,
                ConfiguratorOperation_GlobalMargin = 10175,
                PreferenceSelected = 10176,
                InstallationCharge = 10177,
                // Named by the configurator's drawing (132).
                IsometricViewsPerUserSession = 10178,
                // Named by the configurator's screens (132).
                ApplyCompanyDefaults = 10179,
                DeclineCompanyDefaults = 10180,
                FeatureSearchValueEntered = 10181,
                GuidedProductSelectionSearch = 10182,
                GuidedProductSelectionUsed = 10183,
                InfoLink = 10184,
                NomenclatureSearch = 10185,
                PartialProductMatchListResort = 10186,
                ZeroProductMatchesFound = 10187,
                // Named by 132's steps configurator (appended).
                BuildFromDefaults = 10188,
                CompleteQuickly = 10189
	}
}
