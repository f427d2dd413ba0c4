using System;

namespace ZALDETIA.CommonLibrary
{
	/// <summary>
	/// InstallationMaterialTypes has the same members in the same order, so their integer values
	/// match one to one. Reordering either enum on its own breaks that match.
	/// </summary>
	public enum InstallationLaborTypes
	{
		FixedPrice,
		/// <summary>
		/// UI: Percent of Line Price
		/// </summary>
		PercentOfLinePrice,
		UOMLengthPrice,
		UOMSquarePrice,
		UOMLengthPriceRange,
		UOMSquarePriceRange,
		/// <summary>
		/// UI: UOM Length Percent
		/// </summary>
		UOMLengthPercentRange,
		/// <summary>
		/// UI: UOM Square Percent
		/// </summary>
		UOMSquarePercentRange,
	    // Members the business logic names (appended).
	    Area = 8,
	    L3x3xT = 9,
	    Linear = 10,
	    PercentArea = 11,
	    PercentLinear = 12,
	    TieredLinear = 13
	}

	public enum InstallationLineType
	{
		/// <summary>
		/// The values are 0 and 5, not contiguous, so a value cast from an integer should be
		/// checked against the defined members.
		/// </summary>
		Windows = 0,
		Doors = 5,
		Plain = 6
	}

	public enum InstallationMaterialTypes
	{
		FixedPrice,
		/// <summary>
		/// UI: Percent of Line Price
		/// </summary>
		PercentOfLinePrice,
		UOMLengthPrice,
		UOMSquarePrice,
		UOMLengthPriceRange,
		UOMSquarePriceRange,
		/// <summary>
		/// UI: UOM Length Percent
		/// </summary>
		UOMLengthPercentRange,
		/// <summary>
		/// UI: UOM Square Percent
		/// </summary>
		UOMSquarePercentRange,
	    // Members the business logic names (appended).
	    Area = 8,
	    L3x3xT = 9,
	    Linear = 10,
	    PercentArea = 11,
	    PercentLinear = 12,
	    TieredLinear = 13
	}

	public enum InstallationQuantityTypes
	{
		Static,
		/// <summary>
		/// UI: Line Qty
		/// </summary>
		MatchLineQty,
		/// <summary>
		/// UI: Added to Line Qty
		/// </summary>
		AddToLineQty
	}

	public enum InstallationRangeTypes
	{
		Material,
		Labor
	}

	public enum InstallationTaxSelections
	{
		TaxExempt,
		/// <summary>
		/// UI: Tax 1
		/// </summary>
		Tax1,
		/// <summary>
		/// UI: Tax 2
		/// </summary>
		Tax2,
		/// <summary>
		/// UI: Tax 1 & 2
		/// </summary>
		Tax1AndTax2
	}

	public enum InstructionTypes
	{
		/// <summary>
		/// The values are explicit and run without a gap from 0 to 121. New instructions should
		/// take the next number, 122, and existing numbers should never be reused.
		/// </summary>
		None = 0,
		FrameWidth = 1,
		FrameHeight = 2,
		FrameHeadWidth = 3,
		FrameSillWidth = 4,
		FrameLeftHeight = 5,
		FrameRightHeight = 6,
		FrameColor = 7,
		GlassWidth = 8,
		GlassHeight = 9,
		GlassArea = 10,
		GlassThickness = 11,
		GlassType = 12,
		GlassTint = 13,
		GlassOverallThickness = 14,
		GlassOutsideRadius = 15,
		GlassOutsideMinorRadius = 16,
		GlassOutsideMajorRadius = 17,
		GlassStopWidth = 18,
		GlassStopHeadWidth = 19,
		GlassStopSillWidth = 20,
		GlazingBeadWidth = 21,
		SwiggleThickness = 22,
		SashWidth = 23,
		SashHeight = 24,
		JambWidth = 25,
		JambHeight = 26,
		ScreenWidth = 27,
		ScreenHeight = 28,
		ScreenColor = 29,
		ScreenStopHeight = 30,
		ScreenRetainerWidth = 31,
		TrackWidth = 32,
		TrackInsideWidth = 33,
		TrackOutsideWidth = 34,
		GrilleType = 35,
		GrilleNotchLocations = 36,
		GrilleColor = 37,
		Width = 38,
		Height = 39,
		LeftSill = 40,
		RightSill = 41,
		Sill = 42,
		LeftSide = 43,
		RightSide = 44,
		LeftHead = 45,
		RightHead = 46,
		Head = 47,
		OutsideRadius = 48,
		InsideRadius = 49,
		OutsideMinorRadius = 50,
		InsideMinorRadius = 51,
		OutsideMajorRadius = 52,
		InsideMajorRadius = 53,
		MinorRadiusHorizontalDistance = 54,
		MajorRadiusHorizontalDistance = 55,
		PeakLocation = 56,
		PitchOffset = 57,
		Area = 58,
		CutAngle = 59,
		GlassGlazing = 60,
		GlassTempering = 61,
		GlassArgon = 62,
		GlassBreatherTubes = 63,
		GlassSpacerType = 64,
		GlassObscureType = 65,
		GlassDecorativePattern = 66,
		GlassCaming = 67,
		GlassSpandrelType = 68,
		GlassSpandrelLocation = 69,
		GlassShapeOldCastle = 70,
		GlassShapeCardinal = 71,
		GlassShape = 72,
		Side = 73,
		ProfileCategory = 74,
		ProfileNumber = 75,
		ProfileWidth = 76,
		ProfileThickness = 77,
		MaterialType = 78,
		NumberOfSkins1 = 79,
		NumberOfSkins2 = 80,
		NumberOfSkins3 = 81,
		NumberOfSkins4 = 82,
		PressNumber = 83,
		CutLength = 84,
		ProfileNumber1 = 85,
		ProfileNumber2 = 86,
		ProfileNumber3 = 87,
		ProfileNumber4 = 88,
		ProfileNumber5 = 89,
		Color = 90,
		Comment1 = 91,
		Style1 = 92,
		Style2 = 93,
		RepeatCount = 94,
		Dimension1 = 95,
		Dimension2 = 96,
		Dimension3 = 97,
		Dimension4 = 98,
		Dimension5 = 99,
		Dimension6 = 100,
		Dimension7 = 101,
		Dimension8 = 102,
		Scrap = 103,
		Comment2 = 104,
		CutAngle2 = 105,
		CutAngle3 = 106,
		CutAngle4 = 107,
		CutAngle5 = 108,
		PurchasingDescription = 109,
		StockNumber = 110,
		SpacerStock = 111,
		GasStock = 112,
		GrilleStock = 113,
		WidthAdjust = 114,
		HeightAdjust = 115,
		SpecialStock1 = 116,
		SpecialStock2 = 117,
		SpecialStock3 = 118,
		SpecialStock4 = 119,
		SpecialStock5 = 120,
		MirrorImage = 121,
	}

