/*
 * Keeps the state for one remote data access object and the rules for setting it up and tearing it
 * down. The constructor creates the in-memory caches first, so they exist before anything else
 * runs. Initialize then copies the caller's settings into fields under m_sLocker. Unless IsClone
 * is set, it also opens a SQL connection to resolve the schema version, backend measurement type
 * and business segment code, and it may load a translator. The product group properties load
 * lazily through EnsureProductGroupsLoaded. Dispose(true) takes the same lock and releases caches,
 * RaptorDB tables, the translator, the library object and the per-brand data access objects.
 */
using System;
using System.Collections;
using System.Data;
using System.Data.SqlClient;
using System.Collections.Generic;
using WeltaRia;
using WeltaRia.Data;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Preferences;
using System.Xml.XPath;
using System.Linq;
using System.Runtime.Caching;
using ZALDETIA.CommonLibrary.Quotation;
using System.Globalization;
using ZALDETIA.StockUnitDataAccess;
using FENMERO.ParadigmSqlRetry.SqlServer;
using System.Data.SQLite;
using WeltaRia.Data.Cache;
using System.Data.Common;
using ZALDETIA.CommonLibrary.ProductGroups;
using ZALDETIA.CommonLibrary.CentralizedProductFiltering;
using RaptorDB;


namespace WeltaRia.Data
{
	public partial class RemoteDataAccess : IInternalDataAccess, IAppDataAccess, IDataAccess, ICloneable, IDisposable
	{
		/// <summary>
		/// Acts only when disposing is true. The whole release runs under m_sLocker, the lock
		/// Initialize also holds, so teardown cannot interleave with an initialization in progress
		/// on another thread.
		/// </summary>
		protected virtual void Dispose(bool disposing)
		{
			if (disposing)
			{
				lock (m_sLocker)
				{
					//release the RaptorDB object
					if (null != m_oAttributeTableThreeAttrKey)
					{
						// Each RaptorDB table is disposed and then set to null, so a later Dispose
						// call finds null and skips it.
						m_oAttributeTableThreeAttrKey.Dispose();
						m_oAttributeTableThreeAttrKey = null;
					}

					if (null != m_oAttributeTableTwoAttrKey)
					{
						m_oAttributeTableTwoAttrKey.Dispose();
						m_oAttributeTableTwoAttrKey = null;
					}

					//release cache
					m_oPKDataCache = null;
					// m_oQuote came in through Initialize's Quote argument and is only dropped
					// here, not disposed; the same holds for m_oPKDataCache above.
					m_oQuote = null;

					//release cache
					if (null != m_oTranslator)
					{
						m_oTranslator.Dispose();
						m_oTranslator = null;
					}

					if (null != m_ProductGroups)
					{
						// The group table is cleared before the reference is dropped.
						// m_ProductGroupsByName is reset only inside this branch, that is, only
						// when m_ProductGroups was non-null.
						m_ProductGroups.Clear();
						m_ProductGroups = null;
						m_ProductGroupsByName = null;
					}

					if (this.oCache != null)
					{
						this.oCache.Dispose();
						this.oCache = null;
					}

					//All of the caches need to be disposed
					if (this.m_TemplatedWindowCache != null)
					{
						// The ten generic caches are disposed but their fields keep their
						// references. m_WrapQACache and m_WindowSetCache are not created by the
						// constructor, so the null checks matter for them.
						this.m_TemplatedWindowCache.Dispose();
					}

					if (this.m_LimValCache != null)
					{
						this.m_LimValCache.Dispose();
					}

					if (this.m_CallSizeCache != null)
					{
						this.m_CallSizeCache.Dispose();
					}

					if (this.m_WindowsetCallSizeCache != null)
					{
						this.m_WindowsetCallSizeCache.Dispose();
					}

					if (this.m_ExtraCallSizeCache != null)
					{
						this.m_ExtraCallSizeCache.Dispose();
					}

					if (this.m_OffsetCache != null)
					{
						this.m_OffsetCache.Dispose();
					}

					if (this.m_VMullCache != null)
					{
						this.m_VMullCache.Dispose();
					}

					if (this.m_HMullCache != null)
					{
						this.m_HMullCache.Dispose();
					}

					if (this.m_WrapQACache != null)
					{
						this.m_WrapQACache.Dispose();
					}

					if (this.m_WindowSetCache != null)
					{
						this.m_WindowSetCache.Dispose();
					}

					if (this.oParametricCache != null)
					{
						this.oParametricCache.Dispose();
						this.oParametricCache = null;
					}

					//Release the library object
					if (this.libraryobject != null)
					{
						this.libraryobject.Dispose();
						this.libraryobject = null;
					}

					if (this.moClassFactory != null)
					{
						// The class factory is only dereferenced, not disposed.
						moClassFactory = null;
					}

					if (this.m_dicBrandToDA != null)
					{
						// Every per-brand RemoteDataAccess is disposed in turn. Each one locks its
						// own m_sLocker instance rather than this object's lock.
						foreach (RemoteDataAccess da in this.m_dicBrandToDA.Values)
						{
							da.Dispose();
						}

						this.m_dicBrandToDA = null;
					}
				}
			}
		}

