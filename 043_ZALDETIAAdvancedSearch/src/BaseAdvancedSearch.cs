using System;
using System.Collections.Generic;
using System.Collections;
using System.Data;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;
using ZALDETIA.User;
using ZALDETIA.ApplicationObject;
using ZALDETIA.IDataAccess;
using ZALDETIA.RemoteDataAccess;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.AdvancedSearch;
using WeltaRia;
using WeltaRia.WebCommon;
using ZALDETIA.ApplicationConfiguration;

namespace ZALDETIA.AdvancedSearch
{
    /// <summary>
    /// Base Class encapsulating logic for using the advanced search
    /// </summary>
    public partial class BaseAdvancedSearch : ParadigmPlus.IAdvancedSearch
    {
        #region Fields protected
        /// <summary>
        /// The application object - we need this to determine some security methods etc.
        /// </summary>
        protected clsApplicationObject m_AppObject;
        /// <summary>
        /// The users guid
        /// </summary>
        private Guid m_gUserID;
        /// <summary>
        /// is this a manufacturer or a rep
        /// </summary>
        private bool m_bManufacturer;
        /// <summary>
        /// is the webservice available
        /// </summary>
        private bool m_bWebServiceEnable;
        private ConnectionType m_eConnection;
        /// <summary>
        /// The data access object
        /// </summary>
        protected IDataAccess.IDataAccess m_oDataAccess;

        /// <summary>
        /// we need to keep track of the order that we will put fields in the search window
        /// </summary>
        protected List<int> m_alSearchFieldOrder;
        /// <summary>
        /// we need to keep track of the order that we will put fields in the result window
        /// </summary>
        protected List<int> m_alResultFieldOrder;

        /// <summary>
        /// The fields on the search page
        /// </summary>
        private FieldCollection m_oSearch;
        /// <summary>
        /// The fields in the results grid
        /// </summary>
        private FieldCollection m_oResult;
        /// <summary>
        /// The actual search results
        /// </summary>
        private SearchResult m_oResults;
        /// <summary>
        /// A user list for extra fields 1
        /// </summary>
        private UserDataMgtList m_alUsers;

        /// <summary>
        /// A client list for extra field 2
        /// </summary>
        private ZALDETIA.CommonLibrary.NameValue.NameGUIDList m_alClients;
        /// <summary>
        /// A list of clients that the search should have
        /// </summary>
        private List<Guid> m_lstSearchClients;
        /// <summary>
        /// Servers that the users data might be on
        /// </summary>
        private ArrayList m_alServers;
        /// <summary>
        /// The web service for quote search
        /// </summary>
        private string m_sQuoteService;
        private string m_sSQLConnectionString;
        private bool m_bolLoadUsersForQuoteSearch;
        private bool m_bolLoadClientsForQuoteSearch;
        /// <summary>
        /// are they searching the archive
        /// </summary>
        protected bool m_bSearchArchive;
        #endregion

        #region Fields
        /// <summary>
        /// The application configuration
        /// </summary>
        protected ZALDETIA.ApplicationConfiguration.clsApplicationConfiguration m_oAppConfig;
        /// <summary>
        /// the display name of the contact
        /// </summary>
        private string m_sContactDisplayName;
        /// <summary>
        /// the display name of the client
        /// </summary>
        private string m_sClientDisplayName;
        /// <summary>
        /// the users' security
        /// </summary>
        private string m_sUserSecurity;
        /// <summary>
        /// The remote data access (if any) we will need to get the users security
        /// </summary>
        private IRemoteDataAccess m_oRemoteDataAccess;
        /// <summary>
        /// the user is a two step user (and therefore an EPQ user)
        /// </summary>
        private bool m_bIsTwoStepUser;
        #endregion

        #region Constructors
        /// <summary>
        /// Constructor
        /// </summary>        
        public BaseAdvancedSearch(Guid userID, IDataAccess.IDataAccess dataAccess) :
            this(userID, true, false, dataAccess, null)
        {}

        /// <summary>
        /// Constructor taking an application configuration instead of an application object
        /// </summary>
        /// <param name="userID"></param>
        /// <param name="dataAccess"></param>
        /// <param name="AppConfig"></param>
        public BaseAdvancedSearch(Guid userID, IDataAccess.IDataAccess dataAccess, clsApplicationConfiguration AppConfig)
        {
            m_oAppConfig = AppConfig;
            BaseInit(userID, true, false, dataAccess, null);
        }