	public enum InsuranceChargeType
	{
		None,
		Wrap,
		OCIP,
		Freight = 3
	}

	public enum ItemStatusTypes
	{
		Base
	}

	public enum JobNoticeStatusTypes
	{
		Completed,
		NotApplicable,
		Open,
		Priority,
		Received,
		Sent
	}

	public enum JobStatusTypes
	{
		Active,
		Inactive,
		Deleted,
		Hold
	}

	public delegate bool LaunchConfigurator(int row, ZALDETIA.CommonLibrary.Quotation.clsQuotation quote);

	public enum LicensedModules
	{
		WorkflowQueue,
		InstallationServiceResourceScheduling,
		Quoting = 2,
		ProductionPlus = 3,
		C = 4,
		CenterPoint = 5,
		TouchTime = 6,
		// Named by 152's helpers (ZALDETIA.HelperClasses).
		Production = 7, Service,
	    // Members the business logic names (appended).
	    CenterTrack = 9,
	    DriverOperations = 10,
	    Install = 11,
	    Installation_Charge = 12,
	    TouchTimes = 13,
	    UpdatePk = 14,
		// Named by 009 (WeltaRia.ClientApplication).
		ServiceOrder = 15,
		// Named by 009 (Form1).
		WorkFlow = Workflow, ResourceScheduling = 16, Workflow,
		// Named by 194 (ResourceScheduling): licence keys, so new values.
		ImagingXP = 18, ParadigmCalendars = 19,
		// Named by 029 (copying installation charges): a licence key, so a new value.
		Contracts = 20,
		// Named by 078 (line-level installation charges): a licence key, so a new value.
		ProgrammingPoints = 21
	}

	public enum LimitedActionsStatusLevel
	{
		None,
		Quote,
		Order,
		QuoteLine,
		QuoteOrder
	}

	public enum LimitedCachingObjectType
	{
		Window,
		GrilleApp,
		GrillePattern,
		PKLibrary
	}

	public enum LineEditRequestType
	{
		None,
		NewLine,
		EditLine,
		DeleteLine,
		CopyLine,
		ChangeQuantity,
		ChangePricingPreferences,
		EditCustomerCustomPricing,
		QuoteHeaderFieldChange,
		GlobalPricingChange,
		InsertLine,
		CopyAndEditLine = 11,
		// Named by 009 (Form1).
		Configure = 12, DeleteMove, GlobalChange, LineMasterLabourChange, ProductConfigurator,
		ChangeLevel = 17,
		EditQuoteHeader = 18,
		RefreshLineItemMasters = 19,
		VendorLineQuantityChange = 20,
	}

	public enum LineItemControlDictionaryTypes
	{
		Hardware,
		Software
	}

	public enum LineItemControlViews
	{
		Full,
		Lite,
		MultiLine,
		SkuMasterView = 3,
	    // Members the business logic names (appended).
	    CommonView = 4,
	    FullView = 5,
		// Named by 009 (Form1).
		PrimDraw = 6,
		Image
	}

	public enum LineItemDisplayColumns
	{
		Padding,
		Expander,
		BrandIcon,
		LineNumber,
		Qty,
		IconDisplay,
		LeadTime,
		PKVersion,
		Image,
		Description,
		Comment,
		Icons,
		PKMessage,
		PriceButton,
		Price,
		List,
		Extended,
		Splitter,
		ErrorMessage,
		Promotion,
		Reject,
		PaddingEnd,
		CustomControl,
		CustomControlExpander,
		SKUIdentifier,
		MfrPrice,
		MfrExtPrice,
		CtrPrice,
		CtrExtPrice,
		CommentRoom = CtrExtPrice + 1,
		ExtraIcons,
		Icon,
		Ignore,
		ItemNote,
		Item_Note_Checkbox,
		LineItemControl,
		LiteMessage,
		LitePromotion,
		Other,
		Prod,
		Spacer,
		Quantity,
		PricingButton,
		SKUText,
		Rejected,
		ListPrice,
		ExtendedPrice,
		Line,
		PKNumber,
		// Named by 232: the splitter column kind (its own value: the header's column list holds each value once), and no column.
		SplitterWidth,
		None,
		UDF1 = 51,
	}

	public enum LineItemDisplayGridTypes
	{
		Main,
		Price
	}

	public enum LineItemDisplayPriceTypes
	{
		None,
		Manufacturer,
		Dealer,
		Customer,
		Unknown
	}

	public enum LineItemDisplayType
	{
		LineItemMaster,
		LineItem,
		InvalidData,
		SetupCharge,
		LineItemMasterNoumenon = 4,
		// Named by 009 (WeltaRia.ClientApplication).
		ChildLineNumber = 10, Normal = 11
	}

	public enum LineItemLockType
	{
		NotLocked,
		Return,
		ReceivedForReturn,
	    // Members the business logic names (appended).
	    ieLockedAfterReceive = 3,
	    // Named by 109 (TrackingShared's sales order display).
	    LOCKED = 4,
		// Named by 009 (WeltaRia.ClientApplication).
		LockedFromFlatFee = 5
	}

	public enum LineItemMasterHashCodeTypes
	{
		HashCode,
		IntegrationHashCode,
		HashCodeNoLineItemNumbers,
		HashCodeLineItemNumbers,
		HashCodeOrder,
		CustomIntegrationHashCode
	}

	public enum LineItemOptionsExtractedStatus
	{
		/// <summary>
		/// This line has not had its options extracted
		/// </summary>
		NotExtracted,
		/// <summary>
		/// This line has had its options extracted to an options Dataset in the DataManager
		/// </summary>
		Extracted,
		// the name the line item options extract gives a line still to extract (appended)
		NotStarted = NotExtracted
	}

	public enum LineItemPriceCategory
	{
		Price,
		ListPrice,
		ExtendedPrice
	}

	public enum LineItemPriceType
	{
		Customer,
		Dealer,
		Manufacturer
	}

	public enum LineItemPricingDisplayType
	{
		Empty,
		TBD,
		Price,
		LockPrice,
		Calculated,
		NotApplicable
	}

	public enum LineItemViews
	{
		QuoteView,
		POView
	}

	public enum LineItemWarrantyStatus
	{
		NotSet,
		Active,
		Expired,
		FulFilled,
		Paid = 4
	}