        #region Members

        private Dictionary<int, List<List<string>>> m_QuestionFilteringLookupTable;

        //Data Cache 
        ZALDETIACache oCache;
        ZALDETIACache oParametricCache;

		#region Caches

		//Limit number of query results cached to 20.
		ZALDETIACacheGeneric<NFRCQuestionSet, Tuple<NFRCCacheResults, List<NFRCAnswerValues>>> NFRC_Cache = null;

		/// <summary>
		/// The constructor creates the string- and int-keyed caches from here through m_HMullCache.
		/// m_WrapQACache and m_WindowSetCache stay null unless assigned elsewhere.
		/// </summary>
		private ZALDETIACacheGeneric<string, AWindow> m_TemplatedWindowCache;
		private ZALDETIACacheGeneric<string, LimitationValueList> m_LimValCache;
		private ZALDETIACacheGeneric<string, CallWidthToCallHeightList> m_CallSizeCache;
		private ZALDETIACacheGeneric<string, CallWidthToCallHeightList> m_WindowsetCallSizeCache;
		private ZALDETIACacheGeneric<string, DimensionAnswerTargetValueList> m_ExtraCallSizeCache;
		private ZALDETIACacheGeneric<string, DrawingOffsetList> m_OffsetCache;
		private ZALDETIACacheGeneric<int, Mull> m_VMullCache;
		private ZALDETIACacheGeneric<int, Mull> m_HMullCache;
		private ZALDETIACacheGeneric<int, QuestionGroupList> m_WrapQACache;
		private ZALDETIACacheGeneric<int, AWindowset> m_WindowSetCache;

        #endregion
		
		//Objects
		MIREVELLibrary libraryobject = null;
        bool debugmode = false;
		/// <summary>
		/// The constructor sets this to Imperial. Initialize's UserType parameter goes into
		/// m_eUserType instead, which is what UserMeasurementType returns.
		/// </summary>
		private ManufacturerMeasurementTypes UserType;
		private ManufacturerMeasurementTypes m_eUserType;
		/// <summary>
		/// Set in Initialize either from the database, through LoadMeasurementType, or from the
		/// BackendType argument.
		/// </summary>
		private ManufacturerMeasurementTypes m_eBackendType;
		/// <summary>
		/// Set from DimPricingTotalWidthAndHeightColumnExists, and only on the non-clone Initialize
		/// path.
		/// </summary>
		private bool m_bNewDimPricingTable = false;
        
		private string m_sDatabasePath = String.Empty;
		/// <summary>
		/// A readonly per-instance lock shared by Initialize and Dispose. Because it is readonly,
		/// both always lock the same object.
		/// </summary>
		private readonly object m_sLocker = new object();

        private string sBasePath = "";
        private string privatepath = "";
        private string sDataBaseLocation;
        private string m_sCenterPointDB;

        private bool? m_IsCalnovioEnvironment = null;

		private string sSecurityXML;

		//Version fields
		private string sAppPath;
		private ParadigmPlusAppConfig m_oAppConfig = null;
        
        private int m_iPKVersion;

        private bool? m_IsPKVendorDB = null;
		
        private string m_sAppPath;
		private string m_sAppMDBPath;
		private string m_sConfiguratorPath;
		private string m_sAppImagesPath;
		private string m_sConfiguratorImagesPath;
		private string m_sPKPath;
		private string m_sPKMDBPath;
		
		private string m_sConfiguratorImagesRelativePath;

		/// <summary>
		/// Stays Guid.Empty until Initialize receives a non-null clientinfo.
		/// </summary>
		private Guid m_gClientID = Guid.Empty;
		/// <summary>
		/// Taken from Initialize's PKDataMethod argument. When that argument is the enum's default
		/// value, DeterminePKVersionAccess picks the method instead.
		/// </summary>
		private PKDataMethods ePKDataMethod;

		private clsProductGroupsHelper m_oProductGroupHelper = null;

