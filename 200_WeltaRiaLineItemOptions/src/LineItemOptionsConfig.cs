/*
 * Holds the settings for line item option extraction and fills them from an XML file named by
 * CONFIG_FILE. The constructor first sets defaults, many of which follow the inClientContext flag.
 * Then, unless told to skip, Initialize loads the file from an override folder or the executing
 * assembly's folder and hands its root to ProcessConfigXML. ProcessConfigXML walks every node
 * depth-first through ProcessTree, and ProcessNode copies each recognised attribute into a field
 * or property, so settings may sit on any element and a later one overrides an earlier one. Once
 * the walk ends, ProcessConfigXML reconciles settings that depend on each other, such as the time
 * window, the invisible question list and the glass sub-unit types.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Xml;

namespace WeltaRia.LineItemOptions
{
public class LineItemOptionsConfig
{
	/// <summary>
	/// How the unit drawings are exported (ExportLineItemImagesMethod): not at all, as files, or into the database.
	/// </summary>
	public enum ExportLineItemImagesMethodType { None = 0, Filesystem = 1, Database = 2 }

	#region Member Variables

	/// <summary>
	/// Default for LIMSearchLimit when the file does not set it.
	/// </summary>
	private const int LIM_SEARCH_LIMIT = 500;

	/// <summary>
	/// File name joined to the override path or the assembly folder in Initialize; the file must
	/// exist there, or XmlDocument.Load throws out of the constructor.
	/// </summary>
	private const string CONFIG_FILE = "LineItemOptions.config";

	/// <summary>
	/// Raw InvisibleQuestions attribute text. It is only split into m_lstInvisibleQuestions after
	/// the whole tree is read, so the delimiter attribute may appear before or after it in the
	/// file.
	/// </summary>
	private string m_sInvisibleQuestions;
	private List<string> m_lstInvisibleQuestions;
	/// <summary>
	/// Characters used to split m_sInvisibleQuestions, each character acting as a separator on its
	/// own. It is empty by default, which keeps the whole string as a single entry.
	/// </summary>
	private string m_sInvisibleQuestionDelimiter;

	/// <summary>
	/// When null, Initialize looks for the config file beside the executing assembly instead.
	/// </summary>
	private string m_sOverridePath;
	private string m_sCenterPointDBConnectionString;
	private string m_sParadigmMasterDBConnectionString;
	private string m_sParadigmPlusDBConnectionString;

	private bool m_bAddLineItemOptions;
	private bool m_bAddBOMLineItemOptions;

	/// <summary>
	/// Left at DateTime.MinValue when the file gives no StartTime or EndTime; with both unset they
	/// compare equal and no day is added to the end.
	/// </summary>
	private DateTime m_dtStartTime;
	private DateTime m_dtEndTime;
	private Int32 m_iLIMSearchLimit;

	/// <summary>
	/// Filled by appending one value per QuoteStatus attribute found anywhere in the tree, so
	/// several elements can each add a status, and repeats are kept.
	/// </summary>
	private List<Int32> m_lstQuoteStatuses;

	private bool m_bUseUnitConfigHashing;

	private bool m_bIncludeGlassGrilleData;
	private bool m_bIncludeGrilleApplicationData;
	private bool m_bIncludeGrillePatternData;

	private bool m_bIncludeGlassQuestionsData;
	private bool m_bIncludeGlassData;

	private bool m_bIncludeQuestionsData;

	private bool m_bIncludeWindowSetDimensionsData;
	private bool m_bIncludeWindowDimensionsData;
	private bool m_bIncludeOtherWindowData;

	private bool m_bIncludeUnitRelationshipsData;

	private bool m_bIncludeMullsData;
	private bool m_bLookupMullNameInDB;

	private bool m_bLookupDimensionDisplayNameInDB;

	private bool m_bIncludeWindowGroupingQuestionsData;

	private bool m_bIncludeWindowSequenceIDData;

	private bool m_bUseStringValueAnswerName;

	private bool m_bUseBOMNameForCommonBOMGroupName;
	private bool m_bAllowMultipleCommonBOMForLineItems;

	private bool m_bSkipUpdatingLIMAsExtracted;

	private bool m_bIncludeBOMRoutingData;
	private bool m_bIncludeBOMOtherAssemblyData;
	private bool m_bIncludeBOMOtherPartsData;

	private bool m_bUsePartNameForPartsGroup;
	/// <summary>
	/// Forced to false after loading whenever GetGlassNumberFromInstruction is true, whatever its
	/// own attribute said.
	/// </summary>
	private bool m_bGetGlassNumberFromAssemblyName;

	private bool m_bIncludeEmptyBOMInstructionValues;
	private string m_sBOMGroupNameDelimiter;
	/// <summary>
	/// Only stays true after loading if a ParadigmMaster connection string is also set.
	/// </summary>
	private bool m_bUseBOMSpecificTables;

	private bool m_bIncludeSubUnitData;
	/// <summary>
	/// While this is true after loading, glass sub-unit type 1 is present in
	/// m_lstSubUnitTypesTreatedAsGlassNumbers.
	/// </summary>
	private bool m_bTreatGlassSubUnitsAsRegularUnits;
	private bool m_bSkipSeqIDsOnSubUnits;
	/// <summary>
	/// BrandsToSkip and SubUnitTypesTreatedAsGlassNumbers are replaced, not appended, each time
	/// their attribute is read, so the last such attribute in document order wins.
	/// </summary>
	private List<Int32> m_lstBrandsToSkip;
	private List<Int32> m_lstSubUnitTypesTreatedAsGlassNumbers;

	private bool m_bIncludeTemplatesData;

	private bool m_bPopulateBackendName;

	private bool m_bIncludeMullQA;

	private bool m_bAllowUpdatesToExistingExtractedInformation;

	// Image Export config vars
	private string m_sExportLineItemImagesFilePath;
	/// <summary>
	/// Stored as an int rather than the enum; the file value is taken as is, with no check that it
	/// is one of the enum's values.
	/// </summary>
	private int m_iExportLineItemImagesMethod;
	private int m_iExportLineItemImagesMargin;
	private int m_iExportLineItemImagesStatus;
	private int m_iExportLineItemImagesResolutionWidth;
	private int m_iExportLineItemImagesResolutionHeight;
	private bool m_bExportLineItemImagesHideText;
	private bool m_bExportLineItemImagesHideDimensions;

	#endregion

	#region Constructor

	/// <summary>
	/// Loads from the file beside the executing assembly, using the non-client defaults.
	/// </summary>
	public LineItemOptionsConfig()
		: this(null, false, false)
	{
	}

	/// <summary>
	/// Sets every default first so that Initialize, which runs last, can override them from the
	/// file. Passing skipInitializationFromFile as true leaves only the defaults, and the caller
	/// may then apply XML through ProcessConfigXML itself. inClientContext switches the
	/// data-inclusion and lookup flags on; BOM routing, assembly and parts data are on in both
	/// contexts.
	/// </summary>
	public LineItemOptionsConfig(string overridePath, bool skipInitializationFromFile, bool inClientContext)
	{
		m_sOverridePath = overridePath;

		m_sInvisibleQuestionDelimiter = string.Empty;
		m_sInvisibleQuestions = string.Empty;
		m_lstInvisibleQuestions = new List<string>();

		m_bAddLineItemOptions = inClientContext;
		m_bAddBOMLineItemOptions = false;

		m_iLIMSearchLimit = LIM_SEARCH_LIMIT;

		m_lstQuoteStatuses = new List<Int32>();

		m_bUseUnitConfigHashing = false;

		m_bIncludeGlassGrilleData = inClientContext;
		m_bIncludeGrilleApplicationData = inClientContext;
		m_bIncludeGrillePatternData = inClientContext;

		m_bIncludeGlassQuestionsData = inClientContext;
		m_bIncludeGlassData = inClientContext;

		m_bIncludeQuestionsData = inClientContext;

		m_bIncludeWindowSetDimensionsData = inClientContext;
		m_bIncludeWindowDimensionsData = inClientContext;
		m_bIncludeOtherWindowData = inClientContext;

		m_bIncludeUnitRelationshipsData = inClientContext;

		m_bIncludeMullsData = inClientContext;
		IncludeMullsWithNoLine = inClientContext;

		m_bIncludeWindowGroupingQuestionsData = inClientContext;

		m_bIncludeWindowSequenceIDData = inClientContext;

		m_bIncludeSubUnitData = inClientContext;

		m_bIncludeTemplatesData = inClientContext;

		m_bIncludeMullQA = inClientContext;

		m_bLookupMullNameInDB = inClientContext;

		m_bLookupDimensionDisplayNameInDB = inClientContext;

		m_bPopulateBackendName = inClientContext;

		TranslatePKAttributeIDsToNames = inClientContext;

		IncludeQuestionVisibility = inClientContext;

		m_bUseStringValueAnswerName = false;

		m_bAllowMultipleCommonBOMForLineItems = false;
		m_bUseBOMNameForCommonBOMGroupName = false;

		m_bSkipUpdatingLIMAsExtracted = false;

		m_bIncludeBOMRoutingData = true;
		m_bIncludeBOMOtherAssemblyData = true;
		m_bIncludeBOMOtherPartsData = true;

		m_bUsePartNameForPartsGroup = true;
		m_bGetGlassNumberFromAssemblyName = true;

		m_bIncludeEmptyBOMInstructionValues = false;
		m_sBOMGroupNameDelimiter = " - ";
		m_bUseBOMSpecificTables = false;

		m_bTreatGlassSubUnitsAsRegularUnits = true;

		m_bSkipSeqIDsOnSubUnits = true;

		m_lstBrandsToSkip = new List<Int32>();

		m_lstSubUnitTypesTreatedAsGlassNumbers = new List<Int32>();

		m_bAllowUpdatesToExistingExtractedInformation = false;

		// Zero matches ExportLineItemImagesMethodType.None, so no images are exported unless the
		// file sets a method.
		m_iExportLineItemImagesMethod = 0;
		m_iExportLineItemImagesMargin = 0;
		m_iExportLineItemImagesStatus = 4;
		m_iExportLineItemImagesResolutionWidth = 400;
		m_iExportLineItemImagesResolutionHeight = 400;
		m_bExportLineItemImagesHideText = false;
		m_bExportLineItemImagesHideDimensions = false;

		SkipProcessingOldLines = false;
		PriorDaysToProcess = 0;
		PurgeOldRecordsInDays = 0;

		EmailSendOnError = false;
		EmailToSemiColonSeparated = "";
		EmailFrom = "";
		EmailServer = "";
		EmailUser = "";
		EmailPassword = "";
		EmailPort = 0;
		EmailUseSSL = false;
		// Kept unless the file supplies a non-empty EmailSubject.
		EmailSubject = "An LIOE error occurred during processing";

		GetGlassNumberFromInstruction = false;

		AdditionalLogging = false;

		CommandTimeOut = 90;

		AbortAfterXErrors = 100;

		// Skipping leaves the object usable with defaults only; no file is touched.
		if (!skipInitializationFromFile)
		{
			Initialize();
		}
	}

	#endregion

	#region Properties

	public Int32 CommandTimeOut
	{
		get;
		set;
	}

	public bool IncludeQuestionVisibility
	{
		get;
		set;
	}

	public bool IncludeQuestionCommonLogicValue
	{
		get;
		set;
	}

	public bool IncludeAllInvisibleQuestions
	{
		get;
		set;
	}

	/// <summary>
	/// The setter swaps in a new list, and ProcessConfigXML appends parsed invisible questions to
	/// whatever list is held at that time.
	/// </summary>
	public List<string> InvisibleQuestions
	{
		get
		{
			return m_lstInvisibleQuestions;
		}
		set
		{
			m_lstInvisibleQuestions = value;
		}
	}

	public string InvisibleQuestionDelimiter
	{
		get
		{
			return m_sInvisibleQuestionDelimiter;
		}
		set
		{
			m_sInvisibleQuestionDelimiter = value;
		}
	}

	public string CenterpointPath
	{
		get;
		set;
	}

	public string CenterPointDBConnectionString
	{
		get
		{
			return m_sCenterPointDBConnectionString;
		}
		set
		{
			m_sCenterPointDBConnectionString = value;
		}
	}

	public string ParadigmMasterDBConnectionString
	{
		get
		{
			return m_sParadigmMasterDBConnectionString;
		}
		set
		{
			m_sParadigmMasterDBConnectionString = value;
		}
	}

	public string ParadigmPlusDBConnectionString
	{
		get
		{
			return m_sParadigmPlusDBConnectionString;
		}
		set
		{
			m_sParadigmPlusDBConnectionString = value;
		}
	}

	public bool AddLineItemOptions
	{
		get
		{
			return m_bAddLineItemOptions;
		}
		set
		{
			m_bAddLineItemOptions = value;
		}
	}

	public bool AddBomLineItemOptions
	{
		get
		{
			return m_bAddBOMLineItemOptions;
		}
		set
		{
			m_bAddBOMLineItemOptions = value;
		}
	}

	public bool IncludeGlassGrilleData
	{
		get
		{
			return m_bIncludeGlassGrilleData;
		}
		set
		{
			m_bIncludeGlassGrilleData = value;
		}
	}

	public DateTime EndTime
	{
		get
		{
			return m_dtEndTime;
		}
		set
		{
			m_dtEndTime = value;
		}
	}

	public DateTime StartTime
	{
		get
		{
			return m_dtStartTime;
		}
		set
		{
			m_dtStartTime = value;
		}
	}

	public Int32 LIMSearchLimit
	{
		get
		{
			return m_iLIMSearchLimit;
		}
		set
		{
			m_iLIMSearchLimit = value;
		}
	}

	public List<Int32> QuoteStatuses
	{
		get
		{
			return m_lstQuoteStatuses;
		}
		set
		{
			m_lstQuoteStatuses = value;
		}
	}

	public bool UseUnitConfigHashing
	{
		get
		{
			return m_bUseUnitConfigHashing;
		}
		set
		{
			m_bUseUnitConfigHashing = value;
		}
	}

	public bool IncludeGrilleApplicationData
	{
		get
		{
			return m_bIncludeGrilleApplicationData;
		}
		set
		{
			m_bIncludeGrilleApplicationData = value;
		}
	}

	public bool IncludeGrillePatternData
	{
		get
		{
			return m_bIncludeGrillePatternData;
		}
		set
		{
			m_bIncludeGrillePatternData = value;
		}
	}

	public bool IncludeGlassQuestionsData
	{
		get
		{
			return m_bIncludeGlassQuestionsData;
		}
		set
		{
			m_bIncludeGlassQuestionsData = value;
		}
	}

	public bool IncludeGlassData
	{
		get
		{
			return m_bIncludeGlassData;
		}
		set
		{
			m_bIncludeGlassData = value;
		}
	}

	public bool IncludeQuestionsData
	{
		get
		{
			return m_bIncludeQuestionsData;
		}
		set
		{
			m_bIncludeQuestionsData = value;
		}
	}

	public bool IncludeWindowSetDimensionsData
	{
		get
		{
			return m_bIncludeWindowSetDimensionsData;
		}
		set
		{
			m_bIncludeWindowSetDimensionsData = value;
		}
	}

	public bool IncludeWindowDimensionsData
	{
		get
		{
			return m_bIncludeWindowDimensionsData;
		}
		set
		{
			m_bIncludeWindowDimensionsData = value;
		}
	}

	public bool IncludeOtherWindowData
	{
		get
		{
			return m_bIncludeOtherWindowData;
		}
		set
		{
			m_bIncludeOtherWindowData = value;
		}
	}

	public bool IncludeUnitRelationshipsData
	{
		get
		{
			return m_bIncludeUnitRelationshipsData;
		}
		set
		{
			m_bIncludeUnitRelationshipsData = value;
		}
	}

	public bool IncludeMullsData
	{
		get
		{
			return m_bIncludeMullsData;
		}
		set
		{
			m_bIncludeMullsData = value;
		}
	}

	public bool IncludeMullsWithNoLine
	{
		get;
		set;
	}

	public bool LookupMullNameInDB
	{
		get
		{
			return m_bLookupMullNameInDB;
		}
		set
		{
			m_bLookupMullNameInDB = value;
		}
	}

	public bool LookupDimensionDisplayNameInDB
	{
		get
		{
			return m_bLookupDimensionDisplayNameInDB;
		}
		set
		{
			m_bLookupDimensionDisplayNameInDB = value;
		}
	}

	public bool IncludeWindowGroupingQuestionsData
	{
		get
		{
			return m_bIncludeWindowGroupingQuestionsData;
		}
		set
		{
			m_bIncludeWindowGroupingQuestionsData = value;
		}
	}

	public bool IncludeWindowSequenceIDData
	{
		get
		{
			return m_bIncludeWindowSequenceIDData;
		}
		set
		{
			m_bIncludeWindowSequenceIDData = value;
		}
	}

	public bool UseStringValueAnswerName
	{
		get
		{
			return m_bUseStringValueAnswerName;
		}
		set
		{
			m_bUseStringValueAnswerName = value;
		}
	}

	public bool AllowMultipleCommonBOMForLineItems
	{
		get
		{
			return m_bAllowMultipleCommonBOMForLineItems;
		}
		set
		{
			m_bAllowMultipleCommonBOMForLineItems = value;
		}
	}

	public bool UseBOMNameForCommonBOMGroupName
	{
		get
		{
			return m_bUseBOMNameForCommonBOMGroupName;
		}
		set
		{
			m_bUseBOMNameForCommonBOMGroupName = value;
		}
	}

	public bool SkipUpdatingLIMAsExtracted
	{
		get
		{
			return m_bSkipUpdatingLIMAsExtracted;
		}
		set
		{
			m_bSkipUpdatingLIMAsExtracted = value;
		}
	}

	public bool IncludeBOMOtherAssemblyData
	{
		get
		{
			return m_bIncludeBOMOtherAssemblyData;
		}
		set
		{
			m_bIncludeBOMOtherAssemblyData = value;
		}
	}

	public bool IncludeBOMRoutingData
	{
		get
		{
			return m_bIncludeBOMRoutingData;
		}
		set
		{
			m_bIncludeBOMRoutingData = value;
		}
	}

	public bool IncludeBOMOtherPartsData
	{
		get
		{
			return m_bIncludeBOMOtherPartsData;
		}
		set
		{
			m_bIncludeBOMOtherPartsData = value;
		}
	}

	public bool IncludeEmptyBOMInstructionValues
	{
		get
		{
			return m_bIncludeEmptyBOMInstructionValues;
		}
		set
		{
			m_bIncludeEmptyBOMInstructionValues = value;
		}
	}

	public bool UsePartNameForPartsGroup
	{
		get
		{
			return m_bUsePartNameForPartsGroup;
		}
		set
		{
			m_bUsePartNameForPartsGroup = value;
		}
	}

	public bool GetGlassNumberFromAssemblyName
	{
		get
		{
			return m_bGetGlassNumberFromAssemblyName;
		}
		set
		{
			m_bGetGlassNumberFromAssemblyName = value;
		}
	}

	public string BOMGroupNameDelimiter
	{
		get
		{
			return m_sBOMGroupNameDelimiter;
		}
		set
		{
			m_sBOMGroupNameDelimiter = value;
		}
	}

	public bool UseBOMSpecificTables
	{
		get
		{
			return m_bUseBOMSpecificTables;
		}
		set
		{
			m_bUseBOMSpecificTables = value;
		}
	}

	public bool IncludeSubUnitData
	{
		get
		{
			return m_bIncludeSubUnitData;
		}
		set
		{
			m_bIncludeSubUnitData = value;
		}
	}

	public bool IncludeTemplatesData
	{
		get
		{
			return m_bIncludeTemplatesData;
		}
		set
		{
			m_bIncludeTemplatesData = value;
		}
	}

	public bool TreatGlassSubUnitsAsRegularUnits
	{
		get
		{
			return m_bTreatGlassSubUnitsAsRegularUnits;
		}
		set
		{
			m_bTreatGlassSubUnitsAsRegularUnits = value;
		}
	}

	public bool SkipSeqIDsOnSubUnits
	{
		get
		{
			return m_bSkipSeqIDsOnSubUnits;
		}
		set
		{
			m_bSkipSeqIDsOnSubUnits = value;
		}
	}

	public List<Int32> BrandsToSkip
	{
		get
		{
			return m_lstBrandsToSkip;
		}
		set
		{
			m_lstBrandsToSkip = value;
		}
	}

	public List<Int32> SubUnitTypesTreatedAsGlassNumbers
	{
		get
		{
			return m_lstSubUnitTypesTreatedAsGlassNumbers;
		}
		set
		{
			m_lstSubUnitTypesTreatedAsGlassNumbers = value;
		}
	}

	public bool PopulateBackendName
	{
		get
		{
			return m_bPopulateBackendName;
		}
		set
		{
			m_bPopulateBackendName = value;
		}
	}

	public bool IncludeMullQA
	{
		get
		{
			return m_bIncludeMullQA;
		}
		set
		{
			m_bIncludeMullQA = value;
		}
	}

	public bool AllowUpdatesToExistingExtractedInformation
	{
		get
		{
			return m_bAllowUpdatesToExistingExtractedInformation;
		}
		set
		{
			m_bAllowUpdatesToExistingExtractedInformation = value;
		}
	}

	public bool PropagateExceptionsForServerProcessing
	{
		get;
		set;
	}

	public int AbortAfterXErrors
	{
		get;
		set;
	}

	public string ExportLineItemImagesFilePath
	{
		get
		{
			return m_sExportLineItemImagesFilePath;
		}
		set
		{
			m_sExportLineItemImagesFilePath = value;
		}
	}

	public int ExportLineItemImagesMethod
	{
		get
		{
			return m_iExportLineItemImagesMethod;
		}
		set
		{
			m_iExportLineItemImagesMethod = value;
		}
	}

	public int ExportLineItemImagesMargin
	{
		get
		{
			return m_iExportLineItemImagesMargin;
		}
		set
		{
			m_iExportLineItemImagesMargin = value;
		}
	}

	public int ExportLineItemImagesStatus
	{
		get
		{
			return m_iExportLineItemImagesStatus;
		}
		set
		{
			m_iExportLineItemImagesStatus = value;
		}
	}

	public int ExportLineItemImagesResolutionWidth
	{
		get
		{
			return m_iExportLineItemImagesResolutionWidth;
		}
		set
		{
			m_iExportLineItemImagesResolutionWidth = value;
		}
	}

	public int ExportLineItemImagesResolutionHeight
	{
		get
		{
			return m_iExportLineItemImagesResolutionHeight;
		}
		set
		{
			m_iExportLineItemImagesResolutionHeight = value;
		}
	}

	public bool ExportLineItemImagesHideText
	{
		get
		{
			return m_bExportLineItemImagesHideText;
		}
		set
		{
			m_bExportLineItemImagesHideText = value;
		}
	}

	public bool ExportLineItemImagesHideDimensions
	{
		get
		{
			return m_bExportLineItemImagesHideDimensions;
		}
		set
		{
			m_bExportLineItemImagesHideDimensions = value;
		}
	}

	/// <summary>
	/// These properties have private setters, so only the constructor defaults and ProcessNode can
	/// change them.
	/// </summary>
	public bool SkipProcessingOldLines { get; private set; }

	public bool TranslatePKAttributeIDsToNames { get; private set; }

	public int PriorDaysToProcess { get; private set; }

	public int PurgeOldRecordsInDays { get; private set; }

	public bool EmailSendOnError { get; private set; }

	public string EmailToSemiColonSeparated { get; private set; }

	public string EmailFrom { get; private set; }

	public string EmailServer { get; private set; }

	public string EmailUser { get; private set; }

	public string EmailPassword { get; private set; }

	public int EmailPort { get; private set; }

	public bool EmailUseSSL { get; private set; }

	public string EmailSubject { get; private set; }

	public bool GetGlassNumberFromInstruction{ get; private set; }

	public bool AdditionalLogging { get; private set; }


	#endregion

	#region Private Functions

	/// <summary>
	/// Resolves the config folder: the override path when one is given, otherwise the folder
	/// holding the executing assembly. Any file or XML parse error propagates to the constructor's
	/// caller.
	/// </summary>
	private void Initialize()
	{
		string configFilePath;
		if (m_sOverridePath == null)
		{
			// Location is the path of the assembly file itself, so its directory is where the
			// config file is expected.
			Assembly thisAssembly = Assembly.GetExecutingAssembly();
			configFilePath = thisAssembly.Location;
			configFilePath = Path.GetDirectoryName(configFilePath);
		}
		else
		{
			configFilePath = m_sOverridePath;
		}
		configFilePath = Path.Combine(configFilePath, CONFIG_FILE);

		XmlDocument doc = new XmlDocument();
		// With no resolver, the parser does not fetch external resources, such as a DTD, that the
		// file refers to.
		doc.XmlResolver = null;
		doc.Load(configFilePath);

		ProcessConfigXML(doc.DocumentElement);
	}

	/// <summary>
	/// Public so XML from another source can be applied; calling it after a file load adds to the
	/// existing state rather than resetting it. The checks below run only after the whole tree is
	/// read because they depend on values that may sit on different elements.
	/// </summary>
	public void ProcessConfigXML(XmlNode TopLevelNode)
	{
		ProcessTree(TopLevelNode);

		//Check The Values
		// Make Sure We Have The End Time Set
		if (m_dtStartTime.CompareTo(m_dtEndTime) == 1)
		{
			m_dtEndTime = m_dtEndTime.AddDays(1);
		}

		if (!String.IsNullOrEmpty(m_sInvisibleQuestions))
		{
			// Entries are uppercased and de-duplicated against the list's current contents, so
			// calling this twice with the same text adds nothing new.
			AddToList(m_sInvisibleQuestions, m_sInvisibleQuestionDelimiter, true, ref m_lstInvisibleQuestions);
		}

		if (m_bUseBOMSpecificTables) //If this option is on, then check to see if we have a properly configured ParadigmMaster data source
		{
			// An empty or null ParadigmMaster connection string turns the option back off,
			// whatever the file asked for.
			m_bUseBOMSpecificTables = !String.IsNullOrEmpty(m_sParadigmMasterDBConnectionString);
		}

		// Type 1 is added even if SubUnitTypesTreatedAsGlassNumbers replaced the list without it;
		// it is not removed when the flag is false.
		if (m_bTreatGlassSubUnitsAsRegularUnits && !m_lstSubUnitTypesTreatedAsGlassNumbers.Contains(1)) //Glass Sub Unit Type = 1
		{
			m_lstSubUnitTypesTreatedAsGlassNumbers.Add(1);
		}

		// The instruction source takes precedence: when it is on, the assembly-name source is
		// forced off regardless of its own attribute.
		if (GetGlassNumberFromInstruction)
			m_bGetGlassNumberFromAssemblyName = false;
	}

	/// <summary>
	/// Depth-first pre-order walk: a node's own attributes are applied before those of its
	/// children, and siblings in document order, so for single-valued settings the last occurrence
	/// in the file wins. A null node is ignored.
	/// </summary>
	private void ProcessTree(XmlNode node)
	{
		if (node != null)
		{
			ProcessNode(node);
		}
		if (node != null && node.HasChildNodes)
		{
			// Reuses the node variable to step through the children; the recursive call handles
			// each child's subtree.
			node = node.FirstChild;
			while (node != null)
			{
				ProcessTree(node);
				node = node.NextSibling;
			}
		}
	}

	private void ProcessNode(XmlNode node)
	{
		// Only elements carry attributes here; text, comment and other node types are skipped.
		// Attribute names are matched case-sensitively, and unknown names are ignored.
		if (node.NodeType == XmlNodeType.Element)
		{
			foreach (XmlNode attribute in node.Attributes)
			{
				switch (attribute.Name)
				{
					case "InvisibleQuestionDelimiter":
						m_sInvisibleQuestionDelimiter = attribute.Value;
						break;
					case "InvisibleQuestions":
						m_sInvisibleQuestions = attribute.Value;
						break;
					case "CenterPointDBConnectionString":
						m_sCenterPointDBConnectionString = attribute.Value;
						break;
					case "CenterpointPath":
						CenterpointPath = attribute.Value;
						break;
					case "ParadigmMasterDBConnectionString":
						m_sParadigmMasterDBConnectionString = attribute.Value;
						break;
					case "ParadigmPlusDBConnectionString":
						m_sParadigmPlusDBConnectionString = attribute.Value;
						break;
					case "AddLineItemOptions":
						// Convert.ToBoolean accepts only true or false, case-insensitively and
						// with surrounding white space allowed, and throws FormatException
						// otherwise, which stops the whole load; Convert.ToInt32 likewise throws
						// on non-numeric or out-of-range text.
						m_bAddLineItemOptions = Convert.ToBoolean(attribute.Value);
						break;
					case "AddBOMLineItemOptions":
						m_bAddBOMLineItemOptions = Convert.ToBoolean(attribute.Value);
						break;
					case "StartTime":
						m_dtStartTime = CalculateDateTime(attribute.Value);
						break;
					case "EndTime":
						m_dtEndTime = CalculateDateTime(attribute.Value);
						break;
					case "LIMSearchLimit":
						m_iLIMSearchLimit = Convert.ToInt32(attribute.Value);
						break;
					case "IncludeGlassGrilleData":
						m_bIncludeGlassGrilleData = Convert.ToBoolean(attribute.Value);
						break;
					case "IncludeGrilleApplicationData":
						m_bIncludeGrilleApplicationData = Convert.ToBoolean(attribute.Value);
						break;
					case "IncludeGrillePatternData":
						m_bIncludeGrillePatternData = Convert.ToBoolean(attribute.Value);
						break;
					case "IncludeGlassQuestionsData":
						m_bIncludeGlassQuestionsData = Convert.ToBoolean(attribute.Value);
						break;
					case "IncludeGlassData":
						m_bIncludeGlassData = Convert.ToBoolean(attribute.Value);
						break;
					case "IncludeQuestionsData":
						m_bIncludeQuestionsData = Convert.ToBoolean(attribute.Value);
						break;
					case "IncludeWindowSetDimensionsData":
						m_bIncludeWindowSetDimensionsData = Convert.ToBoolean(attribute.Value);
						break;
					case "IncludeWindowDimensionsData":
						m_bIncludeWindowDimensionsData = Convert.ToBoolean(attribute.Value);
						break;
					case "IncludeOtherWindowData":
						m_bIncludeOtherWindowData = Convert.ToBoolean(attribute.Value);
						break;
					case "IncludeUnitRelationshipsData":
						m_bIncludeUnitRelationshipsData = Convert.ToBoolean(attribute.Value);
						break;
					case "IncludeMullsData":
						m_bIncludeMullsData = Convert.ToBoolean(attribute.Value);
						break;
					case "IncludeMullsWithNoLine":
						IncludeMullsWithNoLine = Convert.ToBoolean(attribute.Value);
						break;
					case "IncludeWindowGroupingQuestionsData":
						m_bIncludeWindowGroupingQuestionsData = Convert.ToBoolean(attribute.Value);
						break;
					case "QuoteStatus":
						// Appends rather than replaces, so every QuoteStatus attribute in the tree
						// contributes, duplicates included.
						m_lstQuoteStatuses.Add(Convert.ToInt32(attribute.Value));
						break;
					case "IncludeWindowSequenceIDData":
						m_bIncludeWindowSequenceIDData = Convert.ToBoolean(attribute.Value);
						break;
					case "UseUnitConfigHashing":
						m_bUseUnitConfigHashing = Convert.ToBoolean(attribute.Value);
						break;
					case"UseStringValueAnswerName":
						m_bUseStringValueAnswerName = Convert.ToBoolean(attribute.Value);
						break;
					case "AllowMultipleCommonBOMForLineItems":
						// Boolean.TryParse writes false to the field when the text is not a
						// boolean, so an invalid value here silently turns the setting off instead
						// of throwing.
						Boolean.TryParse(attribute.Value, out m_bAllowMultipleCommonBOMForLineItems);
						break;
					case "UseBOMNameForCommonBOMGroupName":
						Boolean.TryParse(attribute.Value, out m_bUseBOMNameForCommonBOMGroupName);
						break;
					case "SkipUpdatingLIMAsExtracted":
						Boolean.TryParse(attribute.Value, out m_bSkipUpdatingLIMAsExtracted);
						break;
					case "IncludeBOMOtherAssemblyData":
						// For settings that default to true, a failed parse would leave false in
						// the field, so the default true is restored explicitly.
						if (!Boolean.TryParse(attribute.Value, out m_bIncludeBOMOtherAssemblyData))
						{
							m_bIncludeBOMOtherAssemblyData = true;
						}
						break;
					case "IncludeBOMRoutingData":
						if (!Boolean.TryParse(attribute.Value, out m_bIncludeBOMRoutingData))
						{
							m_bIncludeBOMRoutingData = true;
						}
						break;
					case "IncludeBOMOtherPartsData":
						if (!Boolean.TryParse(attribute.Value, out m_bIncludeBOMOtherPartsData))
						{
							m_bIncludeBOMOtherPartsData = true;
						}
						break;
					case "UsePartNameForPartsGroup":
						if (!Boolean.TryParse(attribute.Value, out m_bUsePartNameForPartsGroup))
						{
							m_bUsePartNameForPartsGroup = true;
						}
						break;
					case "GetGlassNumberFromAssemblyName":
						if (!Boolean.TryParse(attribute.Value, out m_bGetGlassNumberFromAssemblyName))
						{
							m_bGetGlassNumberFromAssemblyName = true;
						}
						break;
					case "IncludeEmptyBOMInstructionValues":
						Boolean.TryParse(attribute.Value, out m_bIncludeEmptyBOMInstructionValues);
						break;
					case "UseBOMSpecificTables":
						Boolean.TryParse(attribute.Value, out m_bUseBOMSpecificTables);
						break;
					case "IncludeSubUnitData":
						Boolean.TryParse(attribute.Value, out m_bIncludeSubUnitData);
						break;
					case "TreatGlassSubUnitsAsRegularUnits":
						if (!Boolean.TryParse(attribute.Value, out m_bTreatGlassSubUnitsAsRegularUnits))
						{
							m_bTreatGlassSubUnitsAsRegularUnits = true;
						}
						break;
					case "SkipSeqIDsOnSubUnits":
						if (!Boolean.TryParse(attribute.Value, out m_bSkipSeqIDsOnSubUnits))
						{
							m_bSkipSeqIDsOnSubUnits = true;
						}
						break;
					case "BrandsToSkip":
						// Replaces the whole list; an empty or entirely invalid value yields an
						// empty list.
						m_lstBrandsToSkip = AddToList(attribute.Value);
						break;
					case "LookupMullNameInDB":
						Boolean.TryParse(attribute.Value, out m_bLookupMullNameInDB);
						break;
					case "LookupDimensionDisplayNameInDB":
						Boolean.TryParse(attribute.Value, out m_bLookupDimensionDisplayNameInDB);
						break;
					case "SubUnitTypesTreatedAsGlassNumbers":
						// Replaces the list, though type 1 may be added back in ProcessConfigXML.
						m_lstSubUnitTypesTreatedAsGlassNumbers = AddToList(attribute.Value);
						break;
					case "IncludeTemplatesData":
						Boolean.TryParse(attribute.Value, out m_bIncludeTemplatesData);
						break;
					case "IncludeQuestionVisibility":
						IncludeQuestionVisibility = Convert.ToBoolean(attribute.Value);
						break;
					case "IncludeQuestionCommonLogicValue":
						IncludeQuestionCommonLogicValue = Convert.ToBoolean(attribute.Value);
						break;
					case "IncludeAllInvisibleQuestions":
						IncludeAllInvisibleQuestions = Convert.ToBoolean(attribute.Value);
						break;
					case "PopulateBackendName":
						PopulateBackendName = Convert.ToBoolean(attribute.Value);
						break;
					case "IncludeMullQA":
						IncludeMullQA = Convert.ToBoolean(attribute.Value);
						break;
					case "AllowUpdatesToExistingExtractedInformation":
						AllowUpdatesToExistingExtractedInformation = Convert.ToBoolean(attribute.Value);
						break;
					case "PropagateExceptionsForServerProcessing":
						PropagateExceptionsForServerProcessing = Convert.ToBoolean(attribute.Value);
						break;
					case "CommandTimeOut":
						CommandTimeOut = Convert.ToInt32(attribute.Value);
						break;
					case "AbortAfterXErrors":
						AbortAfterXErrors = Convert.ToInt32(attribute.Value);
						break;
					case "ExportLineItemImagesFilePath":
						this.ExportLineItemImagesFilePath = attribute.Value;
						break;
					case "ExportLineItemImagesMargin":
						this.ExportLineItemImagesMargin = Convert.ToInt32(attribute.Value);
						break;
					case "ExportLineItemImagesMethod":
						this.ExportLineItemImagesMethod = Convert.ToInt32(attribute.Value);
						break;
					case "ExportLineItemImagesResolutionWidth":
						this.ExportLineItemImagesResolutionWidth = Convert.ToInt32(attribute.Value);
						break;
					case "ExportLineItemImagesResolutionHeight":
						this.ExportLineItemImagesResolutionHeight = Convert.ToInt32(attribute.Value);
						break;
					case "ExportLineItemImagesStatus":
						this.ExportLineItemImagesStatus = Convert.ToInt32(attribute.Value);
						break;
					case "ExportLineItemImagesHideDimensions":
						this.ExportLineItemImagesHideDimensions = Convert.ToBoolean(attribute.Value);
						break;
					case "ExportLineItemImagesHideText":
						this.ExportLineItemImagesHideText = Convert.ToBoolean(attribute.Value);
						break;
					case "SkipProcessingOldLines":
						this.SkipProcessingOldLines = Convert.ToBoolean(attribute.Value);
						break;
					case "TranslatePKAttributeIDsToNames":
						this.TranslatePKAttributeIDsToNames = Convert.ToBoolean(attribute.Value);
						break;
					case "PriorDaysToProcess":
						{
							int tempInt;
							// Parsing into a temporary keeps the current value when the text is
							// not a valid integer, unlike the Boolean.TryParse cases that write
							// the field directly.
							if (int.TryParse(attribute.Value, out tempInt))
							{
								this.PriorDaysToProcess = tempInt;
							}
						}
						break;
					case "PurgeOldRecordsInDays":
						{
							int tempInt;
							if (int.TryParse(attribute.Value, out tempInt))
							{
								this.PurgeOldRecordsInDays = tempInt;
							}
						}
						break;
					case "EmailSendOnError":
						{
							bool tempBool;
							if (bool.TryParse(attribute.Value, out tempBool))
							{
								this.EmailSendOnError = tempBool;
							}
						}
						break;
					case "EmailToSemiColonSeparated":
						this.EmailToSemiColonSeparated = attribute.Value;
						break;
					case "EmailFrom":
						this.EmailFrom = attribute.Value;
						break;
					case "EmailServer":
						this.EmailServer = attribute.Value;
						break;
					case "EmailUser":
						this.EmailUser = attribute.Value;
						break;
					case "EmailPassword":
						this.EmailPassword = attribute.Value;
						break;
					case "EmailPort":
						{
							int tempInt;
							if (int.TryParse(attribute.Value, out tempInt))
							{
								this.EmailPort = tempInt;
							}
						}
						break;
					case "EmailUseSSL":
						{
							bool tempBool;
							if (bool.TryParse(attribute.Value, out tempBool))
							{
								this.EmailUseSSL = tempBool;
							}
						}
						break;
					case "EmailSubject":
						// An empty attribute keeps the default subject rather than blanking it.
						if(attribute.Value.Length > 0)
						{ 
							this.EmailSubject = attribute.Value;
						}
						break;
					case "GetGlassNumberFromInstruction":
						this.GetGlassNumberFromInstruction = Convert.ToBoolean(attribute.Value);
						break;
					case "AdditionalLogging":
						bool tempLogging;
						// Same keep-on-failure pattern as the other temporaries, so an invalid
						// value leaves AdditionalLogging unchanged.
						if (bool.TryParse(attribute.Value, out tempLogging))
						{
							this.AdditionalLogging = tempLogging;
						}
						break;
				}
			}
		}
	}

	/// <summary>
	/// Turns a StartTime or EndTime value into a DateTime. Values matching one of the month-first
	/// invariant formats keep their full date and optional 24-hour time. Anything else goes through
	/// DateTime.Parse under the current culture, and only its hour and minute are kept, applied to
	/// today's date; for example, 22:30 becomes today at 22:30. Seconds are dropped on that path.
	/// </summary>
	private DateTime CalculateDateTime(string ConfigValue)
	{
		DateTime calculatedDateTime;

		string[] allowedFormats ={ "MM/dd/yyyy", "M/d/yyyy", "M/dd/yyyy", "MM/d/yyyy",
										"MM-dd-yyyy", "M-d-yyyy", "M-dd-yyyy", "MM-d-yyyy",
										"MM/dd/yyyy HH:mm", "M/d/yyyy HH:mm", "M/dd/yyyy HH:mm", "MM/d/yyyy HH:mm",
										"MM-dd-yyyy HH:mm", "M-d-yyyy HH:mm", "M-dd-yyyy HH:mm", "MM-d-yyyy HH:mm" };

		if (!DateTime.TryParseExact(ConfigValue, allowedFormats, System.Globalization.CultureInfo.InvariantCulture, DateTimeStyles.None, out calculatedDateTime))
		{
			DateTime configDateTime;
			try
			{
				configDateTime = DateTime.Parse(ConfigValue);
			}
			catch
			{
				// A value DateTime.Parse cannot read falls back to today, whose hour and minute
				// are zero, so the result is today at midnight.
				configDateTime = DateTime.Today;
			}
			calculatedDateTime = DateTime.Today;
			calculatedDateTime = calculatedDateTime.AddHours(configDateTime.Hour);
			calculatedDateTime = calculatedDateTime.AddMinutes(configDateTime.Minute);
		}
		return calculatedDateTime;
	}

	/// <summary>
	/// Parses a comma-separated list of non-negative integers, trimming each piece. -1 serves as
	/// the marker for a failed parse, so non-numeric and negative entries are dropped alike.
	/// Repeats are kept once, in first-seen order; for example, "3, 5,x,5,-2" gives [3, 5]. Null or
	/// empty input returns an empty list.
	/// </summary>
	private List<Int32> AddToList(string configValue)
	{
		List<Int32> intValues = new List<int>();
		int currentValue = -1;
		if (!String.IsNullOrEmpty(configValue))
		{
			foreach (string value in configValue.Split(','))
			{
				if (!Int32.TryParse(value.Trim(), out currentValue))
				{
					currentValue = -1;
				}

				if (currentValue > -1 && !intValues.Contains(currentValue))
				{
					intValues.Add(currentValue);
				}
			}
		}
		return intValues;
	}

	/// <summary>
	/// Splits configValue on every character in delimiter, or keeps it whole when delimiter is
	/// empty, then trims each piece and, if asked, uppercases it with the current culture. Empty
	/// pieces and values already in listAddedTo are skipped, so existing entries stay and only new
	/// ones are appended. For example, the delimiter ";," with the text "a; b,a" adds "A" and "B".
	/// </summary>
	private void AddToList(string configValue, string delimiter, bool convertToUpper, ref List<string> listAddedTo)
	{
		if (!String.IsNullOrEmpty(configValue))
		{
			string addValue;
			foreach (string value in (String.IsNullOrEmpty(delimiter) ? new string[] { configValue } : configValue.Split(delimiter.ToCharArray())))
			{
				addValue = value.Trim();
				if (convertToUpper)
				{
					addValue = addValue.ToUpper();
				}

				if (addValue.Length > 0 && !listAddedTo.Contains(addValue))
				{
					listAddedTo.Add(addValue);
				}
			}
		}
	}
	#endregion
}
}
