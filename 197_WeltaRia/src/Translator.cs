/*
 * Loads per-culture text overrides for configurator tables from "<Table>Translations" database
 * tables and serves them by table, key and column. Two static switches give each TranslationTables
 * value its key column(s) and its translatable columns. LoadAllTranslationData picks the tables
 * for the data method and schema version, and GetTranslationData reads each table's rows for the
 * chosen culture and its parent into one dictionary keyed "TABLE_KEY_COLUMN" in upper case.
 * Translate reads that dictionary and falls back to the given default, so loading must come first
 * or every call returns the default. GetTranslations takes a separate path: it caches each whole
 * translations table in memory and returns every LCID's text for one item, while PriceMods
 * translations are handed to TranslationHelper instead of being stored here.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Data.Common;
using System.Data.SqlClient;
using System.Diagnostics;
using System.Globalization;
using System.Text;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.ConfiguratorAndEditor;

namespace WeltaRia
{
	/// <summary>
	/// Dispose is a plain method here, since the declaration implements no interface, so a using
	/// block can't call it and callers must call it themselves to release the connections this
	/// object opened.
	/// </summary>
	public class Translator
	{
		#region Private Members

		/// <summary>
		/// Cache of whole translations tables for GetTranslations, filled lazily one table at a
		/// time and kept for the object's life. LoadAllTranslationData never touches it, and
		/// Dispose disposes and removes each table.
		/// </summary>
		private Dictionary<TranslationTables, DataTable> _allTranslationsPerTable = new Dictionary<TranslationTables, DataTable>();
		/// <summary>
		/// Maps an upper-case "TABLE_KEY_COLUMN" to translated text. It is cleared at the start of
		/// each load, and only the first value for a key is kept, which together with the
		/// descending LCID query order gives a specific culture priority over its parent.
		/// </summary>
		private Dictionary<string, string> m_dictTranslations;
		/// <summary>
		/// Null means the thread's current culture is used. The first load fixes it to that
		/// culture, so later changes to the thread culture no longer affect Translate or LCID.
		/// </summary>
		private CultureInfo m_oCultureOverride;

		/// <summary>
		/// Set only by the IDbConnection constructors. The string constructors leave it null, which
		/// makes LoadAllTranslationData open a short-lived SqlConnection from m_sConnection
		/// instead.
		/// </summary>
		private IDbConnection Connection { get; set; }
		/// <summary>
		/// Connection string stored by the string constructors and read by LoadAllTranslationData
		/// when no IDbConnection is held.
		/// </summary>
		private string m_sConnection { get; set; }
		/// <summary>
		/// For the IDbConnection constructors, false means the constructor opened the connections
		/// and Dispose disposes them; true leaves both to the caller.
		/// </summary>
		private bool KeepConnection { get; set; }
		private DbConnection FENMEROConnection { get; set; }
		private string m_sFENMEROConnection { get; set; }

		#endregion

		#region Public Methods

		#region Constructors and Destructor

		/// <summary>
		/// Keeps the given connection objects as they are. When IsRemote is false it calls Open
		/// without checking State first, unlike the culture overload.
		/// </summary>
		public Translator(IDbConnection Connection, bool IsRemote, DbConnection FENMEROConnection)
		{
			m_dictTranslations = new Dictionary<string, string>();
			this.Connection = Connection;
			this.FENMEROConnection = FENMEROConnection;
			KeepConnection = IsRemote;

			if (KeepConnection == false)
			{
				Connection.Open();
				// The second connection is optional: a null object or an empty connection string
				// leaves it closed.
				if (FENMEROConnection != null && !string.IsNullOrEmpty(FENMEROConnection.ConnectionString))
				{
					FENMEROConnection.Open();
				}
			}
		}

		/// <summary>
		/// Specifies a certain culture to use in producing translations
		/// </summary>
		/// <param name="Connection"></param>
		/// <param name="IsRemote"></param>
		/// <param name="CultureInfoParam"></param>
		/// <param name="FENMEROConnection"></param>
		public Translator(IDbConnection Connection, bool IsRemote, CultureInfo CultureInfoParam, DbConnection FENMEROConnection)
		{
			// A null culture leaves the override unset, so the current culture is picked at load
			// time.
			if (CultureInfoParam != null)
			{
				m_oCultureOverride = CultureInfoParam;
			}
			m_dictTranslations = new Dictionary<string, string>();
			this.Connection = Connection;
			this.FENMEROConnection = FENMEROConnection;
			KeepConnection = IsRemote;

			if (KeepConnection == false)
			{
				// The State checks let a caller pass connections that are already open.
				if (Connection.State != ConnectionState.Open)
				{
					Connection.Open();
				}
				if (FENMEROConnection != null && FENMEROConnection.State != ConnectionState.Open && !string.IsNullOrEmpty(FENMEROConnection.ConnectionString))
				{
					FENMEROConnection.Open();
				}
			}
		}

		/// <summary>
		/// Copies the dictionary of translations from the original translator to the new instance.
		/// </summary>
		/// <param name="original"></param>
		private Translator(Translator original)
		{
			// A new dictionary built from the original's entries, so a later load on either object
			// doesn't change the other's translations.
			this.m_dictTranslations = new Dictionary<string, string>(original.m_dictTranslations);
			this.m_oCultureOverride = original.m_oCultureOverride;
			this.KeepConnection = original.KeepConnection;
			// Nulling the connections means the clone's Dispose releases nothing and can't close
			// connections the original still uses. The table cache starts empty from its field
			// initializer.
			this.Connection = null;
			this.FENMEROConnection = null;
			this.m_sConnection = null;
			this.m_sFENMEROConnection = null;
		}

		/// <summary>
		/// Only stores the connection strings; nothing is opened here. LoadAllTranslationData later
		/// opens and closes its own SqlConnection from the first string.
		/// </summary>
		public Translator(string Connection, bool IsRemote, string FENMEROConnection)
		{
			m_dictTranslations = new Dictionary<string, string>();
			m_sConnection = Connection;
			m_sFENMEROConnection = FENMEROConnection;
			KeepConnection = !IsRemote;
		}

		/// <summary>
		/// Specifies a certain culture to use in producing translations
		/// </summary>
		/// <param name="Connection"></param>
		/// <param name="IsRemote"></param>
		/// <param name="CultureInfoParam"></param>
		/// <param name="FENMEROConnection"></param>
		public Translator(string Connection, bool IsRemote, CultureInfo CultureInfoParam, string FENMEROConnection)
		{
			if (CultureInfoParam != null)
			{
				m_oCultureOverride = CultureInfoParam;
			}
			m_dictTranslations = new Dictionary<string, string>();
			m_sConnection = Connection;
			m_sFENMEROConnection = FENMEROConnection;
			KeepConnection = !IsRemote;
		}

		#endregion

		/// <summary>
		/// Please use this whenever you want to represent the translation tables
		/// </summary>
		/// <remarks>PLEASE PAY CLOSE CLOSE ATTENTION TO THIS FUNCTION! IF YOU MODIFY 
		/// THE RETURN TYPE YOU NEED TO MODIFY EVERYWHERE THAT THIS FUNCTION IS CALLED
		/// TO PREVENT INCORRECT BEHAVIOR</remarks>
		/// <param name="currentTable">the translation table to distinguish</param>
		/// <returns>A list of strings containing all of the primary key column name(s)
		/// for the given translation table</returns>
		public static List<string> GetKeyColumnForTranslationTable(TranslationTables currentTable)
		{
			// Tables not named in any case fall through and return an empty list.
			// GetTranslationData then builds keys with an empty key part, and
			// GetAllTranslationsOfItem throws for them.
			var lstKeys = new List<string>();

			switch (currentTable)
			{
				case TranslationTables.Answers:
				case TranslationTables.DimensionAnswers:
				case TranslationTables.GrilleAppAnswer:
				case TranslationTables.GrillePatternAnswer:
				case TranslationTables.LayoutAnswers:
				case TranslationTables.WindowDimensionAnswers:
				case TranslationTables.WrappingAnswers:
				case TranslationTables.MullAnswers:
				case TranslationTables.WindowGroupDimensionAnswers:
				case TranslationTables.RoomAnswers:
				case TranslationTables.AnswersHoverData:
				case TranslationTables.GrilleAppAnswerHoverData:
				case TranslationTables.WrappingAnswersHoverData:
				case TranslationTables.LayoutAnswersHoverData:
				case TranslationTables.DimensionAnswersHoverData:
				case TranslationTables.WindowDimensionAnswersHoverData:
				case TranslationTables.GrilleAppTypeAnswerHoverData:
				case TranslationTables.GrillePatternAnswerHoverData:
				case TranslationTables.ProductListAnswers:
					lstKeys.Add("AnswerID");
					break;

				case TranslationTables.Dimensions:
				case TranslationTables.WindowDimensions:
				case TranslationTables.WindowGroupDimensions:
					lstKeys.Add("DimensionID");
					break;

				case TranslationTables.GrilleApp:
					lstKeys.Add("GAI");
					break;

				case TranslationTables.GrilleAppQuestion:
				case TranslationTables.GrillePatternQuestion:
				case TranslationTables.LayoutQuestions:
				case TranslationTables.Questions:
				case TranslationTables.WrappingQuestions:
				case TranslationTables.MullQuestions:
				case TranslationTables.RoomQuestions:
				case TranslationTables.ProductListQuestions:
					lstKeys.Add("QuestionID");
					break;

				case TranslationTables.GrillePattern:
					lstKeys.Add("GPI");
					break;

				case TranslationTables.MullValues:
				case TranslationTables.Mulls:
					lstKeys.Add("MullID");
					break;

				case TranslationTables.QuestionGroups:
				case TranslationTables.WrappingQuestionGroups:
				case TranslationTables.WindowDimensionGroups:
				case TranslationTables.WrappingQAGroups:
				case TranslationTables.LimitationDimLookupMessage:
					lstKeys.Add("GroupID");
					break;

				case TranslationTables.Tree:
				case TranslationTables.ConfiguratorSettings:
				case TranslationTables.PriceMods:
				case TranslationTables.StandardPKMessages:
				case TranslationTables.DetailDrawings:
				case TranslationTables.LimitationRangeLookupMessage:
				case TranslationTables.ProductTreeMarketingText:
				case TranslationTables.ProductLists:
				case TranslationTables.ProductListTiles:
				case TranslationTables.DoorModels:
				case TranslationTables.Steps:
				case TranslationTables.ProductListKeywords:
					lstKeys.Add("ID");
					break;

				case TranslationTables.StandardSizeRecAwards:
					lstKeys.Add("AwardId");
					break;
				
				case TranslationTables.CallSizeGridHeaders:
					lstKeys.Add("CallSizeGridHeaderID");
					break;

				case TranslationTables.Windows:
					lstKeys.Add("WindowID");
					break;

				case TranslationTables.WindowSets:
					lstKeys.Add("WindowSetID");
					break;

				case TranslationTables.GrilleQuestionGroup:
					lstKeys.Add("GQGID");
					break;

				case TranslationTables.GrilleQuestions:
					lstKeys.Add("GQID");
					break;

				case TranslationTables.Brands:
					lstKeys.Add("BrandID");
					break;

				case TranslationTables.Discounts:
					lstKeys.Add("DiscountID");
					break;

				case TranslationTables.RetailProductCategories:
					lstKeys.Add("CategoryID");
					break;

				// For composite keys, GetTranslationData joins the values in this list order with
				// "_", e.g. VersionID 3 and WindowSetID 7 give "3_7", so Translate must be called
				// with the key value in that same form.
				case TranslationTables.NomenclatureVersionsToWindowSets:
					lstKeys.Add("VersionID");
					lstKeys.Add("WindowSetID");
					break;

				case TranslationTables.RuleActions_Limitations:
					lstKeys.Add("RuleID");
					break;

				case TranslationTables.LimitationNonDimLookupMessage:
					lstKeys.Add("GroupID");
					lstKeys.Add("AttrValue");
					break;

				case TranslationTables.Templates:
					lstKeys.Add("Type");
					lstKeys.Add("ID");
					break;
			}
			return lstKeys;
		}

		/// <summary>
		/// Please use this whenever you want to represent the translation tables
		/// </summary>
		/// <remarks>PLEASE PAY CLOSE CLOSE ATTENTION TO THIS FUNCTION! IF YOU MODIFY 
		/// THE RETURN TYPE YOU NEED TO MODIFY EVERYWHERE THAT THIS FUNCTION IS 
		/// CALLED TO PREVENT INCORRECT BEHAVIOR</remarks>
		/// <param name="currentTable">the translation table to distinguish</param>
		/// <returns>A list of strings containing all of the columns in the given
		///	translation table that can be translated</returns>
		public static List<string> GetTranslationColumnsForTable(TranslationTables currentTable)
		{
			// GetTranslationData doesn't consult this list: it stores every non-key, non-LCID
			// column it reads. Tables not named in any case get an empty list.
			var lstTranslationColumns = new List<string>();
			switch (currentTable)
			{

				case TranslationTables.Answers:
				case TranslationTables.LayoutAnswers:
				case TranslationTables.WrappingAnswers:
					lstTranslationColumns.Add("DisplayName");
					lstTranslationColumns.Add("StringValue");
					lstTranslationColumns.Add("InfoLinkURL");
					lstTranslationColumns.Add("InfoLinkIconURL");
					lstTranslationColumns.Add("HelpDescription");
					lstTranslationColumns.Add("InfoLinkToolTipMessage");
					break;

				case TranslationTables.GrilleAppAnswer:
				case TranslationTables.MullAnswers:
				case TranslationTables.RoomAnswers:
					lstTranslationColumns.Add("DisplayName");
					lstTranslationColumns.Add("StringValue");
					lstTranslationColumns.Add("HelpDescription");
					break;

				case TranslationTables.Dimensions:
				case TranslationTables.GrillePatternQuestion:
				case TranslationTables.LayoutQuestions:
				case TranslationTables.Questions:
				case TranslationTables.WindowDimensions:
				case TranslationTables.WrappingQuestions:
				case TranslationTables.WindowGroupDimensions:
					lstTranslationColumns.Add("DisplayName");
					lstTranslationColumns.Add("InfoLinkURL");
					lstTranslationColumns.Add("InfoLinkIconURL");
					lstTranslationColumns.Add("InfoLinkToolTipMessage");
					break;

				case TranslationTables.DimensionAnswers:
				case TranslationTables.GrillePatternAnswer:
				case TranslationTables.WindowDimensionAnswers:
				case TranslationTables.WindowGroupDimensionAnswers:
					lstTranslationColumns.Add("DisplayName");
					lstTranslationColumns.Add("InfoLinkURL");
					lstTranslationColumns.Add("InfoLinkIconURL");
					lstTranslationColumns.Add("HelpDescription");
					lstTranslationColumns.Add("InfoLinkToolTipMessage");
					break;

				case TranslationTables.GrilleApp:
				case TranslationTables.GrillePattern:
				case TranslationTables.MullValues:
				case TranslationTables.Mulls:
					lstTranslationColumns.Add("DisplayName");
					lstTranslationColumns.Add("HelpDescription");
					break;

				case TranslationTables.MullQuestions:
				case TranslationTables.GrilleQuestionGroup:
				case TranslationTables.RoomQuestions:
				case TranslationTables.WindowDimensionGroups:
				case TranslationTables.WrappingQAGroups:
				case TranslationTables.Templates:
				case TranslationTables.DoorModels:
				case TranslationTables.Steps:
					lstTranslationColumns.Add("DisplayName");
					break;

				case TranslationTables.GrilleAppQuestion:
					lstTranslationColumns.Add("DisplayName");
					lstTranslationColumns.Add("InfoLinkToolTipMessage");
					break;

				case TranslationTables.RetailProductCategories:
					lstTranslationColumns.Add("DisplayName");
					lstTranslationColumns.Add("ImageLocation");
					break;

				case TranslationTables.QuestionGroups:
				case TranslationTables.WrappingQuestionGroups:
					lstTranslationColumns.Add("GroupName");
					lstTranslationColumns.Add("InfoLinkURL");
					lstTranslationColumns.Add("InfoLinkIconURL");
					lstTranslationColumns.Add("InfoLinkToolTipMessage");
					break;

				case TranslationTables.Tree:
					lstTranslationColumns.Add("Name");
					lstTranslationColumns.Add("QuestionName");
					lstTranslationColumns.Add("InfoLinkURL");
					lstTranslationColumns.Add("InfoLinkIconURL");
					lstTranslationColumns.Add("InfoLinkToolTipMessage");
					lstTranslationColumns.Add("InfoLinkURL_Child");
					lstTranslationColumns.Add("InfoLinkIconURL_Child");
					lstTranslationColumns.Add("InfoLinkToolTipMessage_Child");
					break;

				case TranslationTables.Windows:
					lstTranslationColumns.Add("Name");
					break;

				case TranslationTables.WindowSets:
					lstTranslationColumns.Add("Name");
					lstTranslationColumns.Add("Dispname");
					lstTranslationColumns.Add("InfoLinkURL");
					lstTranslationColumns.Add("InfoLinkIconURL");
					lstTranslationColumns.Add("InfoLinkToolTipMessage");
					break;

				case TranslationTables.GrilleQuestions:
					lstTranslationColumns.Add("DisplayName");
					lstTranslationColumns.Add("NoneSelectedName");
					lstTranslationColumns.Add("MarketingText");
					break;

				case TranslationTables.Brands:
					lstTranslationColumns.Add("DisplayName");
					lstTranslationColumns.Add("BrandDescription");
					lstTranslationColumns.Add("InfoLinkURL");
					lstTranslationColumns.Add("InfoLinkIconURL");
					lstTranslationColumns.Add("InfoLinkToolTipMessage");
					break;

				case TranslationTables.ConfiguratorSettings:
					lstTranslationColumns.Add("Value");
					break;

				case TranslationTables.Discounts:
					lstTranslationColumns.Add("DiscountName");
					lstTranslationColumns.Add("Description");
					break;

				case TranslationTables.PriceMods:
				case TranslationTables.DetailDrawings:
					lstTranslationColumns.Add("Name");
					break;

				case TranslationTables.StandardPKMessages:
				case TranslationTables.RuleActions_Limitations:
					lstTranslationColumns.Add("DisplayMessage");
					break;

				case TranslationTables.StandardSizeRecAwards:
					lstTranslationColumns.Add("AwardName");
					break;

				case TranslationTables.CallSizeGridHeaders:
					lstTranslationColumns.Add("DisplayText");
					break;

				case TranslationTables.NomenclatureVersionsToWindowSets:
					lstTranslationColumns.Add("ProductDescription");
					break;

				case TranslationTables.LimitationDimLookupMessage:
				case TranslationTables.LimitationNonDimLookupMessage:
				case TranslationTables.LimitationRangeLookupMessage:
					lstTranslationColumns.Add("AttrValue");
					break;

				case TranslationTables.ProductTreeMarketingText:
				case TranslationTables.AnswersHoverData:
				case TranslationTables.GrilleAppAnswerHoverData:
				case TranslationTables.WrappingAnswersHoverData:
				case TranslationTables.LayoutAnswersHoverData:
				case TranslationTables.DimensionAnswersHoverData:
				case TranslationTables.WindowDimensionAnswersHoverData:
				case TranslationTables.GrilleAppTypeAnswerHoverData:
				case TranslationTables.GrillePatternAnswerHoverData:
					lstTranslationColumns.Add("Text");
					break;

				case TranslationTables.ProductLists:
					lstTranslationColumns.Add("DisplayName");
					lstTranslationColumns.Add("Description");
					lstTranslationColumns.Add("ImageLocation");
					lstTranslationColumns.Add("GroupName");
					break;

				case TranslationTables.ProductListAnswers:
					lstTranslationColumns.Add("DisplayName");
					lstTranslationColumns.Add("InfoLinkURL");
					lstTranslationColumns.Add("HelpText");
					lstTranslationColumns.Add("HelpImage");
					break;

				case TranslationTables.ProductListQuestions:
					lstTranslationColumns.Add("DisplayName");
					lstTranslationColumns.Add("InfoLinkURL");
					lstTranslationColumns.Add("HelpText");
					break;

				case TranslationTables.ProductListTiles:
					lstTranslationColumns.Add("DisplayName");
					lstTranslationColumns.Add("InfoLinkURL");
					lstTranslationColumns.Add("Header");
					lstTranslationColumns.Add("Description");
					lstTranslationColumns.Add("ImageLocation");
					break;

				case TranslationTables.ProductListKeywords:
					lstTranslationColumns.Add("Keyword");
					break;
			}
			return lstTranslationColumns;
		}

		/// <summary>
		/// A list of the translatable product options
		/// </summary>
		/// <returns>all possible translation tables, sorted by name</returns>
		public static List<TranslationTables> GetTranslationTables()
		{
			// Enum.GetValues returns an array of the enum's own type, so the as-cast succeeds and
			// the list holds every member, including any with no key or column mapping above.
			var lstTableNames = new List<TranslationTables>(Enum.GetValues(typeof(TranslationTables)) as TranslationTables[]);
			// Sorting uses the text from CompareTranslationTablesByName, not the enum's numeric
			// values.
			lstTableNames.Sort(CompareTranslationTablesByName);
			return lstTableNames;
		}

		/// <summary>
		/// A list of the translatable product options based on the data method and schema version
		/// </summary>
		/// <returns>all possible translation tables, sorted by name</returns>
		public static List<TranslationTables> GetTranslationTables(PKDataMethods dataMethod, DBSchemaVersions? currentSchemaVersion)
		{
			List<TranslationTables> lstTableNames;
			// For FromPK the list is built by hand, with blocks gated by schema version. Any other
			// data method gets every enum member.
			if (dataMethod == PKDataMethods.FromPK)
			{
				lstTableNames = new List<TranslationTables>();
				lstTableNames.Add(TranslationTables.GrilleApp);
				lstTableNames.Add(TranslationTables.GrilleAppQuestion);
				lstTableNames.Add(TranslationTables.GrillePattern);
				lstTableNames.Add(TranslationTables.GrillePatternQuestion);
				lstTableNames.Add(TranslationTables.MullValues);
				lstTableNames.Add(TranslationTables.Tree);

				// A null schema version disables every gate below, so all blocks are included.
				// Otherwise the comparison is on the enum's numeric values, and a schema at or
				// above a gate's value gets that block.
				if (!currentSchemaVersion.HasValue || currentSchemaVersion >= DBSchemaVersions.ProductSelectionSectionTranslations)
				{
					lstTableNames.Add(TranslationTables.ConfiguratorSettings);
				}

				lstTableNames.Add(TranslationTables.Windows);
				lstTableNames.Add(TranslationTables.WindowSets);
				lstTableNames.Add(TranslationTables.MullAnswers);
				lstTableNames.Add(TranslationTables.MullQuestions);
				lstTableNames.Add(TranslationTables.Mulls);
				lstTableNames.Add(TranslationTables.GrilleQuestionGroup);
				lstTableNames.Add(TranslationTables.GrilleQuestions);
				lstTableNames.Add(TranslationTables.Discounts);
				lstTableNames.Add(TranslationTables.PriceMods);
				
				if (!currentSchemaVersion.HasValue || currentSchemaVersion >= DBSchemaVersions.UITranslations)
				{
					lstTableNames.Add(TranslationTables.StandardPKMessages);
					lstTableNames.Add(TranslationTables.DetailDrawings);
					lstTableNames.Add(TranslationTables.RetailProductCategories);
					lstTableNames.Add(TranslationTables.Brands);
					lstTableNames.Add(TranslationTables.NomenclatureVersionsToWindowSets);
				}

				if (!currentSchemaVersion.HasValue || currentSchemaVersion >= DBSchemaVersions.LimitationPKRules)
				{
					lstTableNames.Add(TranslationTables.RuleActions_Limitations);
					lstTableNames.Add(TranslationTables.LimitationDimLookupMessage);
					lstTableNames.Add(TranslationTables.LimitationNonDimLookupMessage);
					lstTableNames.Add(TranslationTables.LimitationRangeLookupMessage);
				}

				if (!currentSchemaVersion.HasValue || currentSchemaVersion >= DBSchemaVersions.MarketingText)
				{
					lstTableNames.Add(TranslationTables.ProductTreeMarketingText);
				}

				lstTableNames.Add(TranslationTables.Templates);

				if (!currentSchemaVersion.HasValue || currentSchemaVersion >= DBSchemaVersions.ProductLists)
				{
					lstTableNames.Add(TranslationTables.ProductLists);
					lstTableNames.Add(TranslationTables.ProductListQuestions);
					lstTableNames.Add(TranslationTables.ProductListAnswers);
					lstTableNames.Add(TranslationTables.ProductListTiles);
					lstTableNames.Add(TranslationTables.DoorModels);
				}

				if (!currentSchemaVersion.HasValue || currentSchemaVersion >= DBSchemaVersions.ProductListKeywords)
				{
					lstTableNames.Add(TranslationTables.ProductListKeywords);
				}

				if (!currentSchemaVersion.HasValue || currentSchemaVersion >= DBSchemaVersions.StepsTranslations)
				{
					lstTableNames.Add(TranslationTables.Steps);
				}
				if (!currentSchemaVersion.HasValue || currentSchemaVersion >= DBSchemaVersions.StandardSizeRecAwardsTranslations)
				{
					lstTableNames.Add(TranslationTables.StandardSizeRecAwards);
				}
				if (!currentSchemaVersion.HasValue || currentSchemaVersion >= DBSchemaVersions.CallSizeGridHeadersTranslations)
				{
					lstTableNames.Add(TranslationTables.CallSizeGridHeaders);
				}
			}
			else
			{
				lstTableNames = new List<TranslationTables>(Enum.GetValues(typeof(TranslationTables)) as TranslationTables[]);
			}

			// The list is sorted after it is built, so the insertion order above doesn't matter to
			// callers.
			lstTableNames.Sort(CompareTranslationTablesByName);
			return lstTableNames;
		}

		/// <summary>
		/// Which DB does this translation table primarily reside in?
		/// </summary>
		/// <param name="table"></param>
		/// <returns></returns>
		public static TranslationTableDatabase GetDatabaseTypeForTranslationTable(TranslationTables table)
		{
			// Only Discounts maps to the first database kind; every other table, including any
			// member added to the enum later, maps to the second.
			if (table == TranslationTables.Discounts)
			{
				return TranslationTableDatabase.CenterPoint;
			}
			else
			{
				return TranslationTableDatabase.ParadigmPlus;
			}
		}

		/// <summary>
		/// Connections are disposed only when KeepConnection is false. The dictionary is set to
		/// null, so Translate after Dispose throws NullReferenceException, and each cached table is
		/// disposed and then removed.
		/// </summary>
		public void Dispose()
		{
			if (!this.KeepConnection && this.Connection != null)
			{
				this.Connection.Dispose();
			}
			if (!this.KeepConnection && this.FENMEROConnection != null)
			{
				this.FENMEROConnection.Dispose();
			}
			m_dictTranslations = null;
			foreach (DataTable dt in this._allTranslationsPerTable.Values)
			{
				dt.Dispose();
			}
			this._allTranslationsPerTable.Clear();
		}

		/// <summary>
		/// Constructs a new Translator that has the same dictionary of translations, but without the connection objects.
		/// Used by the Configurator to allow the BOM processor to recieve the correct translations without keeping a database connection open (which would interfer with the batching process).
		/// </summary>
		/// <returns></returns>
		public Translator CreateCloneWithoutConnections()
		{
			// The clone's Translate and LCID work from the copied state, while GetTranslations and
			// LoadAllTranslationData have no connection or connection string to use.
			return new Translator(this);
		}

		public void LoadAllTranslationData(PKDataMethods dataMethod, DBSchemaVersions? currentSchemaVersion)
		{
			// Keyword translations are left out of the bulk load. Remove does nothing when the
			// list didn't include them, as with older schemas.
			List<TranslationTables> translationTables = GetTranslationTables(dataMethod, currentSchemaVersion);
			translationTables.Remove(TranslationTables.ProductListKeywords);
			// Without an IDbConnection, a SqlConnection is opened from m_sConnection just for this
			// load and closed by the using block. Otherwise the held Connection is used as it is,
			// without being opened here.
			if (Connection == null)
			{
				using (SqlConnection conn = new SqlConnection(this.m_sConnection))
				{
					conn.Open();
					GetTranslationTableData(translationTables, conn);
				}
			}
			else
			{
				GetTranslationTableData(translationTables, Connection);
			}
		}

		private void GetTranslationTableData(List<TranslationTables> TranslationTables, IDbConnection Connection)
		{
			// Fixing the culture on the first load keeps LCID and later loads on it even if the
			// thread culture changes afterwards.
			if (this.m_oCultureOverride == null)
			{
				this.m_oCultureOverride = CultureInfo.CurrentCulture;
			}

			List<string> lKeyColumn = new List<string>();
			// Clearing first means each load replaces the earlier translations instead of merging
			// with them.
			m_dictTranslations.Clear();
			foreach (TranslationTables eTable in TranslationTables)
			{
				// Key columns come from the static map, and a table missing from it still loads,
				// with an empty key part.
				lKeyColumn = GetKeyColumnForTranslationTable(eTable);
				GetTranslationData(eTable, m_oCultureOverride, lKeyColumn, Connection);
			}
		}

		/// <summary>
		/// Method for Getting the culture of the client for translation purposes.
		/// </summary>
		/// <value></value>
		/// <returns>The culture LCID</returns>
		/// <remarks>If an override culture is not set use CurrentCulture.</remarks>
		public int LCID
		{
			get
			{
				// Before the first load, and with no override, this follows the thread's current
				// culture on every read.
				return (this.m_oCultureOverride ?? CultureInfo.CurrentCulture).LCID;
			}
		}

		/// <summary>
		/// For a given table/column return the corresponding translation
		/// </summary>
		/// <param name="sDefault">original string</param>
		/// <param name="oCurrentTable">table to query</param>
		/// <param name="sKeyColumnValue">value of the table's ID column</param>
		/// <param name="sColumnToTranslate">column in the table whose value</param>
		/// <returns></returns>
		public string Translate(string sDefault, TranslationTables oCurrentTable, string sKeyColumnValue, string sColumnToTranslate)
		{
			string sReturnString = sDefault;
			// Must match the key format of GetTranslationData: enum name, key value and column,
			// e.g. (Answers, "42", "DisplayName") gives "ANSWERS_42_DISPLAYNAME". The key value
			// isn't trimmed here, so callers pass it already trimmed, and composite keys go in as
			// "part1_part2".
			string searchKey = oCurrentTable + "_" + sKeyColumnValue + "_" + sColumnToTranslate;
			searchKey = searchKey.ToUpper();

			// A missing key, including one from a table that was never loaded, returns sDefault
			// unchanged.
			if (m_dictTranslations.ContainsKey(searchKey))
			{
				sReturnString = m_dictTranslations[searchKey];
			}

			return sReturnString;
		}

		public virtual Dictionary<int, string> GetTranslations(string sObjectField, string sCurrentValue, string sKeyValue, string sColumnToTranslate, TranslationTables oTranslationTable)
		{
			Dictionary<int, string> dicRetVal = new Dictionary<int, string>();

			// Reads from the per-table cache, not from m_dictTranslations, so it doesn't depend on
			// LoadAllTranslationData, but it requires the held Connection to be a SqlConnection.
			DataRow[] dataRows = GetAllTranslationsOfItem(oTranslationTable, sKeyValue);
			foreach(DataRow translatedRow in dataRows)
			{
				// Rows whose column is absent, null or empty are left out, so the result lists
				// only the LCIDs that have text.
				if (translatedRow.Table.Columns.Contains(sColumnToTranslate) && translatedRow[sColumnToTranslate] != DBNull.Value && translatedRow[sColumnToTranslate].ToString().Length > 0)
				{
					// Entries are keyed by each row's LCID. Add throws ArgumentException if two
					// rows of the same item share an LCID.
					dicRetVal.Add(Convert.ToInt32(translatedRow["LCID"]), translatedRow[sColumnToTranslate].ToString());
				}
			}

			// -1 carries the untranslated current value. It is added last, so a row with LCID -1
			// would make this Add throw.
			dicRetVal.Add(-1, sCurrentValue);

			return dicRetVal;
		}
		
		/// <summary>
		/// Passing true makes every call to this method a compile-time error.
		/// </summary>
		[Obsolete("This has been replaced with binary serialization", true)]
		public string GetVSAScript(string sObjectName, string sObjectField, string sCurrentValue, string sKeyValue, string sColumnToTranslate, TranslationTables oTranslationTable)
		{
			return string.Empty;
		}


		/// <summary>
		/// A list of the translatable configurator settings
		/// </summary>
		public static List<string> GetTranslatableConfiguratorSettings()
		{
			// Returns a new list on each call, so changing the result doesn't affect later calls.
			return new List<string> { "RootProductSelectionQuestionName", "InfoLinkIconURLQuestionName", "InfoLinkToolTipMessageQuestionName", "InfoLinkURLQuestionName" };
		}

		/// <summary>
		/// This method returns whether or not the specified setting is translatable
		/// </summary>
		/// <param name="ConfiguratorSetting">the name of the setting to find</param>
		/// <returns>true if it is contained in the list of ones that we allow for translating</returns>
		public static bool IsTranslatableConfiguratorSetting(string ConfiguratorSetting)
		{
			// List.Contains compares strings ordinally and case-sensitively, so a setting name
			// differing only in case is reported as not translatable.
			return GetTranslatableConfiguratorSettings().Contains(ConfiguratorSetting);
		}

		#endregion

		#region Private Methods

		private DataRow[] GetAllTranslationsOfItem(TranslationTables queryTable, string keyValue)
		{
			DataTable translationsTable;
			// Each translations table is fetched whole once and then reused for every later item
			// of that table until Dispose. Database changes made after that are not seen.
			if(!_allTranslationsPerTable.TryGetValue(queryTable, out translationsTable))
			{
				// The table name uses the enum's mixed-case name, unlike the upper-cased name that
				// GetTranslationData builds.
				string translationDataTable = queryTable + "Translations";
				using (SqlCommand command = new SqlCommand("select * from " + translationDataTable, (SqlConnection) Connection))
				{
					// get all of the translations for the given table
					using (SqlDataAdapter adapter = new SqlDataAdapter(command))
					using (DataSet translationDataSet = new DataSet())
					{
						adapter.Fill(translationDataSet, translationDataTable);
						translationsTable = translationDataSet.Tables[translationDataTable]; 
					}
				}

				this._allTranslationsPerTable[queryTable] = translationsTable;
			}

			List<string> keys = GetKeyColumnForTranslationTable(queryTable);
			
			// Composite tables and unmapped tables (zero keys) throw here, so GetTranslations
			// supports only tables with a single key column.
			if (keys.Count != 1) throw new NotSupportedException("Only translation tables with a single key column are supported.");
			// Quotes in the key are doubled for the DataTable filter expression, e.g. O'Neil
			// becomes 'O''Neil'. A null key is filtered as an empty string.
			return translationsTable.Select(keys[0] + " = '" + (keyValue ?? string.Empty).Replace("'", "''") + "'");
		}

		private void GetTranslationData(TranslationTables eTable, CultureInfo oCurrentCulture, List<string> lKeyColumn, IDbConnection Connection)
		{
			// Discounts rows never enter the dictionary, so Translate returns the default for
			// them.
			if (eTable == TranslationTables.Discounts)
			{
				// Do not translate Discounts table.
				return;
			}

			// PriceMods is loaded outside the try block below, so an error there propagates out of
			// LoadAllTranslationData instead of being traced.
			if (eTable == TranslationTables.PriceMods)
			{
				LoadPriceModsTranslations(Connection, !KeepConnection);
				return;
			}

			try
			{
				using (System.Data.IDbCommand command = Connection.CreateCommand())
				{
					// The upper-case table name becomes the key prefix, and Translate upper-cases
					// the enum name the same way so the two match.
					string sTable = eTable.ToString().ToUpper();
					// Both cultures are fetched in one query. Descending LCID puts a specific
					// culture's rows before its neutral parent's, e.g. en-US 1033 before en 9.
					// Since only the first value per key is kept below, the specific text wins and
					// the parent's rows fill the gaps.
					command.CommandText = "SELECT * FROM " + sTable + "Translations WHERE (LCID = @LCID OR LCID = @ParentLCID) ORDER BY LCID DESC";
					command.CommandType = CommandType.Text;

					IDbDataParameter dbParam = command.CreateParameter();
					dbParam.ParameterName = "@LCID";
					dbParam.Value = oCurrentCulture.LCID;
					dbParam.DbType = DbType.Int32;
					command.Parameters.Add(dbParam);

					IDbDataParameter dbParam2 = command.CreateParameter();
					dbParam2.ParameterName = "@ParentLCID";
					// For a neutral culture such as "en", Parent is the invariant culture, so this
					// parameter carries the invariant LCID.
					dbParam2.Value = oCurrentCulture.Parent.LCID;
					dbParam2.DbType = DbType.Int32;
					command.Parameters.Add(dbParam2);

					using (IDataReader reader = command.ExecuteReader())
					{
						List<int> iKeyOrdinals = new List<int>();
						int iCount = reader.FieldCount;
						// GetOrdinal throws when a column is missing, and the catch below turns
						// that into a trace line, skipping the whole table.
						int iLCIDOrdinal = reader.GetOrdinal("LCID");
						if (lKeyColumn.Count > 0)
						{
							foreach (string sKeyColumn in lKeyColumn)
							{
								int iKeyOrdinal = reader.GetOrdinal(sKeyColumn);
								iKeyOrdinals.Add(iKeyOrdinal);
							}
						}

						// Caches the upper-cased column names by ordinal, so GetName runs once per
						// column rather than once per row.
						string[] FieldNames = new string[iCount];
						while (reader.Read())
						{
							// Builds the key part from each key column in list order, trimmed,
							// upper-cased and joined by "_", e.g. Type " door" and ID 5 give
							// "DOOR_5". An empty first value is replaced by the next one instead
							// of leaving a leading separator, so "" and "5" give "5".
							string sKeyValue = string.Empty;
							foreach (int iKeyOrdinal in iKeyOrdinals)
							{
								if (string.IsNullOrEmpty(sKeyValue))
								{
									sKeyValue = reader[iKeyOrdinal].ToString().Trim().ToUpper();
								}
								else
								{
									sKeyValue = string.Format("{0}_{1}", sKeyValue, reader[iKeyOrdinal].ToString().Trim().ToUpper());
								}
							}

							for (int i = 0; i < iCount; i++)
							{
								// Every other column with a non-empty value is stored. Null and
								// empty values are skipped, so they don't block a parent-culture
								// value for the same key.
								if(!iKeyOrdinals.Contains(i) && i != iLCIDOrdinal)
								{
									object value = reader[i];
									if (value != null && value != DBNull.Value)
									{
										// Non-string values are turned into text with ToString, so
										// numbers and dates follow the current culture's format.
										string svalue = value.ToString();
										if (!string.IsNullOrEmpty(svalue))
										{
											string fieldName = FieldNames[i];
											if(fieldName == null)
											{
												fieldName = reader.GetName(i).ToUpper();
												FieldNames[i] = fieldName;
											}
											string sTranslationKey = sTable + "_" + sKeyValue + "_" + fieldName;
											// The first value wins: with the descending LCID
											// order, a specific-culture value is kept and a later
											// parent-culture row for the same key is ignored.
											if (!m_dictTranslations.ContainsKey(sTranslationKey))
											{
												m_dictTranslations.Add(sTranslationKey, svalue);
											}
										}
									}
								}
							}
						}
					}
				}
			}
			catch (Exception exp)
			{
				// Errors are reduced to a trace message. Entries added before the failure stay in
				// the dictionary, and the remaining tables still load.
				Trace.WriteLine(exp.Message);
			}
		}

		private static int CompareTranslationTablesByName(TranslationTables x, TranslationTables y)
		{
			// The sort text comes from the enum's TypeConverter, so any converter attached to
			// TranslationTables decides the order. The plain name is used only when no converter
			// comes back, and strings are compared with culture-sensitive CompareTo.
			var converter = TypeDescriptor.GetConverter(typeof(TranslationTables));
			var sx = converter != null ? converter.ConvertTo(x, typeof(string)) as String : x.ToString();
			var sy = converter != null ? converter.ConvertTo(y, typeof(string)) as String : y.ToString();

			return sx.CompareTo(sy);
		}

		private void LoadPriceModsTranslations(IDbConnection connection, bool RemoteMode)
		{
			// Below the PriceModsTranslations schema version, only one placeholder with LCID 0 and
			// empty names is registered, and no query runs.
			if (GetDBSchemaVersion(connection, RemoteMode) < DBSchemaVersions.PriceModsTranslations)
			{
				TranslationHelper.AddPriceModsTranslation(0, string.Empty, string.Empty);
				return;
			}

			// Joins each price mod to its translation row by ID, pairing the original and
			// translated names for one LCID.
			StringBuilder strBulider = new StringBuilder();
			strBulider.AppendLine("SELECT PM.Name AS Name, PMT.Name as TranslatedName FROM PriceModsIdentityID PM");
			strBulider.AppendLine("INNER JOIN PriceModsTranslations PMT");
			strBulider.AppendLine("ON PM.ID = PMT.ID");
			strBulider.AppendLine("WHERE LCID = @LCID");

			using (IDbCommand command = connection.CreateCommand())
			{
				command.CommandText = strBulider.ToString();

				IDbDataParameter lcidParam = command.CreateParameter();
				lcidParam.ParameterName = "LCID";
				// The LCID comes from the thread's current culture, not from m_oCultureOverride,
				// and the parent culture is not queried.
				lcidParam.Value = CultureInfo.CurrentCulture.LCID;
				command.Parameters.Add(lcidParam);

				using (IDataReader reader = command.ExecuteReader())
				{
					while (reader.Read())
					{
						string originalName = reader["Name"].ToString();
						string translatedName = reader["TranslatedName"].ToString();
						// Each pair goes to the static TranslationHelper and not to
						// m_dictTranslations, so Translate doesn't see these names.
						TranslationHelper.AddPriceModsTranslation(CultureInfo.CurrentCulture.LCID, originalName, translatedName);
					}
				}
			}
		}

		private DBSchemaVersions GetDBSchemaVersion(IDbConnection Connection, bool RemoteMode)
		{
			// Any query error or null result leaves NotSet, which is then treated as schema
			// version 1.
			DBSchemaVersions currentSchemaVersion = DBSchemaVersions.NotSet;
			try
			{
				using (System.Data.IDbCommand command = Connection.CreateCommand())
				{
					const string strCommand = "SELECT SchemaVersion FROM DBSchema";
					command.CommandText = strCommand;
					// ExecuteScalar returns the first column of the first row, or null when
					// DBSchema has no rows.
					object objSchemaId = command.ExecuteScalar();

					if (objSchemaId != null && objSchemaId != DBNull.Value)
					{
						// The stored integer is cast straight to the enum, so a value with no
						// named member still passes through and is compared by number in the
						// gates.
						currentSchemaVersion = (DBSchemaVersions)Convert.ToInt32(objSchemaId);
					}
				}
			}
			catch
			{
			}

			if(currentSchemaVersion == DBSchemaVersions.NotSet)
			{
				// we assume that configurations with no schema defined are version 1
				currentSchemaVersion = DBSchemaVersions.Initial;
			}

			return currentSchemaVersion;
		}

		#endregion
	}
}