		private ParadigmPerformanceList ppl;
		private bool m_NoPkDLLs;
		private Hashtable m_ahPropertyBag;

		/// <summary>
		/// This dictionary maintains all the DataAccess objcets per brand for a given
		/// group of configuration files per brand
		/// </summary>
		private Dictionary<int, RemoteDataAccess> m_dicBrandToDA = null;

		/// <summary>
		/// This object is used to setup all referenced brands
		/// </summary>
		private List<BrandDataAccessInitialization> m_oBrandInitList = null;

		/// <summary>
		/// This list holds all the brand ids in the current RemoteDataAccess -- including the CurrentBrand, only set up by the bootstrap code as it initializes all the
		/// referenced brand data access objects.
		/// </summary>
		private List<int> m_oReferencedBrandIDs = null;

		private clsQuotation m_oQuote;

		private ConfigNameValue cnvList = null;

        /// <summary>
        /// List of all the users preferences.  
        /// </summary>
        private clsPreferencesList preferences = null;
		private IASIClassFactory moClassFactory = null;
		private User.clsUser oUser;
		private ClientInfo oClientInfo;

		DiscountInfoList m_oAvailableDiscounts = null;
		PromotionList m_oAvailablePromotions = null;
		AppliedPromotionList m_oAppliedPromotions = null;
		WarrantyList m_oWarrantiesAvailable = null;

		private string m_sBizSegmentCode;
        
        
        private DateTime m_dtMarkupDate;
        private DateTime dtEffectiveDate;

		private PricingVersions m_ePricingVersion;
		private Dictionary<string, string> m_oDimAttrBestFitCache;
		private Dictionary<string, string> m_oDimAttrSingleCache;
		private Dictionary<string, Guid> m_oDimAttrSingleIDCache;
		private DimensionGroup m_oCachedWindowDimensionGroup;
		private WrappingQAGroup m_oCachedWrappingQAGroup;
		private GrilleQuestionGroup m_oCachedGrilleGroup;
		private FENMEROObjectCache m_oCache;
		private DataAccessCacheTimeToLiveSettings m_oCacheSettings;
		private SqlServerRetry m_Retry;
		private DBSchemaVersions m_eCurrentSchemaVersion;
		private HashSet<int> m_FilteredWindowSetsCache;
		private Hashtable m_ProductGroups;
		/// <summary>
		/// Null means product groups have never been loaded. Otherwise it records whether the last
		/// load used product group dates, and EnsureProductGroupsLoaded reloads whenever the
		/// current setting differs from it.
		/// </summary>
		private bool? m_UsedProductGroupDatesForProductGroupLoading;
		private IDictionary<string, clsProductGroup> m_ProductGroupsByName;
		private LinkedObjectsForProductGroupsFlags m_UsedProductGroupObjectFilterTypes;
		/// <summary>
		/// Every Initialize call resets this to -1.
		/// </summary>
		private int m_iWSID;
		private bool m_bInSunRoomConfigurator;
		private PKDataCache m_oPKDataCache;
		private Translator m_oTranslator;
		private bool m_bEnableTranslator;
		private ZALDETIA.CommonLibrary.Brands.BrandList m_lBrands;
		private int m_iCurrentBrandID;
		private Dictionary<NFRCWindow, Dictionary<int, NFRCValue2>> _NFRCValueLookupCache;
		private Dictionary<NFRCWindow, List<NFRCGroup2>> _NFRCGroupCache;
		private NFRCRatingsDynamicTableColumnMappings m_oNFRCRatingsDynamicTableColumnList;
		private NomenclatureVersionList m_oEffectiveNomenclatureVersions;
		private Dictionary<int, List<string>> m_oWindowSetToNomenclatures;
		private NomenclatureMappingRuleList m_oCachedMappingRules;
		private int m_iCachedMappingRuleVersionID;
		private Dictionary<QAPair, NomenclatureMappingRuleList> m_oCachedMappingRulesPerAnswer;
		private ZALDETIA.CommonLibrary.NameValue.NameID m_oCachedNomenclatureVersionID;
		private Dictionary<int, bool> m_oPKClientGroupingCache;
		private List<DeferredConversionData> m_lDeferredConversionData;
		private Dictionary<string, List<GpsWindowSetMapping>> m_oGpsBackendNameToMappingCache;
		private Dictionary<int, Template> m_oSeriesFamilyCache;
		private Dictionary<string, string> m_oConfiguratorSettingsCache;
		private Dictionary<int, List<RetailProductCategoryMapping>> m_oRetailProductCategoryCache;
		/// <summary>
		/// False from the constructor. Initialize overwrites it with AppConfig.UseRaptorDB only
		/// when AppConfig is non-null.
		/// </summary>
		private bool m_bUseRaptorDB;
		private bool m_bLookedUpRaptorTwoKeyDBInfo;
		private bool m_bLookedUpRaptorThreeKeyDBInfo;
		private RaptorDBAttributeSchemaVersion m_eRaptorAttributeSchemaVersion;
		private ARaptorDBString m_oAttributeTableThreeAttrKey;
		private ARaptorDBString m_oAttributeTableTwoAttrKey;
		private LRUCache<float> m_oGlobalAttributeCache;
		private PKDLLInfoByVersionList m_oPKDLLList;
		private Dictionary<string, SGDataNode> _cachedSGEntries;