        /// <summary>
        /// Overloaded constructor
        /// </summary>
        public BaseAdvancedSearch(Guid userID, bool isManufacturer, bool isWebSeviceEnable, IDataAccess.IDataAccess dataAccess, clsApplicationObject AppObject)
        {
            BaseInit(userID, isManufacturer, isWebSeviceEnable, dataAccess, AppObject);
        }

        private void BaseInit(Guid userID, bool isManufacturer, bool isWebSeviceEnable, IDataAccess.IDataAccess dataAccess, clsApplicationObject AppObject)
        {
            // m_oAppConfig is set here only when an application object is given. The constructor
            // that takes a configuration sets it before calling BaseInit, and a null AppObject
            // leaves that value in place.
            if (AppObject != null)
            {
                m_AppObject = AppObject;
                m_oAppConfig = AppObject.AppConfig; // this way the configuration is available to the search
            }

            // this class can be used from different places, some of which have no application object
            if (AppObject != null)
            {
                m_oRemoteDataAccess = AppObject.RemoteDataAccess;
                m_sUserSecurity = AppObject.User.SecurityXML;
            }
            else
            {
                // With no application object, the security comes from the data access object, so
                // dataAccess must not be null on this path. m_oRemoteDataAccess stays null here.
                m_sUserSecurity = dataAccess.GetUserSecurity();
            }
            // A user counts as two step if the security holds either the "TwoStepUser" or the
            // "TwoStep" key. Both checks run against m_sUserSecurity, so it must be set before
            // this line on both constructor paths.
            m_bIsTwoStepUser = UserSecurityParser.ValidateSecurity(m_sUserSecurity, "TwoStepUser") || UserSecurityParser.ValidateSecurity(m_sUserSecurity, "TwoStep");
            m_gUserID = userID;
            m_oDataAccess = dataAccess;
            m_bManufacturer = isManufacturer;
            m_alSearchFieldOrder = new List<int>();
            m_alResultFieldOrder = new List<int>();
            // Result field order always starts with 0, so index 0 is reserved for the radio
            // column. The configured ResultFieldOrder is appended after it, so a configured order
            // of [3, 5] becomes [0, 3, 5].
            m_alResultFieldOrder.Add(0); // the radio field needs to be in the first position
            // SalesReps starts as an empty list. It is replaced only when a configuration is
            // present and LoadSalesRepsForQuoteSearch is set, so callers never see null here.
            SalesReps = new NameGUIDList(); // this is our list of extra fields 1
            if (m_oAppConfig != null)
            {
                if (m_oAppConfig.SQLServerConnectionString != null)
                {
                    m_sSQLConnectionString = m_oAppConfig.SQLServerConnectionString;
                }
                if (isManufacturer)
                {
                    m_bolLoadClientsForQuoteSearch = m_oAppConfig.LoadClientsForQuoteSearch;
                    m_bolLoadUsersForQuoteSearch = m_oAppConfig.LoadUsersForQuoteSearch;
                }
                else
                {
                    // The non-manufacturer branch reads AppObject.User, so it needs a non-null
                    // AppObject. The constructor that takes only a configuration passes
                    // isManufacturer as true, so it never reaches this branch.
                    m_bolLoadClientsForQuoteSearch = !AppObject.User.ValidateSecurity("SkipClientLoadingForExternalQuoteSearch");
                    m_bolLoadUsersForQuoteSearch = !AppObject.User.ValidateSecurity("SkipUserLoadingForExternalQuoteSearch");
                }

                // these are how we add the client and sales rep in the search page which means we need to know the appropriate display names
                m_sContactDisplayName = m_oAppConfig.SystemNameContactSingular;
                // A missing or empty configured name falls back to the resource text. The name is
                // then wrapped in the DisplayName format string.
                if (m_sContactDisplayName == null || m_sContactDisplayName.Length == 0)
                {
                    m_sContactDisplayName = BaseAdvancedSearchResources.Strings.Contact;
                }
                m_sContactDisplayName = string.Format(BaseAdvancedSearchResources.Strings.DisplayName, m_sContactDisplayName);

                m_sClientDisplayName = m_oAppConfig.SystemNameClientSingular;
                if (m_sClientDisplayName == null || m_sClientDisplayName.Length == 0)
                {
                    m_sClientDisplayName = BaseAdvancedSearchResources.Strings.Client;
                }
                m_sClientDisplayName = string.Format(BaseAdvancedSearchResources.Strings.DisplayName, m_sClientDisplayName);

                // These orders decide field placement in the search and result windows. Without a
                // configuration, the search order stays empty and the result order holds only the
                // radio slot 0.
                m_alSearchFieldOrder.AddRange(m_oAppConfig.SearchFieldOrder); // this is the array that EPQ built when loading a users options
                m_alResultFieldOrder.AddRange(m_oAppConfig.ResultFieldOrder); // this is the array that EPQ built when loading a users options
                if (m_oAppConfig.LoadSalesRepsForQuoteSearch)
                {
                    // This runs during construction, before m_oSearch, m_oResult and the user and
                    // client lists further down are created. GetAssociatedSalesReps therefore runs
                    // before those objects exist.
                    SalesReps = GetAssociatedSalesReps();
                }
            }
            else
            {
                // Without a configuration, both users and clients are loaded by default.
                m_bolLoadClientsForQuoteSearch = true;
                m_bolLoadUsersForQuoteSearch = true;
            }

            if (m_AppObject != null)
            {
                // The web service is used only if the caller allows it and the application object
                // reports the network as available. Without an application object, the caller's
                // flag is taken as given.
                m_bWebServiceEnable = isWebSeviceEnable && m_AppObject.NetworkIsAvailable;
            }
            else
            {
                m_bWebServiceEnable = isWebSeviceEnable;
            }

            // Manufacturers start on SQL Server and everyone else starts on the local Access
            // database. UseWebService can change this later.
            if (m_bManufacturer)
            {
                m_eConnection = ConnectionType.SQLServer;
            }
            else
            {
                m_eConnection = ConnectionType.Access;
            }

            // create our objects
            m_oSearch = new FieldCollection(m_alSearchFieldOrder);
            m_oResult = new FieldCollection(m_alResultFieldOrder);
            m_oResults = new SearchResult();
            m_alUsers = new UserDataMgtList();
            m_alClients = new NameGUIDList();
            m_lstSearchClients = new List<Guid>();
        }
        #endregion