	public enum LoadQuoteAction
	{
		Cancel,
		CopyAndImport,
		Import,
		Open,
		// Named by 009 (Form1).
		Abort = 4, OpenLocal, OpenLocalReadOnly
	}

	/// <summary>
	/// SerializationType has only Enum = 1, so a default value of 0 passed for eSerializationType
	/// has no defined name.
	/// </summary>
	public delegate void LoadSerialization(System.Object Object, System.Type ClassName, String PropertyType, string PropertyName, SerializationType eSerializationType, string Value);

	public enum LockPricesTypes
	{
		NoChange,
		Yes,
		No,
	}

	public enum Lockup
	{
		/// <summary>
		/// The values are explicit, and each level includes the one before it, so a larger value
		/// means more is covered.
		/// </summary>
		None = 0,
		Installation = 1,
		InstallationAndVerification = 2
	}

	public enum LoginState
	{
		LoginFail,
		LoginPass,
		RunAutoLoader,
		UpdateAutoloader,
		BadUserNameOrPassword,
		SystemError,
		LastLoginTooOld,
		AlreadyLoggedIn,
		ServerTimeSyncIssue,
		SuccessButPasswordAboutToExpire,
		PasswordExpired,
		NoClients,
		LoginSkipped,
		NetworkProblems,
		NeverLoggedIn,
		ForcedLocalLogin,
		IncompatibleVersion,
		LocalDatabaseCorrupt,
		None = 18,
		Cancel, Retry, MirrorConnectFailure, FailNoLogin, FailUpdateRequired, SuccessForceSync,
		FailInvalidUsernameForActivation, FailAccountLocked, FailDuplicate, Register_Send_Email,
		FailActivateUser, FailPasswordCreation, ProceedWithFailedServerLogin, FailDisjoint,
		// The main program's own state.
		concurentSessionNoBackgroundSync = FailDisjoint + 1,
		// The login's business logic when the user cancels its progress: not the login cancelled for the autoloader (Cancel).
		UserExit
	}

	public enum MOTDSupportedApplications
	{
		Centerpoint,
		Calnovio
	}

	public enum ManufacturerMeasurementTypes
	{
		Metric,
		Imperial,
		/// <summary>
		/// Imperial Decimal
		/// </summary>
		ImperialFeet,
		ImperialInches,
		/// <summary>
		/// Measurement kinds run from 0 to 3 and unit-of-quantity kinds start at 101, so
		/// SquareMeters is 102 and Hours is 106. New length systems must stay below 101 to keep the
		/// two ranges apart.
		/// </summary>
		Square = 101,
		SquareMeters,
		SquareFeet,
		LinealMeters,
		LinearlFeet,
		Hours,
	    // Members the business logic names (appended).
	    Unknown = 107,
	    // Members the business logic names (appended).
	    DecimalFeet = 108,
	    DecimalInches = 109,
	    FractionalInches = 110,
		// Members the PK libraries name (appended).
		Decimal = 111,
	    // Members the PK libraries name (appended).
	    DecimalFoot = 134,
	    DecimalInch = 135,
	    Decimal_CentiMeters = 136,
	    Decimal_Feet = 137,
	    Decimal_Feet_Inches = 138,
	    Feet = 139,
	    Fraction = 140,
	    Fractional_Feet_Inches = 141,
	    ManufacturerTypeMetric = 142,
	    MetricCentimeter = 143,
	    Milimeter = 144,
	    Millimeters = 145,
	    eInches = 146,
	    mtFeetInches = 147,
	    mtMillimeters = 148,
		// Named by 139 (ProductConfigurator360's backend measurement).
		Exact = 149,
		// Named by the configurator's screens (132).
		Inch = 150,
		// Named by the room configurator (193).
		Double = 151,
		// Named by 132's steps configurator (appended).
		One_Inch_Nominal = 152
	}

	public enum MeasurementTypesFractionTolerance
	{
		Eight,
		Sixteen,
		ThirtyTwo,
		SixtyFour,
		// Named by the configurator's screens (132).
		ThirtySecondsOver = 4
	}

	public enum MessageEncodingType
	{
		Text,
		Binary,
		GZip
	}

	public enum MessageLevel
	{
		None,
		/// <summary>
		/// User can proceed with warning
		/// </summary>
		SoftStop,
		/// <summary>
		/// User canNOT proceed
		/// </summary>
		HardStop,
		// Named by 009 (WeltaRia.ClientApplication).
		Error = 4
	}

	public enum MissingPKPrompts
	{
		OpenQuote,
		DownloadPK,
		Cancel,
		UpdatePK,
		Normal,
		WhenExternalUser,
		Download = DownloadPK,
		Open = OpenQuote,
		// Named by 009 (Form1).
		AlwaysPrompt = 6, DownloadLatest, DownloadMissing, IgnoreMissingPK
	}

	public enum MultilevelBomLevelTypes
	{
		NotSet,
		Common,
		Windows,
		// Named by 269 (PK testing: the BOM paths of a mulled unit's windows and mullion types).
		WindowIndex, MullenTypeIndex
	}

	public enum NFRCCacheResults
	{
		Success,
		Fail_NoResult,
		Fail_Ambiguous,
		Fail_OtherErrors
	}