		/// <summary>
		/// These dictionaries are created by field initializers, so they are non-null from
		/// construction onward.
		/// </summary>
		private Dictionary<string, WeltaRia.EntryDoorGlassDefinition> m_dicEntryDoorGlassDefinitions = new Dictionary<string, WeltaRia.EntryDoorGlassDefinition>();
		private Dictionary<string, Dictionary<Guid, List<EntryDoorGlassDefinition>>> m_dicMainGlassAnswersToEntryDoorGlassDefinitions = new Dictionary<string, Dictionary<Guid, List<EntryDoorGlassDefinition>>>();

		//Client specific fields
		private WebConfiguratorContext m_eWebContext;

		private bool? m_bIsNomenclatureBrand = null;

		private string m_sPKCustomSetupChargeName;

        #endregion

        #region PropertyOverrides
		/// <summary>
		/// Returns the clientinfo passed to Initialize, or null before Initialize runs.
		/// </summary>
		public ClientInfo SourceClient
		{
			get
			{
				return oClientInfo;
			}
		}

		/// <summary>
		/// Every read runs EnsureProductGroupsLoaded first. A read can therefore query the database
		/// the first time, or when the product-group-date setting has changed since the last load.
		/// </summary>
		public Hashtable ProductGroups
		{
			get
			{
				EnsureProductGroupsLoaded();
				return m_ProductGroups;
			}
		}

		/// <summary>
		/// Reload decision, for example: on the first call the stored flag is null, so it loads. If
		/// UseProductGroupDates is true and oClientInfo is non-null, it queries by ClientID and
		/// stores true. Later calls with the same setting compare true with true and skip the load.
		/// If a new AppConfig turns dates off, false differs from true, so all three values are
		/// replaced with empty collections and None.
		/// </summary>
		private void EnsureProductGroupsLoaded()
		{
			bool shouldUseProductGroupDates = (m_oAppConfig != null && m_oAppConfig.UseProductGroupDates && (oClientInfo != null));
			bool shouldLoadProductGroups = (m_UsedProductGroupDatesForProductGroupLoading == null || shouldUseProductGroupDates != m_UsedProductGroupDatesForProductGroupLoading.Value);
			if (shouldLoadProductGroups)
			{
				if (shouldUseProductGroupDates)
				{
					// The using block disposes the connection once the query returns. The two out
					// arguments fill the by-name map and the filter flags from the same call.
					using (IDbConnection pplusConn = GetSQLConnection())
					{
                        m_ProductGroups = m_oProductGroupHelper.GetAllProductGroups(pplusConn, oClientInfo.ClientID, true, out m_ProductGroupsByName, out m_UsedProductGroupObjectFilterTypes, true, m_eCurrentSchemaVersion);
					}
				}
				else
				{
					// Empty collections rather than null, so callers of ProductGroups and
					// ProductGroupsByName can iterate without null checks.
					m_ProductGroups = new Hashtable();
					m_ProductGroupsByName = new Dictionary<string, clsProductGroup>();
					m_UsedProductGroupObjectFilterTypes = LinkedObjectsForProductGroupsFlags.None;
				}
				
				m_UsedProductGroupDatesForProductGroupLoading = shouldUseProductGroupDates;
			}
		}

        private CentralizedProductFilterRuleSet CentralizedProductFilterRules { get; set; }

        /// <summary>
        /// Returns 0 when the rule set is null or has no rules, even if an empty set carries a
        /// nonzero VersionNumber. Otherwise it returns the set's VersionNumber.
        /// </summary>
        public int GetCentralizedProductFilterRuleVersion()
        {
            if (this.CentralizedProductFilterRules == null || this.CentralizedProductFilterRules.Count == 0)
            {
                return 0;
            }
            else
            {
                return this.CentralizedProductFilterRules.VersionNumber;
            }
        }