        #region Properties Public
        /// <summary>
        /// SearchContext is a plain settable property that BaseInit never assigns.
        /// </summary>
        public virtual QuoteSearchContext SearchContext { get; set; }

        public virtual string SQLConnectionString { get { return m_sSQLConnectionString; } }

        /// <summary>
        /// The second set of users
        /// </summary>
        public NameGUIDList ExtraField3 { get { return new NameGUIDList(); } }

        /// <summary>
        /// Return the connection type we are using
        /// </summary>
        public virtual ConnectionType ConnectionType { get { return m_eConnection; } }

        /// <summary>
        /// Search the archive flag
        /// </summary>
        public bool SearchArchive
        {
            set
            {
                m_bSearchArchive = value;
            }
            get
            {
                return m_bSearchArchive;
            }
        }

        /// <summary>
        /// max number of results user wants to see
        /// </summary>
        public int MaxResults { get; set; }

        /// <summary>
        /// User IDs and User Names for the second user list.
        /// </summary>
        public ZALDETIA.CommonLibrary.NameValue.NameGUIDList SalesReps { get; private set; }


        #endregion
        #region Tablet
        /// <summary>
        /// This method actually initializes the fields with default values.
        /// </summary>
        private void InitializeTouchQuoteSearchFields()
        {
            m_oSearch.Add(new ZALDETIA.CommonLibrary.AdvancedSearch.Field(
                BaseAdvancedSearchResources.Strings.TQProject, //Field Caption
                "TabletQuoteType", // FieldName
                "Quotes", //Table Name
                string.Empty,
                true,
                true,
                ZALDETIA.CommonLibrary.AdvancedSearch.FieldType.EditText, // FieldType
                string.Empty,
                ZALDETIA.CommonLibrary.AdvancedSearch.ResultFieldType.Radio,
                true)
                );

            m_oSearch.Add(new ZALDETIA.CommonLibrary.AdvancedSearch.Field(
                BaseAdvancedSearchResources.Strings.ProjectName,
                "ProjectName",
                "Quotes",
                string.Empty,
                true,
                true,
                ZALDETIA.CommonLibrary.AdvancedSearch.FieldType.EditText,
                string.Empty,
                ZALDETIA.CommonLibrary.AdvancedSearch.ResultFieldType.Visible,
                true)
                );

            m_oSearch.Add(new ZALDETIA.CommonLibrary.AdvancedSearch.Field(
                BaseAdvancedSearchResources.Strings.ProductCategory,
                "ProductCategory",
                "WBCProductCategoryToQuote",
                string.Empty,
                true,
                true,
                ZALDETIA.CommonLibrary.AdvancedSearch.FieldType.Combobox,
                string.Empty,
                ZALDETIA.CommonLibrary.AdvancedSearch.ResultFieldType.Visible,
                true)
               );

            m_oSearch.Add(new ZALDETIA.CommonLibrary.AdvancedSearch.Field(
                BaseAdvancedSearchResources.Strings.ConsultantName,
                "TeamMember",
                "Quotes",
                string.Empty,
                true,
                true,
                ZALDETIA.CommonLibrary.AdvancedSearch.FieldType.EditText,
                string.Empty,
                ZALDETIA.CommonLibrary.AdvancedSearch.ResultFieldType.Visible,
                true)
                );

            m_oSearch.Add(new ZALDETIA.CommonLibrary.AdvancedSearch.Field(
                BaseAdvancedSearchResources.Strings.SiteMeasurementDate,
                "SiteMeasurementDate",
                "Quotes",
                string.Empty,
                true,
                true,
                ZALDETIA.CommonLibrary.AdvancedSearch.FieldType.DateTimeRange,
                string.Empty,
                ZALDETIA.CommonLibrary.AdvancedSearch.ResultFieldType.Visible,
                true)
                );

            m_oSearch.Add(new ZALDETIA.CommonLibrary.AdvancedSearch.Field(
                BaseAdvancedSearchResources.Strings.FollowupDate,
                "FollowupDate",
                "Quotes",
                string.Empty,
                true,
                true,
                ZALDETIA.CommonLibrary.AdvancedSearch.FieldType.DateTimeRange,
                string.Empty,
                ZALDETIA.CommonLibrary.AdvancedSearch.ResultFieldType.Visible,
                true)
                );

            m_oSearch.Add(new ZALDETIA.CommonLibrary.AdvancedSearch.Field(
                BaseAdvancedSearchResources.Strings.YearBuilt,
                "YearBuilt",
                "Quotes",
                string.Empty,
                true,
                true,
                ZALDETIA.CommonLibrary.AdvancedSearch.FieldType.DateTimeRange,
                string.Empty,
                ZALDETIA.CommonLibrary.AdvancedSearch.ResultFieldType.Visible,
                true)
                );

            m_oSearch.Add(new ZALDETIA.CommonLibrary.AdvancedSearch.Field(
                BaseAdvancedSearchResources.Strings.IntegrationSpecialConsiderations,
                "IntegrationSpecialConsiderations",
                "Quotes",
                string.Empty,
                true,
                true,
                ZALDETIA.CommonLibrary.AdvancedSearch.FieldType.EditText,
                string.Empty,
                ZALDETIA.CommonLibrary.AdvancedSearch.ResultFieldType.Visible,
                true)
                );

            m_oSearch.Add(new ZALDETIA.CommonLibrary.AdvancedSearch.Field(
                BaseAdvancedSearchResources.Strings.IntegrationNotes,
                "IntegrationNotes",
                "Quotes",
                string.Empty,
                true,
                true,
                ZALDETIA.CommonLibrary.AdvancedSearch.FieldType.EditText,
                string.Empty,
                ZALDETIA.CommonLibrary.AdvancedSearch.ResultFieldType.Visible,
                true)
                );

            m_oSearch.Add(new ZALDETIA.CommonLibrary.AdvancedSearch.Field(
                BaseAdvancedSearchResources.Strings.CRMLeadNumber,
                "IntegrationID",
                "Quotes",
                string.Empty,
                true,
                true,
                ZALDETIA.CommonLibrary.AdvancedSearch.FieldType.EditText,
                string.Empty,
                ZALDETIA.CommonLibrary.AdvancedSearch.ResultFieldType.Visible,
                true)
                );

            //this one is more of a custom field as it belongs to a different table
            ZALDETIA.CommonLibrary.AdvancedSearch.Field fld = new ZALDETIA.CommonLibrary.AdvancedSearch.Field(
                BaseAdvancedSearchResources.Strings.JobName,
                "JobName",
                "CustomerProjectInformation",
                string.Empty,
                true,
                true,
                ZALDETIA.CommonLibrary.AdvancedSearch.FieldType.EditText,
                string.Empty,
                ZALDETIA.CommonLibrary.AdvancedSearch.ResultFieldType.Visible,
                true);
            // Fields from CustomerProjectInformation are placed on the JobInformation filter tab.
            // Fields from the Quotes table keep their default tab.
            fld.FilterTab = QuoteSearchFilterTabs.JobInformation;
            m_oSearch.Add(fld);

            //this one is more of a custom field as it belongs to a different table
            fld = new ZALDETIA.CommonLibrary.AdvancedSearch.Field(
                BaseAdvancedSearchResources.Strings.JobName2,
                "JobName2",
                "CustomerProjectInformation",
                string.Empty,
                true,
                true,
                ZALDETIA.CommonLibrary.AdvancedSearch.FieldType.EditText,
                string.Empty,
                ZALDETIA.CommonLibrary.AdvancedSearch.ResultFieldType.Visible,
                true);
            fld.FilterTab = QuoteSearchFilterTabs.JobInformation;
            m_oSearch.Add(fld);

            //this one is more of a custom field as it belongs to a different table
            fld = new ZALDETIA.CommonLibrary.AdvancedSearch.Field(
                BaseAdvancedSearchResources.Strings.JobAddress,
                "JobAddress",
                "CustomerProjectInformation",
                string.Empty,
                true,
                true,
                ZALDETIA.CommonLibrary.AdvancedSearch.FieldType.EditText,
                string.Empty,
                ZALDETIA.CommonLibrary.AdvancedSearch.ResultFieldType.Visible,
                true);
            fld.FilterTab = QuoteSearchFilterTabs.JobInformation;
            m_oSearch.Add(fld);

            //this one is more of a custom field as it belongs to a different table
            fld = new ZALDETIA.CommonLibrary.AdvancedSearch.Field(
                BaseAdvancedSearchResources.Strings.JobAddress2,
                "JobAddress2",
                "CustomerProjectInformation",
                string.Empty,
                true,
                true,
                ZALDETIA.CommonLibrary.AdvancedSearch.FieldType.EditText,
                string.Empty,
                ZALDETIA.CommonLibrary.AdvancedSearch.ResultFieldType.Visible,
                true);
            fld.FilterTab = QuoteSearchFilterTabs.JobInformation;
            m_oSearch.Add(fld);

            //this one is more of a custom field as it belongs to a different table
            fld = new ZALDETIA.CommonLibrary.AdvancedSearch.Field(
                BaseAdvancedSearchResources.Strings.JobCity,
                "JobCity",
                "CustomerProjectInformation",
                string.Empty,
                true,
                true,
                ZALDETIA.CommonLibrary.AdvancedSearch.FieldType.EditText,
                string.Empty,
                ZALDETIA.CommonLibrary.AdvancedSearch.ResultFieldType.Visible,
                true);
            fld.FilterTab = QuoteSearchFilterTabs.JobInformation;
            m_oSearch.Add(fld);

            //this one is more of a custom field as it belongs to a different table
            fld = new ZALDETIA.CommonLibrary.AdvancedSearch.Field(
                BaseAdvancedSearchResources.Strings.JobState,
                "JobState",
                "CustomerProjectInformation",
                string.Empty,
                true,
                true,
                ZALDETIA.CommonLibrary.AdvancedSearch.FieldType.EditText,
                string.Empty,
                ZALDETIA.CommonLibrary.AdvancedSearch.ResultFieldType.Visible,
                true);
            fld.FilterTab = QuoteSearchFilterTabs.JobInformation;
            m_oSearch.Add(fld);

            //this one is more of a custom field as it belongs to a different table
            fld = new ZALDETIA.CommonLibrary.AdvancedSearch.Field(
                BaseAdvancedSearchResources.Strings.JobZip,
                "JobZip",
                "CustomerProjectInformation",
                string.Empty,
                true,
                true,
                ZALDETIA.CommonLibrary.AdvancedSearch.FieldType.EditText,
                string.Empty,
                ZALDETIA.CommonLibrary.AdvancedSearch.ResultFieldType.Visible,
                true);
            fld.FilterTab = QuoteSearchFilterTabs.JobInformation;
            m_oSearch.Add(fld);

            //this one is more of a custom field as it belongs to a different table
            fld = new ZALDETIA.CommonLibrary.AdvancedSearch.Field(
                BaseAdvancedSearchResources.Strings.JobPhone,
                "JobPhone",
                "CustomerProjectInformation",
                string.Empty,
                true,
                true,
                ZALDETIA.CommonLibrary.AdvancedSearch.FieldType.EditText,
                string.Empty,
                ZALDETIA.CommonLibrary.AdvancedSearch.ResultFieldType.Visible,
                true);
            fld.FilterTab = QuoteSearchFilterTabs.JobInformation;
            m_oSearch.Add(fld);

            //this one is more of a custom field as it belongs to a different table
            fld = new ZALDETIA.CommonLibrary.AdvancedSearch.Field(
                BaseAdvancedSearchResources.Strings.JobBusinessPhone,
                "JobBusinessPhone",
                "CustomerProjectInformation",
                string.Empty,
                true,
                true,
                ZALDETIA.CommonLibrary.AdvancedSearch.FieldType.EditText,
                string.Empty,
                ZALDETIA.CommonLibrary.AdvancedSearch.ResultFieldType.Visible,
                true);
            fld.FilterTab = QuoteSearchFilterTabs.JobInformation;
            m_oSearch.Add(fld);

            //this one is more of a custom field as it belongs to a different table
            fld = new ZALDETIA.CommonLibrary.AdvancedSearch.Field(
                BaseAdvancedSearchResources.Strings.JobBusinessPhone2,
                "JobBusinessPhone2",
                "CustomerProjectInformation",
                string.Empty,
                true,
                true,
                ZALDETIA.CommonLibrary.AdvancedSearch.FieldType.EditText,
                string.Empty,
                ZALDETIA.CommonLibrary.AdvancedSearch.ResultFieldType.Visible,
                true);
            fld.FilterTab = QuoteSearchFilterTabs.JobInformation;
            m_oSearch.Add(fld);

            //this one is more of a custom field as it belongs to a different table
            fld = new ZALDETIA.CommonLibrary.AdvancedSearch.Field(
                BaseAdvancedSearchResources.Strings.JobMobilePhone,
                "JobMobilePhone",
                "CustomerProjectInformation",
                string.Empty,
                true,
                true,
                ZALDETIA.CommonLibrary.AdvancedSearch.FieldType.EditText,
                string.Empty,
                ZALDETIA.CommonLibrary.AdvancedSearch.ResultFieldType.Visible,
                true);
            fld.FilterTab = QuoteSearchFilterTabs.JobInformation;
            m_oSearch.Add(fld);

            //this one is more of a custom field as it belongs to a different table
            fld = new ZALDETIA.CommonLibrary.AdvancedSearch.Field(
                BaseAdvancedSearchResources.Strings.JobMobilePhone2,
                "JobMobilePhone2",
                "CustomerProjectInformation",
                string.Empty,
                true,
                true,
                ZALDETIA.CommonLibrary.AdvancedSearch.FieldType.EditText,
                string.Empty,
                ZALDETIA.CommonLibrary.AdvancedSearch.ResultFieldType.Visible,
                true);
            fld.FilterTab = QuoteSearchFilterTabs.JobInformation;
            m_oSearch.Add(fld);

            //this one is more of a custom field as it belongs to a different table
            fld = new ZALDETIA.CommonLibrary.AdvancedSearch.Field(
                BaseAdvancedSearchResources.Strings.JobFax,
                "JobFax",
                "CustomerProjectInformation",
                string.Empty,
                true,
                true,
                ZALDETIA.CommonLibrary.AdvancedSearch.FieldType.EditText,
                string.Empty,
                ZALDETIA.CommonLibrary.AdvancedSearch.ResultFieldType.Radio,
                true);
            fld.FilterTab = QuoteSearchFilterTabs.JobInformation;
            m_oSearch.Add(fld);

            //this one is more of a custom field as it belongs to a different table
            fld = new ZALDETIA.CommonLibrary.AdvancedSearch.Field(
                BaseAdvancedSearchResources.Strings.JobEmail,
                "JobEmail",
                "CustomerProjectInformation",
                string.Empty,
                true,
                true,
                ZALDETIA.CommonLibrary.AdvancedSearch.FieldType.EditText,
                string.Empty,
                ZALDETIA.CommonLibrary.AdvancedSearch.ResultFieldType.Visible,
                true);
            fld.FilterTab = QuoteSearchFilterTabs.JobInformation;
            m_oSearch.Add(fld);
        }
        #endregion
        #region Public Methods
        /// <summary>
        /// Initialize - get all the custom fields
        /// </summary>
        public virtual void Initialize()
        {
            // The result object is set up before the search object. After both are ready, users
            // and clients are loaded only if the load flags set in BaseInit allow it.
            InitializeResultObject();
            InitializeSearchObject();
            if (m_bolLoadUsersForQuoteSearch)
            {
                GetAssociatedUsers();
            }
            if (m_bolLoadClientsForQuoteSearch)
            {
                GetAssociatedClients();
            }
        }
        /// <summary>
        /// Tablet quotes use a fixed list of search fields instead of the configured search object.
        /// The result object and the users and clients are still loaded the same way as in
        /// Initialize.
        /// </summary>
        public virtual void InitializeTouchQuote()
        {
            //  Since this is not coming from user metadata it will always be a fixed list
            InitializeTouchQuoteSearchFields();

            InitializeResultObject();
            if (m_bolLoadUsersForQuoteSearch)
            {
                GetAssociatedUsers();
            }
            if (m_bolLoadClientsForQuoteSearch)
            {
                GetAssociatedClients();
            }
        }