	public enum NFRCFields
	{
		//Numeric Keys first
		CPDNumber,
		CPDProductLine,
		ManufacturerProductCode,
		Pane1,
		Pane2,
		Pane3,
		Pane4,
		Pane5,
		Pane6,
		Pane7,
		Pane8,
		PaneThickness1,
		PaneThickness2,
		PaneThickness3,
		PaneThickness4,
		PaneThickness5,
		PaneThickness6,
		PaneThickness7,
		PaneThickness8,
		GapWidth1,
		GapWidth2,
		GapWidth3,
		GapWidth4,
		GapWidth5,
		GapWidth6,
		GapWidth7,
		GapFill1,
		GapFill2,
		GapFill3,
		GapFill4,
		GapFill5,
		GapFill6,
		GapFill7,
		GapFillPct1,
		GapFillPct2,
		GapFillPct3,
		GapFillPct4,
		GapFillPct5,
		GapFillPct6,
		GapFillPct7,
		EmissivitySurface1,
		EmissivitySurface2,
		EmissivitySurface3,
		EmissivitySurface4,
		EmissivitySurface5,
		EmissivitySurface6,
		EmissivitySurface7,
		EmissivitySurface8,
		EmissivitySurface9,
		EmissivitySurface10,
		EmissivitySurface11,
		EmissivitySurface12,
		EmissivitySurface13,
		EmissivitySurface14,
		EmissivitySurface15,
		EmissivitySurface16,
		TintCode,
		SpacerCode,
		GridCode,
		GridSize,
		FrameEmissivity,
		FrameAbsorptance,
		FrameCode,
		SashCode,
		DoorDescription,
		DoorCoreFill,
		DoorSubstructure,
		DoorSkinMaterial,
		DoorPanelMaterial,
		//Non-Key ATTRIBUTES
		[IsValueType]
		UFactor,
		[IsValueType]
		SHGC,
		[IsValueType]
		VT,
		[IsValueType]
		CR,
		/// <summary>
		/// Marked with SqlDistinctInvalid, unlike the other fields; code that reads that attribute
		/// treats this field apart from the others.
		/// </summary>
		[SqlDistinctInvalid]
		ExtraFields,
		CPDManufacturerIdentifier,
		CPDIACode,
		CPDProductLineNumber,
		CPDProductNumber,
		CPDProductIndex,
		GRPID,
		ExtraCode1,
		ExtraCode2,
		ExtraCode3,
		ExtraCode4,
		ExtraCode5,
		ExtraCode6,
		ExtraCode7,
		ExtraCode8,
		ExtraCode9,
		ExtraCode10,
		ExtraCode11,
		ExtraCode12,
		ClientSpecificLabelsID,
		CustomerNFRCLabelsID,
		Film,
		FilmSpacer,
		FrameSightLineEndExt,
		FrameSightLineHeaderExt,
		FrameSightLineJambExt,
		FrameSightLineMidExt,
		FrameSightLineRailExt,
		FrameSightLineSillExt,
		FrameSightLineStileExt,
		GapFill,
		GapFillLeftExt,
		GapFillMidHorzExt,
		GapFillMidVertExt,
		GapFillPct,
		GapFillPctLeftExt,
		GapFillPctMidHorzExt,
		GapFillPctMidVertExt,
		GapFillPctRightExt,
		GapFillPctSillExt,
		GapFillPctTopExt,
		GapFillRightExt,
		GapFillSillExt,
		GapFillTopExt,
		ID,
		NFRCDefaultLabelsID,
		NoNFRCField,
		RowID,
		Spacer
	}

	public enum NewQuoteRecordSortingEnum
	{
		NotSpecified = 0,
		DefaultClient = 1,
		GoToTopOfPage = 2,
		NameDescending = 3
	}

	/// <summary>
	/// Error is 0, which is also the default, so a note structure that was never set reads as
	/// Error.
	/// </summary>
	public enum NoteStructureVersion
	{
		/// <summary>
		/// Used to detect if the documnet has put any garbage in the notestructure.
		/// </summary>
		Error = 0,
		/// <summary>
		/// Origional version, N1 to N6 are plain text, no egret controls supported
		/// </summary>
		PlainText = 1,
		/// <summary>
		/// All N1 to N6 are serialized clsFormattedStringCollection with Egret RichText supported enabled
		/// </summary>
		RichTextVersion1 = 2,
		/// <summary>
		/// N1 is new structure with last updated by and time, N2 to N6 plain text
		/// </summary>
		PlainTextWithLastUpdated = 3,
		// Named by 087 (the invoice XML creator) (appended).
		Version3 = PlainTextWithLastUpdated
	}

	public enum NoteTypes
	{
		/// <summary>
		/// Name1 = Internal, Name2 = Overview
		/// </summary>
		Note1,
		/// <summary>
		/// Name1 = Order Acknowledgement Notes, Name2 = Specifications
		/// </summary>
		Note2,
		/// <summary>
		/// Name1 = Factory Notes, Name2 = Schedule
		/// </summary>
		Note3,
		Note4,
		Note5,
		Note6,
		Count
	}

	public enum NotificationActions
	{
		MoveTask,
		ChangeDeadline,
		MoveEnd,
		TaskOverdue,
		TaskDoneEarlier,
		TaskBecomesUnreachable,
		// Named by 152's helpers (ZALDETIA.HelperClasses).
		BufferDaysChange = 6, Completed,
		// Named by 219 (the workflow screens).
		DeadlineChange = 8, EffortChange = 9, EndDateChanged = 10, None = 11, Slip = 12, StartDateChanged = 13,
		// Named by 078 (workflow queue).
		Accept = 14
	}

	/// <summary>
	/// The parameters are all bool and positional, so callers must keep the argument order exactly;
	/// swapping two flags still compiles.
	/// </summary>
	public delegate bool OnSaveCurrentQuote(ZALDETIA.CommonLibrary.Quotation.clsQuotation quote, bool reopen, bool updateTimeStamp, bool saveToServer, bool checkReorder, bool checkCertifyStatus, bool skipMasterControlValidation, bool askUserAboutServerSave, bool secondaryPass, bool forceServerSave);

	public enum OrderAckTypes
	{
		None,
		Email,
		ShortFax,
		LongFax
	}

	public enum OrderIntegrationDisplay
	{
		NoUI,
		All,
		ErrorsOnly,
		// Named by 009 (Form1).
		Automatic = 3, DisplayWithSuccess, Save
	}

	/// <summary>
	/// These are hardcoded types based on the integration id of the order type
	/// </summary>
	public enum OrderTypeHardcodedType
	{
		/// <summary>
		/// No hardcoded type
		/// </summary>
		None,
		/// <summary>
		/// These orders are not exported like regular orders. They are exported as returns. Also custom
		/// order verification is exported (as exception notes) as when as regular order. Also we do not execute
		/// integration based rules from the line item's PK test results since many of them would be these downgrade
		/// exceptions. Also we do NOT carry the quote pricing to the ZALDETIA_ORHDR table. Only the user input discounts
		/// are carried  as those are explicitly added by the user.
		/// </summary>
		ReturnQuote,
		/// <summary>
		/// Similar to ReturnQuote with the exception that the regular guest rows are exported for every service item.
		/// </summary>
		ServiceQuote,
		/// <summary>
		/// This is kind of like the ServiceQuote except it includes at least one return to represent the sales rep
		/// doing the replacement.
		/// </summary>
		ServiceQuoteWithReturns
	}

	public enum OtherConfigurationTechnologies
	{
		/// <summary>
		/// Null is also possible
		/// </summary>
		None,
		/// <summary>
		/// Refers to a single non-configurable item that can not be broken down.
		/// </summary>
		StockUnit
	}