		public IDictionary<string, clsProductGroup> ProductGroupsByName
		{
			get
			{
				EnsureProductGroupsLoaded();
				return m_ProductGroupsByName;
			}
		}

		public LinkedObjectsForProductGroupsFlags UsedProductGroupObjectFilterTypes
		{
			get
			{
				EnsureProductGroupsLoaded();
				return m_UsedProductGroupObjectFilterTypes;
			}
		}
        
        private string NomenclatureVersion { get; set; }
        private bool DoesBrandUseNomenclatureValue { get; set; }

        public PKDLLInfoByVersionList DLLList
        {
            get { return this.m_oPKDLLList; }
            set { this.m_oPKDLLList = value; }
        }
        #endregion

		/// <summary>
		/// Sets defaults that hold until Initialize runs: the caches exist, RaptorDB is off, the
		/// brand list is empty with brand 0, and the user type is Imperial.
		/// </summary>
		public RemoteDataAccess()
		{
			//Always initialize the caches right away.
			oCache = new ZALDETIACache();

			oParametricCache = new ZALDETIACache();

			//Always initialize the NFRC Cache if it is null
			if (this.NFRC_Cache == null)
			{
				// The argument 20 is the entry limit for the NFRC query cache.
				this.NFRC_Cache = new ZALDETIACacheGeneric<NFRCQuestionSet, Tuple<NFRCCacheResults, List<NFRCAnswerValues>>>(20);
			}

			//Start off with nothing to release
			libraryobject = null;
			debugmode = false;
			
			UserType = ManufacturerMeasurementTypes.Imperial;
			m_bNewDimPricingTable = false;

			m_TemplatedWindowCache = new ZALDETIACacheGeneric<string, AWindow>();
			m_LimValCache = new ZALDETIACacheGeneric<string, LimitationValueList>();
			m_CallSizeCache = new ZALDETIACacheGeneric<string, CallWidthToCallHeightList>();
			m_WindowsetCallSizeCache = new ZALDETIACacheGeneric<string, CallWidthToCallHeightList>();
			m_ExtraCallSizeCache = new ZALDETIACacheGeneric<string, DimensionAnswerTargetValueList>();
			m_OffsetCache = new ZALDETIACacheGeneric<string, DrawingOffsetList>();
			m_VMullCache = new ZALDETIACacheGeneric<int, Mull>();
			m_HMullCache = new ZALDETIACacheGeneric<int, Mull>();

			m_bInSunRoomConfigurator = false;

			m_lBrands = new ZALDETIA.CommonLibrary.Brands.BrandList();
			m_iCurrentBrandID = 0;
			// Reports use the invariant culture until a caller assigns ReportsCulture.
			ReportsCulture = CultureInfo.InvariantCulture;

			m_bUseRaptorDB = false; // default is to not use RaptorDB.

			_NFRCValueLookupCache = new Dictionary<NFRCWindow, Dictionary<int, NFRCValue2>>();
			_NFRCGroupCache = new Dictionary<NFRCWindow, List<NFRCGroup2>>();
			m_oDimAttrBestFitCache = new Dictionary<string, string>();
			m_oDimAttrSingleCache = new Dictionary<string, string>();
			m_oDimAttrSingleIDCache = new Dictionary<string, Guid>();
		}

		#region IInternalDataAccess
		/// <summary>
		/// These explicit IInternalDataAccess members are reachable only through an interface
		/// reference, not through a RemoteDataAccess variable.
		/// </summary>
		clsQuotation IInternalDataAccess.Quote
		{
			get { return m_oQuote; }
		}

		Hashtable IInternalDataAccess.PropertyBag
		{
			get { return m_ahPropertyBag; }
		}

		/// <summary>
		/// This class always reports remote mode, and LocalDataProviderType below is always null.
		/// </summary>
		bool IInternalDataAccess.RemoteMode
		{
			get { return true; }
		}

		bool IInternalDataAccess.NoPkDLLs
		{
			get { return m_NoPkDLLs; }
		}

		DataProviderType? IInternalDataAccess.LocalDataProviderType
		{
			get { return null; }
		}

		bool IInternalDataAccess.EnableTranslator
		{
			get { return m_bEnableTranslator; }
		}

		Translator IInternalDataAccess.Translator
		{
			get { return m_oTranslator; }
		}

		FENMEROObjectCache IInternalDataAccess.Cache
		{
			get { return m_oCache; }
		}

		DataAccessCacheTimeToLiveSettings IInternalDataAccess.CacheSettings
		{
			get { return m_oCacheSettings; }
		}

		Guid IInternalDataAccess.ClientID
		{
			get { return m_gClientID; }
		}

