// The properties of LocalDataAccess that its interfaces and other pieces use and no file declared: the same plain
// accessors as RemoteDataAccess's, over the local store's fields (LocalDataProviderType gives the local provider).
using System;
using System.Collections;
using System.Globalization;
using WeltaRia;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Preferences;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.ProductGroups;
using ZALDETIA.CommonLibrary.CentralizedProductFiltering;
using ZALDETIA.User;
using WeltaRia.Data.Cache;

namespace WeltaRia.Data
{
    public partial class LocalDataAccess
    {
        /// <summary>
        /// The backing field is a nullable bool, and null means the value has not been looked up
        /// yet. Once the lookup has run, a false result is cached just like a true one and is not
        /// looked up again.
        /// </summary>
        public bool IsNomenclatureBrand
        {
            get
            {
                // Looked up once and cached; changing CurrentBrandID afterwards does not refresh
                // this value.
                if (m_bIsNomenclatureBrand == null)
                {
                    m_bIsNomenclatureBrand = DataAccessStatic.IsNomenclatureBrand(ParadigmPlusAppConfig, CurrentBrandID);
                }
                return m_bIsNomenclatureBrand.Value;
            }
        }

        /// <summary>
        /// GetRoomStandardObject copies debugmode into each room it builds. Changing this later
        /// does not affect rooms that were already built.
        /// </summary>
        public bool DebugMode
        {
            get { return debugmode; }
            set { debugmode = value; }
        }

        /// <summary>
        /// The getter and setter both hold m_oLocker, the lock GetRoom and the SG part-list loaders
        /// also take. A path change from another thread waits until a running load releases it.
        /// </summary>
        public string OperatingPath
        {
            get
            {
                lock (m_oLocker)
                {
                    return sAppPath;
                }
            }
            set
            {
                lock (m_oLocker)
                {
                    sAppPath = value;
                }
            }
        }

        /// <summary>
        /// sBasePath is also the path DeterminePKVersionAccess hands to
        /// DataAccessStatic.DeterminePKVersionAccess. Setting this property therefore changes what
        /// that method inspects.
        /// </summary>
        public string WorkingPath
        {
            get
            {
                lock (m_oLocker)
                {
                    return sBasePath;
                }
            }
            set
            {
                lock (m_oLocker)
                {
                    sBasePath = value;
                }
            }
        }

        /// <summary>
        /// m_sAppPath is a separate field from the sAppPath behind OperatingPath. Unlike
        /// OperatingPath, this accessor takes no lock.
        /// </summary>
        public string AppPath
        {
            get
            {
                return m_sAppPath;
            }
            set
            {
                m_sAppPath = value;
            }
        }

        public string AppMDBPath
        {
            get
            {
                return m_sAppMDBPath;
            }
            set
            {
                m_sAppMDBPath = value;
            }
        }

        public string ConfiguratorPath
        {
            get
            {
                return m_sConfiguratorPath;
            }
            set
            {
                m_sConfiguratorPath = value;
            }
        }

        public string AppImagesPath
        {
            get
            {
                return m_sAppImagesPath;
            }
            set
            {
                m_sAppImagesPath = value;
            }
        }

        public string ConfiguratorImagesPath
        {
            get
            {
                return m_sConfiguratorImagesPath;
            }
            set
            {
                m_sConfiguratorImagesPath = value;
            }
        }

        public string PKPath
        {
            get
            {
                return m_sPKPath;
            }
            set
            {
                m_sPKPath = value;
            }
        }

        public string PKMDBPath
        {
            get
            {
                return m_sPKMDBPath;
            }
            set
            {
                m_sPKMDBPath = value;
            }
        }

        /// <summary>
        /// This is read-only here and returns sDataBaseLocation as stored.
        /// </summary>
        public string ConnectionString
        {
            get
            {
                return sDataBaseLocation;
            }
        }

        public clsUser UserObject
        {
            get
            {
                return oUser;
            }
        }

		public ClientInfo SourceClient
		{
			get
			{
				return oClientInfo;
			}
		}

		/// <summary>
		/// This and the members below that are prefixed with IInternalDataAccess are explicit
		/// interface implementations. They can only be reached through an IInternalDataAccess
		/// reference, and each one returns its field directly. m_oQuote is also the field
		/// GetRoomStandardObject assigns to each room's Quote.
		/// </summary>
		clsQuotation IInternalDataAccess.Quote
		{
			get { return m_oQuote; }
		}

		/// <summary>
		/// GetRoomStandardObject gives every new room this same field as its PropertyBag.
		/// </summary>
		Hashtable IInternalDataAccess.PropertyBag
		{
			get { return m_ahPropertyBag; }
		}

		bool IInternalDataAccess.NoPkDLLs
		{
			get { return m_NoPkDLLs; }
		}

		/// <summary>
		/// m_ProviderType is the provider the room-question and SG part-list queries pass to
		/// DBFactory.GetCommand. The saved-result dimension loaders ignore it and always use OleDb.
		/// </summary>
		DataProviderType? IInternalDataAccess.LocalDataProviderType
		{
			get { return m_ProviderType; }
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

		/// <summary>
		/// The setter only replaces libraryobject. It does not push the current
		/// InSunRoomConfigurator flag onto the new object; only that property's own setter does.
		/// </summary>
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
        /// The setter is private, so only LocalDataAccess code can assign this. Outside code can
        /// only read it.
        /// </summary>
        public ZALDETIA.StockUnitDataAccess.IStockUnitDataAccess StockUnitDataAccess
        {
            get;
            private set;
        }

        /// <summary>
        /// This auto-property stays null until a caller sets it.
        /// </summary>
        public CultureInfo ReportsCulture
        {
            get;
            set;
        }

		public AppliedPromotionList AppliedPromotions
		{
			get
			{
				return m_oAppliedPromotions;
			}
		}

		public WebConfiguratorContext WebContext
		{
			get
			{
				return m_eWebContext;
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

		/// <summary>
		/// This returns m_oAppConfig, the object GetRoomStandardObject gives each room and the
		/// trace helpers receive. IsNomenclatureBrand reads it through this property.
		/// </summary>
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
		/// PricingDate and MarkupDate both return m_dtMarkupDate, so the two always report the same
		/// value. GetRoomStandardObject copies MarkupDate into each room.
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

		/// <summary>
		/// The user measurement type comes from m_eUserType. BackendMeasurementType below reads a
		/// separate field, m_eBackendType, so the two can differ.
		/// </summary>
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
		/// The getter returns the local field, not the library object's flag. If a library object
		/// is attached through LibraryObject afterwards, the two can disagree.
		/// </summary>
		public bool InSunRoomConfigurator
		{
			get
			{
				return m_bInSunRoomConfigurator;
			}
			set
			{
				// The flag is pushed to the library object only if one already exists. A library
				// object attached later does not receive it from here.
				m_bInSunRoomConfigurator = value;
				if (libraryobject != null)
				{
					libraryobject.InSunRoomConfigurator = value;
				}
			}
		}
    }
}