	/// <summary>
	/// Members run from oldest to most recent, which gives ascending numeric order. Sorting on the
	/// value therefore groups dates chronologically, and new buckets must be inserted in the same
	/// order.
	/// </summary>
	public enum OutlookStyleDates
	{
		Unknown,
		Older,
		LastMonth,
		ThreeWeeksAgo,
		TwoWeeksAgo,
		LastWeek,
		Monday,
		Tuesday,
		Wednesday,
		Thursday,
		Friday,
		Saturday,
		Sunday,
		Yesterday,
		Today
	}

	public enum PKAutomationTemplateTypeEnum
	{
		PKTestBed,
		PKDatabase,
		ConformanceTest = 2,
	}

	/// <summary>
	/// </summary>
	/// <remarks>
	/// These values are sum-able/bitwise-combination-able and in fact are at present
	/// </remarks>
	[Flags()]
	public enum PKCacheLogLevels
	{
		/// <summary>
		/// Flag values are single bits, so several log levels can be OR'd together; a new level
		/// needs the next unused power of two, e.g. 0x80.
		/// </summary>
		None = 0x00,
		Hit = 0x01,
		Miss = 0x02,
		InitialCounts = 0x04,
		AssemblyLoading = 0x08,
		MRUPreLoad = 0x10,
		MRUEviction = 0x20,
		ClassAddedToCache = 0x40,
		// Named by 059's window and door configurator: the cache's counts once it is built.
		MRUContents = 0x80
	}

	public enum PKConversionErrorLevels
	{
		/// <summary>
		/// Product can continue on after the error occurs
		/// </summary>
		Error,
		/// <summary>
		/// This is just informational
		/// </summary>
		Warning,
		/// <summary>
		/// Product can NOT continue on after the error occurs.
		/// </summary>
		FatalError,
		// Named by 269 (PK testing: the PK conversion message levels it counts and reports).
		MinorNote, FullLog, Medium
	}

	public enum PKDLLTypes
	{
		Window,
		Windowset,
		Common,
		GrilleApp,
		GrillePattern,
		Library,
		Parametric,
		WindowGroup,
		Wrap,
		PKLibrary,
		GrilleEngine,
		WorkStation,
		Database,
		AttributeDB,
		LocalDLL,
		GenericAPIDLL_PSWindows,
		// Named by 059's window and door configurator (appended).
		Glass = 16,
		MRU = 17,
		MRUMapping = 18,
		MuntinGrid = 19,
		Spacer = 20,
		Tube = 21,
		// The warm start's brand local database (059's WarmStartFindPKFile): not a local DLL.
		LocalDB = 22
	}

	/// <summary>
	/// </summary>
	/// <remarks>
	/// These values represent the PKDLLTypes with a special attention to 
	/// power-of-2 integer values which will allow bit-wise floating 
	/// combinations or simple masking considerations of the values
	/// </remarks>
	[Flags()]
	public enum PKDLLTypesFlags
	{
		/// <summary>
		/// Each member must stay a distinct power of two so that combinations can be tested with a
		/// bitwise AND. PKDLLTypes has AttributeDB but this set stops at Database, so not every
		/// PKDLLTypes value has a flag here.
		/// </summary>
		None = 0x00,
		/// <summary>
		/// These flag values are not the same numbers as PKDLLTypes, where Window is 0 and Database
		/// is 12, so converting between the two enums needs an explicit mapping rather than a cast.
		/// </summary>
		Window = 0x01,
		Windowset = 0x02,
		Common = 0x04,
		GrilleApp = 0x08,
		GrillePattern = 0x10,
		Library = 0x20,
		Parametric = 0x40,
		WindowGroup = 0x80,
		Wrap = 0x100,
		PKLibrary = 0x200,
		GrilleEngine = 0x400,
		WorkStation = 0x800,
		Database = 0x1000
	}

	public enum PKReleaseDescriptions
	{
		/// <summary>
		/// Not Currently Supported, but here for the future
		/// </summary>
		NonConfigPArt = 1,
		/// <summary>
		/// The values are explicit and not contiguous, so they should be matched by name or exact
		/// value; looping over the range from 1 to 26 would hit unnamed numbers.
		/// </summary>
		Catalog = 8,
		Part = 13,
		Archive = 20,
		DesignPoint = 21,
		PKRelease = 22,
		Image = 23,
		Publish = 24,
		AutoArchivePK = 25,
		AutoArchiveImage = 26
	}

	public enum PKReleaseTypes
	{
		Normal = 0,
		HotFix = 1
	}

	public enum PKTestGroupTypes
	{
		Basic = 0,
		SizeGrid = 1,
		CustomDimension = 2,
		// Named by 269 (PK testing).
		CallSize = 3, CommonTest, CustomFrameSize, Grouped, StandardFrameSize
	}

	public enum PKTestResultsTypeEnum
	{
		/// <summary>
		/// Numbering starts at 1, so a default value of 0 is not a valid result type. Each
		/// following member is one higher, making ExtraDataError 15.
		/// </summary>
		Drawing = 1,
		PKConversion,
		PKConformanceRules1,
		PKConformanceRules2,
		BOM,
		Pricing,
		Fatal,
		CustomerPricing,
		Nomenclature,
		Success,
		DealerPricing,
		ZeroPrice,
		PriceExceedsMaxAllowed,
		LimitationError,
		ExtraDataError
	}

	public enum PKTestingBOMCompareErrorType
	{
		/// <summary>
		/// Numbering starts at 1, so 0 stands for no error type; WindowRemoved is 14.
		/// </summary>
		LineItemAdded = 1,
		LineItemRemoved,
		LineItemPropertyChanged,
		AssemblyAdded,
		AssemblyRemoved,
		AssemblyPropertyChanged,
		PartAdded,
		PartRemoved,
		PartPropertyChanged,
		InstructionAdded,
		InstructionRemoved,
		InstructionPropertyChanged,
		WindowAdded,
		WindowRemoved
	}

	/// <summary>
	/// The enum is stored as a byte, so its values must stay between 0 and 255. With no member at
	/// 0, a default value has no name.
	/// </summary>
	public enum PKTestingExtraDataErrorTypes : byte
	{
		FieldAdded = 1,
		FieldRemoved,
		FieldChanged
	}

	/// <summary>
	/// The enum is stored as a byte; None = 0 is the default, and AnswerChanged through
	/// TooManyAnswersRemoved take 1 to 9.
	/// </summary>
	public enum PKTestingQAErrorTypes : byte
	{
		None = 0,
		AnswerChanged = 1,
		QuestionAdded,
		QuestionRemoved,
		AvailableAnswerAdded,
		AvailableAnswerRemoved,
		LockedAdded,
		LockedRemoved,
		TooManyAnswersAdded,
		TooManyAnswersRemoved,
		AnswerAdded,
		AnswerDeleted,
		QuestionHidden,
		QuestionReset
	}