		PKDataMethods IInternalDataAccess.PKDataMethod
		{
			get { return ePKDataMethod; }
		}

		string IInternalDataAccess.BusinessSegmentCode
		{
			get { return m_sBizSegmentCode; }
		}

		clsProductGroupsHelper IInternalDataAccess.ProductGroupHelper
		{
			get { return m_oProductGroupHelper; }
		}

		CentralizedProductFilterRuleSet IInternalDataAccess.CPFRs
		{
			get { return CentralizedProductFilterRules; }
		}

		PKDataCache IInternalDataAccess.PKDataCacheTyped
		{
			get { return m_oPKDataCache; }
		}

		MIREVELLibrary IInternalDataAccess.LibraryObject
		{
			get { return libraryobject; }
			set { libraryobject = value; }
		}

		DiscountInfoList IInternalDataAccess.AvailableDiscounts
		{
			get { return m_oAvailableDiscounts; }
		}

		PromotionList IInternalDataAccess.AvailablePromotions
		{
			get { return m_oAvailablePromotions; }
		}

		WarrantyList IInternalDataAccess.WarrantiesAvailable
		{
			get { return m_oWarrantiesAvailable; }
		}
		#endregion

		/// <summary>
		/// Always returns "Unknown", whatever BrandID is passed.
		/// </summary>
		[Obsolete("Avoid using brand display names from PK scripts since the brand display name and ID values can differ between environments. If needed, access the brand's display name through the Brands property on the ParadigmPlusAppConfig object instead.")]
		public string GetBrandDisplayName(int BrandID)
		{
			return "Unknown";
		}

		/// <summary>
		/// Always returns null, whatever BrandID is passed.
		/// </summary>
		[Obsolete("Avoid using brand details from PK scripts, since the brand ID and other property values can differ between environments. If needed, access the brand's display name through the Brands property on the ParadigmPlusAppConfig object instead.")]
		public ZALDETIA.CommonLibrary.Brands.Brand GetBrand(int BrandID)
		{
			return null;
		}

        /// <summary>
        /// ONLY USED BY ParadigmPlusDataCacheGenerator.  Unfortunately, I can't pass the PKDataCache otherwise I have a circular reference
        /// </summary>
		public object PKDataCache
		{
			// Write-only setter. The cast throws InvalidCastException if value is not a
			// PKDataCache; a null value passes the cast and clears the field.
			set
			{
                m_oPKDataCache = (PKDataCache)value;
			}
		}
		
		public bool CreatingPKCache { get;  set; }
        
		#region ConfiguratorWeb Specific Accessors
		public string ConfiguratorImagesRelativePath
		{
			get
			{
				return m_sConfiguratorImagesRelativePath;
			}
			set
			{
				m_sConfiguratorImagesRelativePath = value;
			}
		}

		/// <summary>
		/// Public entry point; it runs the full release path in Dispose(bool) with disposing set to
		/// true.
		/// </summary>
		public void Dispose()
		{
			Dispose(true);
		}

        /// <summary>
        /// Assigned from Initialize's StockUnitDA argument, and has no public setter.
        /// </summary>
        public ZALDETIA.StockUnitDataAccess.IStockUnitDataAccess StockUnitDataAccess
        {
            get;
            private set;
        }
        /// <summary>
        /// used to turn off all use of the pkdll  (e.g. when we want to use xml only)
        /// </summary>
        public bool NoPkDLLs
        {
            get
            {
                return this.m_NoPkDLLs;
            }
            set
            {
                this.m_NoPkDLLs = value;
            }
        }

        /// <summary>
        /// The second Obsolete argument is true, so any compiled use of this property is an error.
        /// The getter returns true.
        /// </summary>
        [Obsolete("Schema 3 is always used for a system using Calnovio.", true)]
		public bool UseFENMEROSchema
		{
			get
			{
				return true;
			}
		}

        /// <summary>
        /// display and storage of currency encoding
        /// </summary>
        public CultureInfo ReportsCulture
        {
            get;
            set;
        }
        
        /// <summary>
        /// applied promotions passed in on initialization
        /// </summary>
		public AppliedPromotionList AppliedPromotions
		{
			get
			{
				return m_oAppliedPromotions;
			}
		}
		#endregion

        /// <summary>
        /// Chooses the Initialize path. When true, no database connection is opened and the schema
        /// version and backend type come from the arguments.
        /// </summary>
        private bool IsClone { get; set; }

		public WebConfiguratorContext WebContext
		{
			get
			{
				return m_eWebContext;
			}
		}