        /// <summary>
        /// Initialize the objects we need for the web service
        /// </summary>
        /// <param name="alServers"></param>
        /// <param name="quoteService"></param>
        public virtual void InitializeWebService(System.Collections.ArrayList alServers, string quoteService)
        {
            // The servers and the quote service address are only stored here. Call this before a
            // web service search.
            m_alServers = alServers;
            m_sQuoteService = quoteService;
        }

        /// <summary>
        /// Do the search
        /// </summary>
        /// <returns></returns>
        public virtual SearchResult DoSearch()
        {
            // The result set is taken from whichever backend m_eConnection currently names. This
            // is set in BaseInit and may later be changed through UseWebService.
            switch (m_eConnection)
            {
                case ConnectionType.Access:
                    m_oResults = DoAccessSearch();
                    break;
                case ConnectionType.SQLServer:
                    m_oResults = DoSQLServerSearch();
                    break;
                case ConnectionType.SQLWebService:
                    m_oResults = DoSQLWebServiceSearch();
                    break;
            }
            // sort the fields according to the first sort
            m_oResults.SortFields(m_alResultFieldOrder);

            return m_oResults;
        }

        /// <summary>
        /// Clear the search object
        /// </summary>
        public virtual void ClearSearchObject()
        {
            // Clearing empties the search fields' values and removes the last results. The field order
            // lists are left unchanged.
            m_oSearch.Clear();
            m_oResults.Clear();
        }