	public enum PKTypes
	{
		/// <summary>
		/// A normal PK that cal ALSO be certified
		/// </summary>
		General,
		InternalTesting,
		/// <summary>
		/// Not Quotable
		/// </summary>
		Internal,
		Server,
		Standard = 4,
		Manufacturer = 5,
		UnSupported = 6,
		// Named by 009 (WeltaRia.ClientApplication).
		Release = 17,
		// Named by 019 (PK management: how a PK without a type is listed).
		Web = 18
	}

	/// <summary>
	/// The enum is stored as a byte and None = 0 is the default.
	/// </summary>
	public enum PartUnitOfMeasureSource : byte
	{
		None = 0,
		Resell = 1,
		CutLength = 2,
		// Members the configurator's screens name (appended).
		List = 3,
		Quote = 4
	}


	public enum PaymentMethodEnum
	{
		/// <summary>
		/// None is -1, so an unset value can't be mistaken for Cash (0). CreditCard and Check take
		/// 1 and 2 implicitly, and Finance jumps to 4, which leaves 3 unused.
		/// </summary>
		None = -1,
		Cash = 0,
		CreditCard,
		Check,
		Finance = 4,
	}

	public enum PaymentTypes
	{
		Cash,
		Credit,
		/// <summary>
		/// UI: Check #123456 
		/// </summary>
		Check,
		RefundAsCheck,
		RefundAsCreditCard,
		RefundAsFullCreditOnAccount,
	}

	public enum PerformUpdatePKSkipReason
	{
		/// <summary>
		/// Executed
		/// </summary>
		None,
		DealerVendorLine,
		SpecialOrderApproved,
		PastLRD,
		IsCanceled,
		IsLocked,
		/// <summary>
		/// Evaluated to false by client business rules
		/// </summary>
		CustomLogicSkip,
		NoUpatesNeeded,
		SpecialUnitSubmitted = 8,
		// Named by 152's helpers (ZALDETIA.HelperClasses).
		CustomSkipUpdateMessageGiven = 9
	}

	public enum PostalCodeSearchField
	{
		PostalCode,
		City,
		County
	}

	public enum PreferenceTypes
	{
		User,
		Quote,
		Client,
		Contact,
		PricingProfile,
		Normal,
		Global,
		Custom,
		Territory,
		// Named by 233 (PreferencesDisplay).
		ParentQuote, ChildQuote, Product, QuotePricing, DefaultPricing
	}

	public enum PriceModOverrideType
	{
		Unknown,
		ManualOverride,
		GlobalChange,
		PKType1,
		ReasonCode,
		DealerMarkup,
		// Named by 078 (CenterpointQuoteControls).
		DealerPriceOverride = 6,
		// 233's name for the reason code override (the discount of the chosen reason code).
		Code = ReasonCode,
		// Named by 152's helpers (ZALDETIA.HelperClasses).
		Replace = 7,
		Customer = 8,
		// Named by 070 (LineItemInfo: a reason code discount).
		Discuda = 9,
		// The PK libraries' name for no override (appended).
		None = Unknown
	}

	public enum PricingDisplayLocations
	{
		LineItemControl,
		TotalsPanel
	}

	public enum PricingDisplayTypes
	{
		ManufacturerPrice,
		ManufacturerListPrice,
		ManufacturerListExtPrice,
		DealerPrice,
		DealerListPrice,
		DealerListExtPrice,
		CustomerPrice,
		CustomerListPrice,
		CustomerListExtPrice,
		CustomerSubTotalExtPrice,
		TotalFreightSubCust,
		TotalLaborSubCust,
		TotalTaxSubCust,
		DealerSubTotalPrice,
		ManufacturerTotalPrice,
		TotalListPrice,
		TotalDealerPrice,
		TotalCustomerPrice,
		SubTotalDealerPrice,
		SubTotalCustomerPrice,
		TotalManufacturerPrice,
		TotalDealerTax1,
		TotalDealerTax2,
		TotalSurTax,
		TotalPricePayments,
		TotalBalanceDue,
		PromoDiscountAmt,
		TotalGuestPrice,
		CustomerQuoteDiscount,
		/// <summary>
		/// The members before this one take implicit values 0 to 28. DealerQuoteDiscount is set to 43,
		/// past the last member (CustomerPurchaseExtendedPrice, 42), so that TotalDealerSH keeps 29.
		/// The members that follow continue from 30. Adding a member above this point shifts the
		/// earlier values and can make two members share a number.
		/// </summary>
		DealerQuoteDiscount = 43,
		/// <summary>
		/// Line Freight
		/// </summary>
		TotalDealerSH = 29,
		/// <summary>
		/// Line Dist Freight
		/// </summary>
		TotalDealerMisc1,
		/// <summary>
		/// Line Material
		/// </summary>
		TotalDealerHandling,
		SurTaxLimit,
		TotalLabor,
		TotalFreight,
		TotalSalesTax,
		TotalPayments,
		SubSubTotalCustomerPrice,
		SubSubTotalDealerPrice,
		SubTotalManufacturerPrice,
		// Named by 232 (the line item row's extended prices).
		ManufacturerCostExtendedPrice, DealerCostExtendedPrice, CustomerPurchaseExtendedPrice
	}

	public enum PricingVersions
	{
		Live,
		Test,
		Unknown
	}

	public enum PrintDimensionsType
	{
		None,
		RoughOpening,
		FrameSize
	}

	public enum ProdPriorityTypes
	{
		Standard,
		Preffered
	}

	public enum QuestionTypes
	{
		MultiChoiceNumeric,
		FreeNumeric,
		FreeText,
		MultiChoiceText
	}

	public enum QueueBackgroundProcess
	{
		None,
		Order,
		ConvertToOrder = 2,
		// Named by 009 (Form1).
		OrderInBackground = 3
	}

	public enum QueueSaveType
	{
		Server,
		Local,
		Prompt,
	    // Members the business logic names (appended).
	    MirrorSaveInBackground = 3,
	    Off = 4,
	    SaveInBackground = 5,
		// Named by 009 (Form1).
		BackgroundSave = SaveInBackground, AskUserBeforeSaving = Prompt, AlwaysSaveToServer = 6, SaveToServerImmediate
	}

	/// <summary>
	/// Used to grab default QueueSaveType value based on the context of the save action.
	/// </summary>
	public enum QueueSaveTypeContext
	{
		Save,
		Order,
		ProcessOrder = Order,
		// Named by 009 (Form1).
		AfterSave = 2
	}