		/// <summary>
		/// Runs entirely under m_sLocker. Steps that read the database depend on values stored
		/// earlier in this method, such as m_oCache, m_oCacheSettings and ePKDataMethod, so the
		/// assignment order matters.
		/// </summary>
		public void Initialize(string DataBaseLocation, clsPreferencesList preferences, string CenterPointDB, string SecurityXML, IASIClassFactory oClassFactory, User.clsUser UserObject, ClientInfo clientinfo, ParadigmPerformanceList paradigmPerformanceList, PKDataMethods PKDataMethod, ParadigmPlusAppConfig AppConfig, int PKVersion, Hashtable PropertyBag, DateTime EffectiveDate, DateTime MarkupDate, bool EnableTranslator, clsQuotation Quote, ZALDETIA.CommonLibrary.Brands.BrandList AvailableBrands, int CurrentBrandID, ManufacturerMeasurementTypes UserType, ManufacturerMeasurementTypes BackendType, string PKCustomSetupChargeName, ZALDETIA.StockUnitDataAccess.IStockUnitDataAccess StockUnitDA, DBSchemaVersions? SchemaVersion, DiscountInfoList discounts, PromotionList promotions, AppliedPromotionList appliedPromotions, WarrantyList warranties, DateTime productGroupDate, List<BrandDataAccessInitialization> referenceBrandSetupList, CentralizedProductFilterRuleSet centralizedProdFilterRules, WebConfiguratorContext webContext)
		{
			lock (m_sLocker)
			{
				// DatabasePath and sDataBaseLocation both receive DataBaseLocation; the translator
				// below is built from sDataBaseLocation.
				DatabasePath = DataBaseLocation;
				m_iCurrentBrandID = CurrentBrandID;
				m_lBrands = AvailableBrands;
				if (m_lBrands == null)
				{
					m_lBrands = new ZALDETIA.CommonLibrary.Brands.BrandList();
				}

				m_oBrandInitList = referenceBrandSetupList;
				m_oProductGroupHelper = new clsProductGroupsHelper(productGroupDate);
				CentralizedProductFilterRules = centralizedProdFilterRules;
				m_dtMarkupDate = MarkupDate;
				this.StockUnitDataAccess = StockUnitDA;
				m_oQuote = Quote;
				dtEffectiveDate = EffectiveDate;
				ppl = paradigmPerformanceList;
				m_oAppConfig = AppConfig;
				// The cache settings come from AppConfig. Together with the object cache built on
				// the next line, which is keyed by PKVersion and brand, they feed the cached
				// business segment lookup further down.
				m_oCacheSettings = new DataAccessCacheTimeToLiveSettings(m_oAppConfig);
				m_oCache = new FENMEROObjectCache(PKVersion, CurrentBrandID);
				m_eWebContext = webContext;
				m_iPKVersion = PKVersion;
				m_ahPropertyBag = PropertyBag;

				ePKDataMethod = PKDataMethod;
				if (ePKDataMethod == default(PKDataMethods))
				{
					ePKDataMethod = DeterminePKVersionAccess();
				}

				moClassFactory = oClassFactory;
				oClientInfo = clientinfo;
				m_oAvailableDiscounts = discounts;
				m_oAvailablePromotions = promotions;
				m_oAppliedPromotions = appliedPromotions;
				m_oWarrantiesAvailable = warranties;
				this.preferences = preferences;
				sSecurityXML = SecurityXML;
				sDataBaseLocation = DataBaseLocation;
				// When clientinfo is null, m_gClientID keeps its previous value, which is
				// Guid.Empty on a first call.
				if (oClientInfo != null)
				{
					m_gClientID = oClientInfo.ClientID;
				}

				m_sCenterPointDB = CenterPointDB;
				oUser = UserObject;
				m_eUserType = UserType;
				m_sPKCustomSetupChargeName = PKCustomSetupChargeName;
				// cnvList is rebuilt only when UserObject is non-null; otherwise it keeps its
				// earlier value.
				if (oUser != null)
				{
					cnvList = new ConfigNameValue(oUser.ConfiguratorSecurityXML);
				}

				m_iWSID = -1;

				// SchemaVersion.Value throws InvalidOperationException if a clone is initialized
				// without a schema version. A clone also skips the translator and dim-pricing
				// steps.
				if (IsClone)
				{
					//a clone takes its settings from the original
					m_eCurrentSchemaVersion = SchemaVersion.Value;
					m_eBackendType = BackendType;
				}
				else
				{
					// One connection serves the schema, measurement type and business segment
					// lookups, and is disposed before the translator loads.
					using (SqlConnection pplusConn = GetSQLConnection())
					{
						if (SchemaVersion.HasValue)
						{
							m_eCurrentSchemaVersion = SchemaVersion.Value;
						}
						else
						{
							// Read from the database only when the caller did not supply a schema
							// version.
							m_eCurrentSchemaVersion = GetDBSchema(pplusConn);
						}

						// From schema DatabaseBasedMeasurementType the backend measurement type comes from the
						// database. The passed BackendType is the fallback when that lookup
						// reports failure.
						if (m_eCurrentSchemaVersion >= DBSchemaVersions.DatabaseBasedMeasurementType)
						{
							if (!LoadMeasurementType(ref m_eBackendType, pplusConn))
							{
								m_eBackendType = BackendType;
							}
						}
						else
						{
							m_eBackendType = BackendType;
						}

						if (m_oQuote != null && m_oQuote.BusinessSegment > 0)
						{
							// The cached lookup is keyed by the segment number as a string, such
							// as "3". The lambda uses pplusConn, which is valid only inside this
							// using block.
							m_sBizSegmentCode = DataAccessStatic.RunCachedLookup<string>(m_oCache, m_oCacheSettings, DataAccessCacheTimeToLiveSettings.CacheTypes.BusinessSegmentCode, m_oQuote.BusinessSegment.ToString(), () =>
							{
								return GetBusinessSegmentCode(m_oQuote.BusinessSegment, pplusConn);
							});
						}
						else
						{
							// An empty string when there is no quote or its BusinessSegment is 0
							// or less.
							m_sBizSegmentCode = "";
						}
					}

					// The translator is enabled only when requested and the schema is at least
					// Translations. With an older schema, EnableTranslator is ignored.
					m_bEnableTranslator = EnableTranslator && m_eCurrentSchemaVersion >= DBSchemaVersions.Translations;
					if (m_bEnableTranslator)
					{
						// The translator loads with the ePKDataMethod and schema version resolved
						// earlier in this method.
						m_oTranslator = new Translator(sDataBaseLocation, true, m_sCenterPointDB);
						m_oTranslator.LoadAllTranslationData(ePKDataMethod, m_eCurrentSchemaVersion);
					}

					m_bNewDimPricingTable = DimPricingTotalWidthAndHeightColumnExists();
				}

				if (AppConfig != null)
				{
					m_bUseRaptorDB = AppConfig.UseRaptorDB;
				}

				// A new retry module is created on both the clone and non-clone paths.
				m_Retry = CreateRetryModule();
			}
		}