        /// <summary>
        /// Hide the search field (If it is shown)
        /// </summary>
        public virtual void HideSearchField()
        {
            ShowSearchField();
        }

        /// <summary>
        /// Walk through the search fields
        /// </summary>
        public virtual void ShowSearchField()
        {
            for (int i = 0; i < m_oSearch.FieldsList.Count; i++)
            {
                Field f = m_oSearch.FieldsList[i];
            }

        }

        /// <summary>
        /// Are we using the webservice
        /// </summary>
        public virtual bool UseWebService
        {
            get
            {
                if (m_eConnection == ConnectionType.SQLWebService)
                {
                    return true;
                }

                return false;
            }
            set
            {
                // Only a non-manufacturer can switch to the web service. Setting false, or setting
                // true as a manufacturer, selects Access, even when the manufacturer started on
                // SQL Server.
                if (value == true && m_bManufacturer == false)
                {
                    m_eConnection = ConnectionType.SQLWebService;
				}
                else
                {
                    m_eConnection = ConnectionType.Access;
                }
            }
        }

        /// <summary>
        /// Do the search against SQL Server
        /// </summary>
        /// <returns></returns>
        public virtual SearchResult DoSQLServerSearch()
        {
            SqlSearchParameters param = BuildSqlQuery();
            // The TOP clause is added to the same parameter object after the query is built.
            BuildTopClause(param);
            // This cast requires m_oDataAccess to be an ARemoteDataAccessSQL. With any other
            // implementation it throws InvalidCastException.
            QuoteSearchResultList List = ((ARemoteDataAccessSQL)m_oDataAccess).SearchForQuote(param);

            return ComputeResult(List);
        }
        #endregion
    }
}