	/// <summary>
	/// Used to specify the context in which the user can specify a QueueSaveType Override.
	/// </summary>
	[Flags()]
	public enum QueueSaveTypeContextFlags
	{
		/// <summary>
		/// All is -1, so every bit is set and any context, including ones added later, tests as
		/// present. None is 0 and therefore can't be detected with a bitwise AND; compare it with
		/// equality instead.
		/// </summary>
		All = -1,
		None = 0,
		Save = 1,
		Order = 2,
		AutoQuoteThread = 4
	}

	public enum QuickFindSearchType
	{
		/// <summary>
		/// Values start at 1, and Both equals QuoteNumber | IntegrationID (1 | 2 = 3). A
		/// default(QuickFindSearchType) is 0, which matches no member.
		/// </summary>
		QuoteNumber = 1, //SearchByQuoteNumber
		IntegrationID = 2, //SearchByExternalQuoteNumber
		Both = 3,	//SearchByQuoteNumberAndExternalQuoteNumber
		// Named by 009 (FormQuickFind: its quote and order panels search by quote number and by external number).
		Quote = QuoteNumber, Order = IntegrationID
	}

	public enum QuoteAttachmentAccessScope
	{
		/// <summary>
		/// Quote has no preset limitation; Qualified as Default
		/// </summary>
		Any,
		InternalOnly,
	    // Members the business logic names (appended).
	    General = 2,
	    Internal = 3,
	    // Named by 087 (the invoice XML creator) (appended).
	    Dealership = 4
	}

	public enum QuoteAttachmentSource
	{
		unknown = -1,
		CenterPoint,
		TouchQuote,
		/// <summary>
		/// Qualified as TouchQuote Win8
		/// </summary>
		TouchQuoteForWindows,
		WebCenterpoint,
		View,
	    // Members the business logic names (appended).
	    SharePoint = 5,
	    UI = 6,
		// Named by 009 (WeltaRia.ClientApplication).
		AssessmentPdf = 15
	}

	public enum QuoteAttachmentType
	{
		unknown,
		Photo,
		Report,
		Drawing,
		ViewSourcePhoto,
	    // Members the business logic names (appended).
	    None = 5,
		// Named by 009 (WeltaRia.ClientApplication).
		Canvas = 12, Jpeg = 13, SignedDocument = 14,
		// Named by 009 (Form1).
		TouchQuoteSignedDocument = 15,
		// Named by 165 (the mulling options form): a line's photo (the touch quote's camera takes Jpeg) and its thumbnail.
		LIJPEG = Jpeg, LIThumbnail = 16
	}

	public enum QuoteConstructionSubType
	{
		NotSpecified,
		NewConstruction,
		Remodel
	}

	public enum QuoteConstructionType
	{
		NotSpecified,
		Residential,
		Commercial
	}

	public enum QuoteControlTabEnum
	{
		Start,
		RequiredData,
		SoldTo,
		LineItems,
		QuoteStatus,
		RelatedItems,
		History,
		Discounts,
		Billing,
		OnSoldToBillingTab,
		// Named by 123 (BaseQuoteHeader).
		MainQuoteHeader = 10
	}

	public enum QuoteDiscountItemLevelTotalTypes
	{
		LineItem,
		SetupCharge
	}

	public enum QuoteDiscountPriceLevel
	{
		Dealer,
		Customer
	}

	public enum QuoteDiscountValueType
	{
		Percentage,
		FixedAmount,
		Percent = Percentage,
		Amount = FixedAmount,
		Dollar = FixedAmount
	}

	public enum QuoteHeaderFieldTypes
	{
		Other,
		ClientTaxCode,
		Instructions = 2,
		// Named by 123 (BaseQuoteHeader).
		Generic = 3, QuoteHeader, Tax,
		// Named by 009 (Form1).
		HeaderTaxes = 6,
		// Named by 078 (MasterControl: a change in the header's tabs, the dealer field).
		HeaderTabControl = 7, Dealer = 8,
		QuoteName = 9,
	}

	public enum QuoteNoteControlLocation
	{
		None,
		NotesTab,
		OrderVerificationTab,
		QuoteStatus = 3,
		Notes = 4,
		QuoteNotes = 5,
		Body = 6
	}

	public enum QuotePrintHeaderAction
	{
		None,
		New,
		Update,
		Delete
	}

	public enum QuoteSaveContext
	{
		Direct,
		Programmatic,
		// Named by 009 (Form1).
		AutoSave = Programmatic + 1, Certify, FromClientToolBar, FromSend, Interactive, Locked, Manual, Modification, NoContext, Normal, Return, Save, StandardSave, eNone
	}

	public enum QuoteSearchFilterTabs
	{
		General,
		Shipping,
		Billing,
		JobInformation,
		ShippingTab = Shipping,
		BillingTab = Billing,
	    // Members the business logic names (appended).
	    GeneralFields1 = 4
	}

	public enum QuoteSpecialOrderApprovalChanges
	{
		NoChange,
		Yes,
		No,
		// Named by 059's window and door configurator (appended).
		Undefined = 3
	}

	public enum QuoteTabs
	{
		RequiredData,
		SoldTo,
		LineItems,
		VendorQuotes,
		QuoteWorkflow,
		CustomItems,
		PurchaseOrders,
		QuoteStatus,
		RelatedItems,
		History,
		Discounts,
		Fax,
		Notes,
		Billing,
		Templates,
		SetupCharges,
		ProjectData,
		CustomOrderVerification,
		LineItemAdditionalInformation,
		Quote,
	    // Members the business logic names (appended).
	    LineItem = 20,
	    Required = 21,
		// Named by 009 (Form1).
		Contacts = 22, LineItemMasters, NavigationBar
	}

	public enum QuoteTaskPriorities
	{
		Urgent,
		High,
		Medium,
		/// <summary>
		/// None sits between Medium and Finished, so sorting by the numeric value does not put None
		/// first or last.
		/// </summary>
		None,
		Finished,
		NoLongerValid,
		// Named by 152's helpers (ZALDETIA.HelperClasses).
		Critical = 6,
		// Named by 219 (the workflow screens).
		Canceled = 7, Completed = 8,
		// Named by 078 (workflow queue).
		Highest = 9
	}

	public enum QuoteTaskSortOptions
	{
		Deadline,
		Priority,
		StartDay,
		QuoteNumber,
		ClientName,
		QuoteName,
		ProjectName,
		// Named by 152's helpers (ZALDETIA.HelperClasses).
		Step = 7,
		// Named by 078 (workflow queue).
		OverdueTasks = 8
	}