		public string UserSecurityXML
		{
			get
			{
				return sSecurityXML;
			}
		}

		public ConfigNameValue ConfigNameValues
		{
			get
			{
				return cnvList;
			}
		}

		public ParadigmPlusAppConfig ParadigmPlusAppConfig
		{
			get
			{
				return m_oAppConfig;
			}
		}

		public ParadigmPerformanceList ParadigmPerformanceList
		{
			get
			{
				return ppl;
			}
		}

		public int PKVersion
		{
			get
			{
				return m_iPKVersion;
			}
		}

		public DateTime EffectiveDate
		{
			get
			{
				return dtEffectiveDate;
			}
		}

		/// <summary>
		/// PricingDate and MarkupDate both return the MarkupDate argument given to Initialize.
		/// </summary>
		public DateTime PricingDate
		{
			get
			{
				return m_dtMarkupDate;
			}
		}

		public DateTime MarkupDate
		{
			get
			{
				return m_dtMarkupDate;
			}
		}

		private string DatabasePath
		{
			get
			{
				return m_sDatabasePath;
			}
			set
			{
				m_sDatabasePath = value;
			}
		}

		public ManufacturerMeasurementTypes UserMeasurementType
		{
			get
			{
				return m_eUserType;
			}
		}

		public ManufacturerMeasurementTypes BackendMeasurementType
		{
			get
			{
				return m_eBackendType;
			}
		}

		public string PKCustomSetupChargeName
		{
			get
			{
				return m_sPKCustomSetupChargeName;
			}
		}

		/// <summary>
		/// The setter passes the new value to libraryobject if one exists. A library object
		/// assigned later through IInternalDataAccess.LibraryObject does not get the value from
		/// this setter.
		/// </summary>
		public bool InSunRoomConfigurator
		{
			get
			{
				return m_bInSunRoomConfigurator;
			}
			set
			{
				m_bInSunRoomConfigurator = value;
				if (libraryobject != null)
				{
					libraryobject.InSunRoomConfigurator = value;
				}
			}
		}
	}
}