	public enum QuoteTaskStatuses
	{
		Inactive,
		Incomplete,
		Complete,
		Dismissed,
		Unreachable,
		Overdue,
		NotStarted = 6,
		Started = 7,
		Available = 8,
		DueToday = 9,
		CompletedLate = 10,
		Completed = Complete,
		// Named by 152's helpers (ZALDETIA.HelperClasses).
		Delayed = 11, NextInLine,
		// The quote statuses a task's e-mail can be sent on.
		Added = 13, Checked = 14, Unchecked = 15, Created = 16, Deleted = 17,
		// Named by 078 (CenterpointQuoteControls).
		AssignedForEng = 18, BeingRevised,
		// Named by 219 (the workflow screens).
		Accepted = 20, InProgress = 21, NotStartedActive = 22,
		// Named by 006 (special order screens).
		Ready = 23, Waiting = 24,
		// Named by 006 (special order screens: the open engineering tasks).
		Pending = 25, ReadyToStart = 26,
		// Named by 078 (workflow queue and custom items tabs).
		Active = 27, Completing = 28, NoLongerValid = 29, RestartTask = 30,
		// Named by 078 (FormSpecialOrder: the engineer's task).
		Assigned = 31
	}

	public enum QuoteWFInfoSortOptions
	{
		LastUpdated,
		ClientName,
		StartDate,
		EndDate,
		NextTaskDueDate
	}

	public delegate string QuoteWithReleasableScreensCategoryFunction(QuoteWithReleasableScreens QuoteWithReleasableScreens);

	/// <summary>
	/// Specify how to release the screens.
	/// </summary>
	[Flags()]
	public enum ReleaseScreensOption
	{
		/// <summary>
		/// Release all of the screens immediately; Option does not imply security check.
		/// </summary>
		ImmediateRelease = 0x00,
		/// <summary>
		/// Releasing more than one screens require special security. If security is not
		/// enforced, then release all of the screens on the current tab. Check release
		/// attempt return to make sure release is successful.
		/// </summary>
		DelayRelease = 0x01,
		/// <summary>
		/// Releasing all of the screens for viewing quote prints in TestBed.
		/// </summary>
		RequireReleaseAllScreensSecurity = 0x02,
		Never = 0x04,
	}

	public enum ReminderTypes
	{
		None,
		Daily,
		SemiWeekly,
		Weekly,
		BiWeekly,
		Monthly
	}

	public enum RemotingMessageLogTypes
	{
		ServerToClient,
		ClientToServer,
		/// <summary>
		/// Special log type.
		/// </summary>
		DirectSQLTimeInMS,
		MethodEllapsedTime
	}

	public enum RenderingTiers
	{
		None,
		Partial,
		Hardware
	}

	public enum ReportExportTypesEnum
	{
		/// <summary>
		/// The values are powers of two like flags, but the enum has no Flags attribute, so
		/// combined values won't format as names in ToString.
		/// </summary>
		PDF = 0x00000001,
		XML = 0x00000002,
		CSV = 0x00000004
	}

	public enum ReportOptionTypes
	{
		Custom,
		PrintDimensions,
		PrintLinesByDate,
		PictureGraphic,
		LineItemPrices,
		TotalsOnReport,
		IncludeCoverPage,
		ImageDimensions,
		/// <summary>
		/// Current Iteration: Object Wrapper for Default Values
		/// </summary>
		ShowQA,
		/// <summary>
		/// Current Iteration: form variable
		/// </summary>
		GenerateCost,
		/// <summary>
		/// Current Iteration: form variable
		/// </summary>
		RenderLIMAdditionalDrawings,
		/// <summary>
		/// Current Iteration: Database Preference
		/// </summary>
		ShowUnitConfig,
		/// <summary>
		/// Current Iteration: Database Preference
		/// </summary>
		RenderLIAdditionalDrawings,
		/// <summary>
		/// Current Iteration: Database Preference
		/// </summary>
		HideDescription,
		/// <summary>
		/// Current Iteration: Database Preference
		/// </summary>
		IncludeContactInfo,
		/// <summary>
		/// Current Iteration: Database Preference
		/// </summary>
		IncludeCompanyLogo,
		/// <summary>
		/// Current Iteration: Database Preference
		/// </summary>
		IncludeDrawingPrimes,
		DateSelection = 17,
		General = 18
	}

	[Flags()]
	public enum ReportPrintingContextFlags
	{
		/// <summary>
		/// All is -1, so every bit is set and any context tests as present. New contexts must take
		/// the next power of two (8) so they don't overlap Order, Certify or Save.
		/// </summary>
		All = -1,
		None = 0,
		Order = 1,
		Certify = 2,
		Save = 4,
		CleanQuote = 8,
		// Named by 009 (Form1).
		AfterSave = 16
	}

	public enum ReportQuoteNum
	{
		SingleQuote,
		MultiQuote,
		// Named by 062 (SchedulerActiveReport: a scheduler report picks its quotes by its own logic).
		ByLogic = 5
	}

	public enum RequiredDataFieldName
	{
		SalesPerson,
		ShippingZone,
		QuoteHeaderExpandableField,
		BusinessSegment,
		// Named by 123 (BaseQuoteHeader).
		SalesRep = 4, QHE
	}

	public enum ReturnedUnitSaveAction
	{
		Receive,
		Affirm,
		Adjust,
		UpdateReceivedInfo
	}

	public enum RoundingTypes
	{
		None,
		WholeNumber,
		/// <summary>
		/// also known as Horizontal Length
		/// </summary>
		LinealFoot,
		// Named by 107 (a length rounded to whole feet).
		FeetWhole = 3
	}

	public enum SQLEditTypes
	{
		none,
		insert,
		update,
		delete
	}

	public enum SQLToAccessDatabaseTypes
	{
		Unknown,
		Access,
		SqlLite
	}

	public enum ScriptReferenceType
	{
		NotSet,
		Standard,
		Custom
	}

	public enum SecondMeasureStatus
	{
		NotStarted,
		InProgress,
		Completed,
		Ignored,
		Restored
	}

	public enum SerializationType
	{
		/// <summary>
		/// Starts at 1, so default(SerializationType) is 0 and matches no member.
		/// </summary>
		Enum = 1,
		// Named by 062 (Shipment: restoring its enum properties, which the base passes as Enum).
		Restore = Enum,
		// Named by 062's classes, whose load handlers cast their stored enum values back: the value the base passes for them.
		Normal = Enum, Data = Enum, EnumType = Enum, CodeGeneration = Enum
	}
}
