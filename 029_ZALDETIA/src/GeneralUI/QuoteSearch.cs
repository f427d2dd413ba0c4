/*
 * Runs a quote search inside a host form. Initialize picks an IAdvancedSearch engine, builds the
 * three property-control editors from the engine's search fields and the result columns from its
 * result fields. Each edit in an editor is matched back to its field by a shared Guid, and
 * UpdateOneFieldAnswer turns the picked display text into the value the search needs.
 * PerformSearch checks whether any criteria are set, then DoSearch runs a live search, an archive
 * search or both, and DisplayResult fills listView1, tagging each row with a QuoteArchiveBase.
 * butOpen_Click collects the tags of the selected rows into QuoteGuids and raises QuotesOpened.
 * Initialize must run before other members, and the SearchContext, AllowSelectingNoQuote and
 * PerformSearchAtLoad setters must be set before it because Initialize reads them.
 */
using System;
using System.Collections.Generic;
using System.Collections;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Reflection;
using System.Xml;
using System.Windows.Forms;

using ZALDETIA;
using ZALDETIA.ApplicationPrefs;
using WeltaRia;
using ZALDETIA.ApplicationObject;
using ZALDETIA.AdvancedSearch;
using DorroTo.PropControl;
using ZALDETIA.CommonLibrary.AdvancedSearch;
using ZALDETIA.CommonLibrary;
using WeltaRia.WebCommon;
using ZALDETIA.CommonLibrary.DealerVendor;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.NameValue;

namespace ZALDETIA.GeneralUI
{
    public partial class QuoteSearch : System.Windows.Forms.UserControl
	{
		#region Declaration
			/// <summary>
			/// Created in Initialize by InitializeAdvancedSearchObject. Its SearchObject holds the
			/// criteria fields and its ResultObject the result columns. ckxServer_Click toggles its
			/// UseWebService flag, and SearchArchive clones its SearchObject.
			/// </summary>
			IAdvancedSearch				AdvancedSearch;
			private User.clsUser				UserObject; 
			private IDataAccess.IDataAccess		DataAccess;
			private ApplicationObject.clsApplicationObject AppObject; 
			private ApplicationConfiguration.clsApplicationConfiguration AppConfig;
            /// <summary>
            /// Set only in butOpen_Click, to true when the server search is both enabled and
            /// currently chosen. Read through ImportQuote.
            /// </summary>
            private bool bImportQuote;
            private bool IsManufacturer;
            /// <summary>
            /// Tracks the user's current choice in ckxServer, while IsWebServiceEnable below
            /// records whether server search is available at all. ckxServer_Click restores the
            /// checkbox from this field when the user cancels the toggle.
            /// </summary>
            private bool IsUsingWebService;
            private bool IsWebServiceEnable;
			/// <summary>
			/// Current sort direction of listView1. listView1_ColumnClick flips it when the same
			/// column is clicked again, so PerformSearch sets it to the opposite of the saved order
			/// before simulating a click.
			/// </summary>
			private SortOrder m_eSortOrder;
			
			//This list holds all quotes selected by the user
			//after the user hit OK from this sub form (or double click an item)
			CommonLibrary.Quotation.QuoteArchiveBaseList m_alQuoteArchiveBaseList = null;
			/// <summary>
			/// Filled from AdvancedSearch.Users while the user editor is built.
			/// UpdateOneFieldAnswer uses it to turn a chosen user name back into a user Guid.
			/// </summary>
			private ParadigmPlus.WebCommon.UserDataMgtList alUsers;
			/// <summary>
			/// Filled from AdvancedSearch.Clients for the client editor and the two-step company
			/// list. UpdateOneFieldAnswer maps client names back to their Guids through it.
			/// </summary>
			private CommonLibrary.NameValue.NameGUIDList alClients;
			/*These variables hold the lists of various IDs taken from the AdvancedSearch class*/
			private ArrayList alJDECustomerNumbers;
			/// <summary>
			/// Taken from AdvancedSearch.ExtraField1, the same source as the list above, but
			/// UpdateOneFieldAnswer matches on each entry's DASCustShippingNumber instead.
			/// </summary>
			private ArrayList alDASCustShippingNumbers;
			/// <summary>
			/// Loaded from ExtraField2. The next field is loaded from ExtraField3. Both let a
			/// picked name be turned back into its Guid.
			/// </summary>
			private CommonLibrary.NameValue.NameGUIDList alClientsIntegrationID;
            private CommonLibrary.NameValue.NameGUIDList alClientsIntegrationID2;
			/// <summary>
			/// Built once, on the first InitializePropControl pass that needs it, from the company
			/// lists of every client, then sorted by name. ResetSearch leaves it in place, so later
			/// rebuilds reuse it.
			/// </summary>
			private ParadigmPlus.WebCommon.TwoStepCompanyDataList m_lAvailableTwoStepCompanies;
			/// <summary>
			/// Maps vendor IDs to names. The vendor editor shows its values, UpdateOneFieldAnswer
			/// turns a name back into an ID, and the vendor-quote list looks names up by ID.
			/// </summary>
			private Dictionary<int, string> m_oVendorDictionary;
			/// <summary>
			/// Index of the last sub-item of a result row. DisplayResult stores the row's
			/// vendor-quote XML in that sub-item's Tag, and listView1_SelectedIndexChanged reads it
			/// back from there.
			/// </summary>
			private int m_iVendorListLocation = 0;
			/// <summary>
			/// Indexes in listView1.Columns for the project name and opportunity columns, or -1
			/// when the column is missing. Set by DisplayResult and read by butOpen_Click.
			/// </summary>
			private int m_iProjectNameIndex;
			private int m_iOpportunityIDIndex;
			private const int COLUMN1_WIDTH_DEFAULT = 86; //width of the identifying column for the listview
			private const int COLUMN1_WIDTH_NORESULTS = 116; //wider width to display a list comfortably when there are no results
			/// <summary>
			/// Index of the column listView1 is sorted on. It starts at 0, so the first click on
			/// column 0 toggles the direction instead of resetting it.
			/// </summary>
			private int m_iCurrentClickedColumn = 0;
			private bool m_ShowIntegrationID;
			/// <summary>
			/// Mirrors chkUseCache. It is only set when caching is allowed by configuration and
			/// server search is on, and it is exposed through UseQuoteCache.
			/// </summary>
			private bool m_bUseQuoteCache = false;
			/// <summary>
			/// When true, Open stays enabled without results and butOpen_Click proceeds with an
			/// empty selection, so the caller gets an empty QuoteGuids list.
			/// </summary>
			private bool m_bAllowSelectingNoQuote;
			
			/// <summary>
			/// Read by InitializeSoldtoSearch, by the Status editor set-up, and passed to the
			/// engine before each live search. It must be set before Initialize to affect the
			/// editors.
			/// </summary>
			private ParadigmPlus.WebCommon.QuoteSearchContext m_eSearchContext = ParadigmPlus.WebCommon.QuoteSearchContext.None;
			private bool m_bPerformSearchAtLoad = false;
			/// <summary>
			/// Category label shared by all three property controls. FindAttribute and the
			/// Save/LoadCategoryValues calls look up values by it, so it has to be set by
			/// InitializePropControl first.
			/// </summary>
			private string m_sPropCategoryItemLabel;

			#endregion
        #region Constructor

        /// <summary>
        /// Only builds the designer controls. Everything that needs data waits for Initialize.
        /// </summary>
        public QuoteSearch()
        {
            InitializeComponent();
            m_bPerformSearchAtLoad = false;
        }

        #endregion

        #region Initialization

		/// <summary>
		/// Sets up the control once the host has its data access and application object. The order
		/// of steps matters: the engine is created from the flags computed first, the vendor
		/// dictionary is filled before the editors that list vendors, and the preset search data is
		/// written after the editors are built. showNewQuoteButton and showCancelButtonOnLowerPanel
		/// only toggle the lower panels.
		/// </summary>
		public void Initialize(IDataAccess.IDataAccess dataAccess, ApplicationObject.clsApplicationObject appObject, bool isManufacturer, bool allowWebService, List<SearchData> alSearchData, bool showNewQuoteButton, bool showCancelButtonOnLowerPanel)
		{
			DataAccess = dataAccess;
			AppObject = appObject;
			AppConfig = appObject.AppConfig;
			UserObject = appObject.User;
			IsManufacturer = isManufacturer;
			m_ShowIntegrationID = AppObject.AppConfig.ShowIntegrationIDOnSearchForm;
			bImportQuote = false;
			IsUsingWebService = false;

			// Server search needs a non-manufacturer user with the FindOnServer right. The web
			// service also needs the caller's permission, not being on the new application
			// version, and an available network. For example, a dealer with the right but no
			// network sees the server checkbox greyed out.
			bool canSearchOnServer = !IsManufacturer && UserObject.ValidateSecurity("FindOnServer");
			bool webServiceEnabled = canSearchOnServer && allowWebService && !appObject.NewApplicationVersion && AppObject.NetworkIsAvailable;
			ckxServer.Visible = canSearchOnServer;
			IsWebServiceEnable = webServiceEnabled;
			ckxServer.Enabled = IsWebServiceEnable;

			// Must come after IsManufacturer and IsWebServiceEnable are set, because
			// InitializeAdvancedSearchObject passes them to the engine's constructor.
			this.AdvancedSearch = InitializeAdvancedSearchObject();
			if (IsWebServiceEnable)
			{
				// The four configured remote servers are passed in this fixed order, together with
				// the quote service, before the engine's own Initialize call below.
				ArrayList servers = new ArrayList();
				servers.Add(AppConfig.RemoteServer1);
				servers.Add(AppConfig.RemoteServer2);
				servers.Add(AppConfig.RemoteServer3);
				servers.Add(AppConfig.RemoteServer4);

				this.AdvancedSearch.InitializeWebService(servers, AppConfig.QuoteService);
			}
			this.AdvancedSearch.Initialize();

			// With sold-to search configured, InitializeSoldtoSearch swaps in the address search
			// and moves the location group into the top table. Without it, the address tab and the
			// location strip are removed.
			if (AppConfig.EnableSoldToSearch.Count > 0)
			{
				InitializeSoldtoSearch(canSearchOnServer);
			}
			else
			{
				tabControl1.TabPages.Remove(tpAddress);
				pnlSearchLocation.Visible = false;
			}

			panelUseQuoteCache.Visible = false;
			panelNewQuote.Visible = showNewQuoteButton;

			// The archive option appears only for users with the AllowArchiveSearch right, outside
			// the new application version, and when an archive connection string is configured.
			if (!UserObject.ValidateSecurity("AllowArchiveSearch")
				|| appObject.NewApplicationVersion
				|| appObject.AppConfig.ArchiveConfiguraton == null
				|| string.IsNullOrEmpty(appObject.AppConfig.ArchiveConfiguraton.ArchiveConnectionString))
			{
				checkBoxArchive.Visible = false;
			}

			// Manufacturers always start with server search off. Other users start with it on
			// whenever the web service is enabled, which also switches the engine over and may
			// show the cache option.
			if (isManufacturer)
			{
				ckxServer.Checked = false;
			}
			else
			{
				ckxServer.Checked = IsWebServiceEnable;
				if (ckxServer.Checked)
				{
					IsUsingWebService = true;
					this.AdvancedSearch.UseWebService = true;
					// The cache checkbox is shown, and starts checked, only when data caching is
					// allowed by configuration and the local quote cache is enabled.
					if (AppConfig.AllowDataCaching && AppObject.LocalDataAccess.QuoteCacheOptions.Enabled)
					{
						panelUseQuoteCache.Visible = ckxServer.Checked;
						chkUseCache.Checked = ckxServer.Checked;
						m_bUseQuoteCache = ckxServer.Checked;
					}
				}
				else
				{
					// Archive search depends on server search here, so with the server unchecked
					// the archive box is disabled and cleared. Setting Checked to false when it is
					// already false raises no change event.
					checkBoxArchive.Enabled = false;
					checkBoxArchive.Checked = false;
				}
			}

			// Without results, Open starts enabled only when choosing no quote is allowed. This
			// repeats HideResultSet's rule.
			butOpen.Enabled = m_bAllowSelectingNoQuote;

			// The dictionary has to exist before InitializeVendors adds to it, and be filled
			// before InitializePropControl reads it for the vendor editor. InitializeListView
			// builds columns from the engine's result fields.
			m_oVendorDictionary = new Dictionary<int, string>();
			InitializeVendors();
			InitializeListView();
			InitializePropControl();

			// Makes the first child of the general editor its active control. Entering the editor
			// later makes Find the form's Enter button.
			propControlGeneral.ActiveControl = propControlGeneral.Controls[0];
			propControlGeneral.Enter += new EventHandler(propControl1_Enter);

			// The vendor-quote panel is shown only in dealer systems, matching the dealer-only
			// work in DisplayResult and listView1_SelectedIndexChanged.
			if (AppConfig.DealerSystem)
			{
				splitContainer1.Panel2Collapsed = false;
			}
			else
			{
				splitContainer1.Panel2Collapsed = true;
			}

			// Preset criteria are written straight into the search object by field-type name,
			// after the editors exist. A later ResetSearch clears them through ClearSearchObject.
			if (alSearchData != null && alSearchData.Count > 0)
			{
				foreach (SearchData searchData in alSearchData)
				{
					AddSearchData(searchData.FieldType, searchData.Data);
				}
			}

			panelCancelButton.Visible = showCancelButtonOnLowerPanel;

			// With PerformSearchAtLoad set beforehand, the first search runs here, before the tab
			// and archive adjustments below.
			if (m_bPerformSearchAtLoad)
			{
				PerformSearch();
			}

			// Shipping and billing tabs are kept only when both the latest schema and the address
			// filters are switched on. The Contains checks matter because InitializeSoldtoSearch
			// may already have removed them.
			if (!appObject.AppConfig.SwitchToLatestDBSchemaVersion || !appObject.AppConfig.DisplayFindQuoteAddressFilters)
			{
				if (tabControl1.Contains(tpShipping))
				{
					tabControl1.TabPages.Remove(tpShipping);
				}
				if (tabControl1.Contains(tpBilling))
				{
					tabControl1.TabPages.Remove(tpBilling);
				}
			}

			// When archive results are merged into the normal search (archive searching on and no
			// separate archive field list), the archive box starts checked. The change fires
			// checkBoxArchive_CheckedChanged, which resets and rebuilds the editors. A security
			// right can then hide the box.
			if (checkBoxArchive.Visible && AppConfig.EnableArchiveQuoteSearching && string.IsNullOrEmpty(AppConfig.QuoteArchiveSearchFields))
			{
				checkBoxArchive.Checked = true;
				if (AppObject.User.ValidateSecurity("HideEnableArchiveQuoteSearchingCheckbox"))
				{
					checkBoxArchive.Visible = false;
				}
			}

			// The location group is pointless when neither checkbox is visible, so it is hidden.
			if (!ckxServer.Visible && !checkBoxArchive.Visible)
			{
				grpSearchLocation.Visible = false;
			}

			// The designer text of the button is a format string, and the configured singular name
			// fills its placeholder.
			buttonNewQuote.Text = string.Format(buttonNewQuote.Text, appObject.AppConfig.SystemNameRetailQuoteSingularCaps);
		}

        #endregion

        #region Events

        /// <summary>
        /// Callbacks without arguments. Hosts read QuoteGuids, ImportQuote, ProjectName and the
        /// other properties after QuotesOpened fires.
        /// </summary>
        public delegate void OnOpenQuotes();
        public delegate void OnSearchCanceled();

        public event OnSearchCanceled SearchCanceled;
        public event OnOpenQuotes QuotesOpened;

		#endregion

		#region Properties

		/// <summary>
		/// Write-only. It hides the whole criteria area, for example when a search runs at load and
		/// only results are wanted.
		/// </summary>
		public bool HideSearchParameters
		{
			set { pnlSearch.Visible = !value; }
		}

		/// <summary>
		/// The enum member's name is used as the key when setting the value on the search object.
		/// </summary>
		private void AddSearchData( BaseAdvancedSearch.FieldNameType type, string data )
		{
			AdvancedSearch.SearchObject.Set( type.ToString(), data );
		}

		public bool PerformSearchAtLoad
		{
			set{ m_bPerformSearchAtLoad = value; }
		}

		/// <summary>
		/// Never returns null. Before Open is clicked, or when the list was never built, callers
		/// get a new empty list.
		/// </summary>
		public CommonLibrary.Quotation.QuoteArchiveBaseList QuoteGuids
		{
			get
			{
				if (m_alQuoteArchiveBaseList != null)
				{
					return m_alQuoteArchiveBaseList;
				}
				else
				{
					return new CommonLibrary.Quotation.QuoteArchiveBaseList();
				}
			}
		}

        /// <summary>
        /// Filled only by butOpen_Click in the Projects search context, from the project name and
        /// opportunity columns of the selected rows.
        /// </summary>
        public string ProjectName { get; private set; }
        public string OpportunityID { get; private set; }
		
		public bool ImportQuote
		{
			get{ return bImportQuote; }
		}

		/// <summary>
		/// Passes straight through to listView1. With multi-select on, butOpen_Click collects every
		/// selected row.
		/// </summary>
		public bool AllowMultipleQuoteSelect
		{
			get
			{
				return listView1.MultiSelect;
			}
			set
			{
				listView1.MultiSelect = value;
			}
		}

        /// <summary>
        /// Set by the new-quote button, which also closes the parent form with OK, so hosts must
        /// check this flag to tell it apart from an opened quote.
        /// </summary>
        public bool NewQuoteSelected { get; private set; }
		public bool UseQuoteCache
		{
			get
			{
				return m_bUseQuoteCache;
			}
		}
				
		public Button FindButton
		{
			get
			{
				return this.butFind;
			}
        }

		/// <summary>
		/// Only false has an effect: it hides the archive box, and the group then stays visible
		/// only if the server checkbox is visible. Setting true changes nothing.
		/// </summary>
		public bool AllowArchiveSearch
		{
			set
			{
				if(value == false)
				{
					checkBoxArchive.Visible = false;
					if(ckxServer.Visible == false && checkBoxArchive.Visible == false)
					{
						grpSearchLocation.Visible = false;
					}
					else
					{
						grpSearchLocation.Visible = true;
					}
				}
			}
		}

		/// <summary>
		/// Null or empty text is ignored, so the designer caption stays.
		/// </summary>
		public string AcceptButtonText
		{
			set
			{
				if (!string.IsNullOrEmpty(value))
					butOpen.Text = value;
			}
		}

		/// <summary>
		/// Read by Initialize, HideResultSet and butOpen_Click, so it should be set before
		/// Initialize.
		/// </summary>
		public bool AllowSelectingNoQuote
		{
			set { m_bAllowSelectingNoQuote = value; }
		}

		public ParadigmPlus.WebCommon.QuoteSearchContext SearchContext
		{
			set { m_eSearchContext = value; }
		}

        /// <summary>
        /// Sets the three criteria panels to the given height and the address control to 35 less,
        /// scaled from 96 DPI to the screen's vertical DPI. For example, 235 at 144 DPI gives (235
        /// - 35) * 144 / 96 = 300.
        /// </summary>
        public int SearchControlHeight
        {
            set
            {
                pnlSearch.Height = value;
                pnlPropControl.Height = value;
                pnlAddressTab.Height = value;
                using (Graphics g = CreateGraphics())
                {
                    this.pnlAddressCtrl.Height = Convert.ToInt32( (value - 35) * g.DpiY / 96);;
                }
            }
        }

		#endregion

		#region Methods

		/// <summary>
		/// Returns only the general-tab editor, not the shipping or billing editors.
		/// </summary>
		public PropControl GetQuoteOptionsControl()
		{
			return propControlGeneral;
		}

		public IAdvancedSearch GetAdvancedSearch()
		{
			return AdvancedSearch;
		}

		/// <summary>
		/// No rows are cleared here. It only resets the Open button to what AllowSelectingNoQuote
		/// allows.
		/// </summary>
		void HideResultSet()
		{
			butOpen.Enabled = m_bAllowSelectingNoQuote;
		}

		/// <summary>
		/// Focuses the list and selects the first row so Enter or Open acts on it right away.
		/// </summary>
		void ShowResultSet()
		{
			if (listView1.Items.Count > 0)
			{
				listView1.Select();
				listView1.Items[0].Selected = true;
			}

			butOpen.Enabled  = true;
		}

		/// <summary>
		/// Clears results and criteria, then rebuilds every editor from the now-empty search
		/// object, which gives each field a new Guid. Find becomes the parent form's default button
		/// again.
		/// </summary>
		void ResetSearch()
		{
			HideResultSet();
			listView1.Items.Clear();
            listView2.Items.Clear();
			AdvancedSearch.ClearSearchObject();
			InitializePropControl();

			//Clear the search controls if there is a soldto search
			if (AppConfig.EnableSoldToSearch.Count > 0)
			{
				ctlSoldtoAddressSearch.ClearFields();
			}
			ParentForm.AcceptButton = butFind;
		}

		/// <summary>
		/// Asks for confirmation before wiping the search unless there is nothing to lose. For
		/// example, with all criteria blank and listView1 either empty or showing only the
		/// no-result message, it resets at once. A criterion with a value, or real rows, brings up
		/// the OK/Cancel prompt.
		/// </summary>
		private void ClearSearchResults()
		{
			bool allowReset = true;
			bool emptyField = true;
			FieldList fieldList = AdvancedSearch.SearchObject.FieldsList;
            for (int fieldNum = 0; fieldNum < fieldList.Count; fieldNum++)
			{
				Field field = fieldList[fieldNum];

				if (field.Value != null && field.Value.Trim().Length > 0)
				{
					emptyField = false;
					break;
				}
			}
			//find out if current results are related to the search criteria
			//if it is then do not ask for confirmation just go and reset the search
			if (listView1.Items.Count == 1)
			{
				if (listView1.Items[0].Text.Equals(GeneralUIResources.Strings.NoResultMsg) && emptyField)
				{
					allowReset = false;
					ResetSearch();
				}
			}
			else if (listView1.Items.Count == 0 && emptyField)
			{
				allowReset = false;
				ResetSearch();
			}

			if (allowReset)
			{
				if (ZALDETIABox.Show(GeneralUIResources.Strings.ThisWillClearYourCurrentSearch, GeneralUIResources.Strings.Paradigm, MessageBoxButtons.OKCancel)  == DialogResult.OK)
				{
					ResetSearch();                 
				}
			}
		}

		/// <summary>
		/// Creates the search engine named in configuration by loading its assembly and creating
		/// the class with five constructor arguments in this order: user ID, manufacturer flag,
		/// web-service flag, data access and application object. If the names are blank, the load
		/// throws, or no instance comes back, it falls back to BaseAdvancedSearch with the same
		/// arguments. SearchArchive also calls this to get a second engine.
		/// </summary>
		IAdvancedSearch InitializeAdvancedSearchObject()
		{
			IAdvancedSearch oAdvancedSearch = null;

			bool loadFailed = true;
			if (AppConfig.AdvancedSearchAssembly.Length > 0 && AppConfig.AdvancedSearchClass.Length > 0)
			{
				try
				{
					string assembly = AppConfig.AdvancedSearchAssembly;
					string customClass = AppConfig.AdvancedSearchClass;

                    Assembly customAssembly = Assembly.Load(assembly);
                    
                    if (customAssembly != null)
                    {
                        var args = new object[5] { this.UserObject.UserID, this.IsManufacturer, this.IsWebServiceEnable, this.DataAccess, this.AppObject };
                        // CreateInstance is called with ignoreCase true, so the configured class
                        // name's letter case does not have to match.
                        oAdvancedSearch = (IAdvancedSearch)customAssembly.CreateInstance(customClass, true, BindingFlags.Default, null, args, null, null);
                        if (oAdvancedSearch != null)
                        {
                            loadFailed = false;
                        }
                        else
                        {
                            // Unable to instantiate one of the specified class!
                            loadFailed = true;
                        }
                    }
				}
				catch (Exception ex)
				{
					// The exception is swallowed and only ends in the fallback engine below, so a
					// bad configuration gives the base search without any message.
					string sErrorMessage = ex.Message;
					// Unable to load one of the specified DLL!
					loadFailed = true;
				}				
			}

			if (loadFailed)
			{
				oAdvancedSearch = new BaseAdvancedSearch(UserObject.UserID, IsManufacturer, IsWebServiceEnable, DataAccess, AppObject);
			}

			return oAdvancedSearch;
		}

		private void InitializeVendors()
		{
            // Fills the ID-to-name map from every dealer vendor. Dictionary.Add throws if the same
            // vendor ID appears twice.
            List<DealerVendorDefinition> alDealerDef = DataAccess.GetAllDealerVendors();
			
            foreach(DealerVendorDefinition DVD in alDealerDef)
			{
				int iID = DVD.ID;
				string sName = DVD.Name;
				m_oVendorDictionary.Add(iID, sName);
			}
		}

		/// <summary>
		/// Builds one column per visible result field. Each column's Tag keeps its Field, which
		/// FindColumnIndex and DisplayResult cast and read. Saved order and widths are applied
		/// afterwards.
		/// </summary>
		void InitializeListView()
		{
            var FieldsList = AdvancedSearch.ResultObject.FieldsList;            
            
            foreach (var field in FieldsList)
			{
				ColumnHeader column = new ColumnHeader();
				column.Text = field.DisplayText;
				column.Width = -2; // Width based on widest cell in the column, including column header
				column.Tag = field;
                if (field.Visible)
                    listView1.Columns.Add(column);
                    
			}

            LoadSavedColumnOrder();
		}

		/// <summary>
		/// Replaces the shipping and billing tabs with the sold-to address search. The location
		/// group is detached from its designer parent and placed in cell (0,0) of the top table,
		/// next to the search and clear buttons in columns 2 and 3.
		/// </summary>
		private void InitializeSoldtoSearch(bool canSearchOnServer)
		{
			//Disable the billing and shipping address tabs
			tabControl1.TabPages.Remove(tpBilling);
			tabControl1.TabPages.Remove(tpShipping);
			
			//Show the location search box
			pnlSearchLocation.Visible = true;

			//Show Open Button
			if (m_eSearchContext == ParadigmPlus.WebCommon.QuoteSearchContext.None)
			{
				// Only in the default search context does the accept button get the Open label.
				// Other contexts keep whatever text the host set.
				AcceptButtonText = GeneralUIResources.Strings.OpenButtonLabel;
			}

			// The address control may search remotely when the user can search on the server or is
			// a manufacturer.
			ctlSoldtoAddressSearch.Initialize(this.AppObject, this.AdvancedSearch, (canSearchOnServer || IsManufacturer));
			pnlSearchOptions.Visible = false;
			grpSearchLocation.Visible = true;

			//Show the cancel button
			panelCancelButton.Visible = true;

			grpSearchLocation.Parent = null;
			grpSearchLocation.TabIndex = 1;
			this.tableLayoutPanel2.Controls.Add(grpSearchLocation, 0, 0);
		}


        /// <summary>
        /// Loads the user saved search columns display order and width preferences. 
        /// </summary>
        void LoadSavedColumnOrder()
        {
            // Restores saved column layout. Display order is applied only when the saved list has
            // exactly as many entries as listView1 has columns, which keeps DisplayIndex values in
            // range. Widths are matched by column title regardless. For example, 5 saved entries
            // against 6 columns keeps the default order but restores the widths of the 5 titles
            // that match.
            List<ApplicationPrefs.ApplicationPrefs.ColumnHeader> m_ColumnHeaders = AppObject.User.ApplicationPreferences.QuoteSearchColumns;
            
            if (m_ColumnHeaders.Count == listView1.Columns.Count)
            {
                foreach (var ch in m_ColumnHeaders)
                {
                    foreach (ColumnHeader c in listView1.Columns)
                    {
                     
                        if (c.Text == ch.Text)
                        {
                            c.DisplayIndex = ch.DisplayIndex;
                            break;
                        }
                    }
                    
                }
            }

            foreach (var ch in m_ColumnHeaders)
            {
                foreach (ColumnHeader c in listView1.Columns)
                {

                    if (c.Text == ch.Text)
                    {
                        c.Width = ch.Width;
                        break;
                    }
                }
            }
        }


        /// <summary>
        /// Saves user columns display order and width preferences. 
        /// </summary>
        public void SaveColumnSorting()
        {
            // Rebuilds the saved list in visual order: each column is stored at its DisplayIndex,
            // and since those run from 0 to count-1 without repeats, every slot of the array is
            // filled.
            AppObject.User.ApplicationPreferences.QuoteSearchColumns.Clear();
            ApplicationPrefs.ApplicationPrefs.ColumnHeader[] column = new ApplicationPrefs.ApplicationPrefs.ColumnHeader[listView1.Columns.Count];

            foreach (ColumnHeader c in listView1.Columns)
            {
                column[c.DisplayIndex] = new ApplicationPrefs.ApplicationPrefs.ColumnHeader {Width = c.Width, DisplayIndex = c.DisplayIndex, Text= c.Text };

            }
            AppObject.User.ApplicationPreferences.QuoteSearchColumns.AddRange(column);
        }
		/// <summary>
		/// Rebuilds all three editors from the search object's fields. Each field that is
		/// searchable, visible and allowed in the current archive mode goes through the first
		/// matching branch, which picks an editor type and values. A new Guid is shared between the
		/// editor item and the field, and the item lands on the tab named by the field's FilterTab.
		/// The branches are tried in order, so a field that matches an earlier branch never reaches
		/// a later one.
		/// </summary>
		void InitializePropControl()
		{
			FieldList searchFieldList = AdvancedSearch.SearchObject.FieldsList;
			// Called before the field list is walked. The list reference was taken just above.
			AdvancedSearch.ShowSearchField();

			propControlGeneral.ClearMe();
            propControlGeneral.SetupStyle(false);
			// Every edit in any of the three editors goes to OnPropChangedMe, and Enter in their
			// combo boxes starts a search.
			propControlGeneral.PropertyChanged +=new PropControl.OnPropertyChangeHandler(OnPropChangedMe);
            propControlGeneral.ActiveComboBox.KeyDown += new KeyEventHandler(activeComboBox_KeyDown);

			propControlShipping.ClearMe();
            propControlShipping.SetupStyle(false);
			propControlShipping.PropertyChanged +=new PropControl.OnPropertyChangeHandler(OnPropChangedMe);
            propControlShipping.ActiveComboBox.KeyDown += new KeyEventHandler(activeComboBox_KeyDown);

			propControlBilling.ClearMe();
            propControlBilling.SetupStyle(false);
			propControlBilling.PropertyChanged +=new PropControl.OnPropertyChangeHandler(OnPropChangedMe);
            propControlBilling.ActiveComboBox.KeyDown += new KeyEventHandler(activeComboBox_KeyDown);
			
			// The same category label is used for all three editors and later for FindAttribute
			// and the Save/LoadCategoryValues calls.
			m_sPropCategoryItemLabel = "Parent For Now";


            Guid GeneralFilterTab = propControlGeneral.AddCategory(m_sPropCategoryItemLabel);
            Guid ShippingFilterTab = propControlShipping.AddCategory(m_sPropCategoryItemLabel);
            Guid BillingFilterTab = propControlBilling.AddCategory(m_sPropCategoryItemLabel);

			PropAttributeItem pAttribute = null;
            for (int fieldNum = 0; fieldNum < searchFieldList.Count; fieldNum++)
			{
				Field field = searchFieldList[fieldNum];
				bool bDidAddSearchField = false;

				// The archive test used by every branch lets a field in when archive search is
				// off, or when it is on and the field allows archive search. The status editor is
				// skipped entirely when the status tab is turned off in configuration.
				if (field.FieldName == "Status" && field.Searchable && field.Visible)
				{
					if(field.AllowArchiveSearch == true && checkBoxArchive.Checked == true 
						|| checkBoxArchive.Checked == false)
					{
						if (AppConfig == null || AppConfig.ShowQuoteStatusTab == false)
						{
							continue;
						}

						//init status display
						pAttribute = new PropAttributeItem(field.DisplayText, "");
						pAttribute.Type = PropAttributeType.DropDown;
						SetCommonFieldValues(pAttribute, field);
						// The blank first entry means any status. UpdateOneFieldAnswer turns it
						// into "-1", which PerformSearch treats as no criterion.
						pAttribute.Values.Add("");
						
						// In the COPPED and project-quote contexts, or for users limited to
						// ordered quotes, the editor is locked to Ordered. The field's value is
						// written here as the numeric status, so the filter applies without any
						// edit.
						if (m_eSearchContext == QuoteSearchContext.COPPED
							|| m_eSearchContext == QuoteSearchContext.ProjectQuote
							|| UserObject.ValidateSecurity("SearchOrderedQuotesOnly"))
						{
							pAttribute.Values.Clear();
							pAttribute.Values.Add(EnumUIStaticLibrary.GetLocalizedName(QuoteStatus.Ordered, CommonLibraryResources.Strings.ResourceManager));
							pAttribute.Attribute = pAttribute.Values[0].ToString();
							pAttribute.Locked = true;
							field.Value = ((int)QuoteStatus.Ordered).ToString();
							bDidAddSearchField = true;
						}
						else if (m_eSearchContext == QuoteSearchContext.QuoteTemplate)
						{
							// The quote-template context locks the editor to the template status
							// the same way, storing its numeric value on the field directly.
							pAttribute.Values.Clear();
							pAttribute.Values.Add(EnumUIStaticLibrary.GetLocalizedName(QuoteStatus.QuoteTemplate, CommonLibraryResources.Strings.ResourceManager));
							pAttribute.Attribute = pAttribute.Values[0].ToString();
							pAttribute.Locked = true;
							field.Value = ((int)QuoteStatus.QuoteTemplate).ToString();
							bDidAddSearchField = true;
						}
						else
						{
							//check to see if the alternate status list is needed
							if (UserObject.ValidateSecurity("ElvovioQuoteStatusValues"))
							{
								pAttribute.Values.Add(CommonLibraryResources.Strings.ActiveQuoteStatusName);
								pAttribute.Values.Add(EnumUIStaticLibrary.GetLocalizedName(QuoteStatus.Completed, CommonLibraryResources.Strings.ResourceManager));
								pAttribute.Values.Add(EnumUIStaticLibrary.GetLocalizedName(QuoteStatus.Installed, CommonLibraryResources.Strings.ResourceManager));
								pAttribute.Values.Add(EnumUIStaticLibrary.GetLocalizedName(QuoteStatus.Frozen, CommonLibraryResources.Strings.ResourceManager));
                                pAttribute.Values.Add(EnumUIStaticLibrary.GetLocalizedName(QuoteStatus.AcceptedByFactory, CommonLibraryResources.Strings.ResourceManager));
                                pAttribute.Values.Add(EnumUIStaticLibrary.GetLocalizedName(QuoteStatus.Cancelled, CommonLibraryResources.Strings.ResourceManager));
                                pAttribute.Values.Add(EnumUIStaticLibrary.GetLocalizedName(QuoteStatus.Ordered, CommonLibraryResources.Strings.ResourceManager));
                                if (AppObject.AppConfig.UseQuoteTemplates)
                                {
                                    pAttribute.Values.Add(EnumUIStaticLibrary.GetLocalizedName(QuoteStatus.QuoteTemplate, CommonLibraryResources.Strings.ResourceManager));
                                }
								bDidAddSearchField = true;
							}
							else
							{
								//init status display
								pAttribute.Values.Add(CommonLibraryResources.Strings.ActiveQuoteStatusName);
								pAttribute.Values.Add(EnumUIStaticLibrary.GetLocalizedName(QuoteStatus.Hold, CommonLibraryResources.Strings.ResourceManager));
								pAttribute.Values.Add(EnumUIStaticLibrary.GetLocalizedName(QuoteStatus.Review, CommonLibraryResources.Strings.ResourceManager));
								pAttribute.Values.Add(EnumUIStaticLibrary.GetLocalizedName(QuoteStatus.Ordered, CommonLibraryResources.Strings.ResourceManager));
								// The urgent hold and review statuses are added only when
								// aggregate statuses are configured, and Prepayment only with the
								// CanFindCustomPrepay right.
								if (AppConfig.ShowAggregateQuoteStatuses)
								{
									pAttribute.Values.Add(EnumUIStaticLibrary.GetLocalizedName(QuoteStatus.HoldUrgently, CommonLibraryResources.Strings.ResourceManager));
									pAttribute.Values.Add(EnumUIStaticLibrary.GetLocalizedName(QuoteStatus.ReviewUrgently, CommonLibraryResources.Strings.ResourceManager));
								}
								pAttribute.Values.Add(EnumUIStaticLibrary.GetLocalizedName(QuoteStatus.OnProduction, CommonLibraryResources.Strings.ResourceManager));
								pAttribute.Values.Add(EnumUIStaticLibrary.GetLocalizedName(QuoteStatus.Produced, CommonLibraryResources.Strings.ResourceManager));
								if (AppObject.User.ValidateSecurity("CanFindCustomPrepay"))
								{
									pAttribute.Values.Add(EnumUIStaticLibrary.GetLocalizedName(QuoteStatus.Prepayment, CommonLibraryResources.Strings.ResourceManager));
								}
                                if (AppObject.AppConfig.UseQuoteTemplates)
                                {
                                    pAttribute.Values.Add(EnumUIStaticLibrary.GetLocalizedName(QuoteStatus.QuoteTemplate, CommonLibraryResources.Strings.ResourceManager));
                                }
								pAttribute.Values.Add(EnumUIStaticLibrary.GetLocalizedName(QuoteStatus.Completed, CommonLibraryResources.Strings.ResourceManager));
								pAttribute.Values.Add(EnumUIStaticLibrary.GetLocalizedName(QuoteStatus.Shipped, CommonLibraryResources.Strings.ResourceManager));
								pAttribute.Values.Add(EnumUIStaticLibrary.GetLocalizedName(QuoteStatus.Reordered, CommonLibraryResources.Strings.ResourceManager));
								pAttribute.Values.Add(EnumUIStaticLibrary.GetLocalizedName(QuoteStatus.Cancelled, CommonLibraryResources.Strings.ResourceManager));
								pAttribute.Values.Add(EnumUIStaticLibrary.GetLocalizedName(QuoteStatus.Closed, CommonLibraryResources.Strings.ResourceManager));
								bDidAddSearchField = true;
							}
						}
					}
				}			
				else if (field.FieldName == "ClientID" && field.Searchable && field.Visible)
				{
					if(field.AllowArchiveSearch == true && checkBoxArchive.Checked == true 
						|| checkBoxArchive.Checked == false)
					{
						// The client editor is a free-text field by default. It becomes a fixed
						// pick list only for non-manufacturers, or when configuration loads
						// clients for search, and only if any clients were returned.
						alClients = AdvancedSearch.Clients;
						
						pAttribute = new PropAttributeItem(field.DisplayText, "");
						pAttribute.Type = PropAttributeType.EditText;

						//Change presentation from general text to picklist if it is standalone
						if (!AppObject.User.Manufacturer || AppConfig.LoadClientsForQuoteSearch)
						{
							if (alClients != null && alClients.Count > 0)
							{
								pAttribute.Type = PropAttributeType.DropList;
							}
						}
						SetCommonFieldValues(pAttribute, field);

						if (alClients != null && alClients.Count > 0)
						{
							// A blank first entry lets the user clear the choice. Names are listed
							// in the order the engine returned them.
							pAttribute.Values.Add("");

							string eachClientName = "";
							for (int j = 0; j < alClients.Count; j++)
							{
								CommonLibrary.NameValue.NameGUID eachClient = alClients[j];
								eachClientName = eachClient.Name;
								pAttribute.Values.Add(eachClientName);
								pAttribute.Tag = eachClient;
							}
						}

						bDidAddSearchField = true;
					}
				}
				else if (field.FieldName == "VendorName" && field.Searchable && field.Visible)
				{
					if(field.AllowArchiveSearch == true && checkBoxArchive.Checked == true 
						|| checkBoxArchive.Checked == false)
					{
						// The vendor editor is always a pick list. It lists a blank entry and the
						// vendor names only when the dictionary has entries, otherwise it has no
						// choices.
						pAttribute = new PropAttributeItem(field.DisplayText, "");
						pAttribute.Type = PropAttributeType.DropList;
						SetCommonFieldValues(pAttribute, field);
						if (m_oVendorDictionary != null && m_oVendorDictionary.Count > 0)
						{
                            pAttribute.Values.Add("");
                            pAttribute.Values.AddRange(m_oVendorDictionary.Values);
						}
						bDidAddSearchField = true;
					}
				}
				else if (field.FieldName == "UserID" && field.Searchable && field.Visible)
				{
					if(field.AllowArchiveSearch == true && checkBoxArchive.Checked == true 
						|| checkBoxArchive.Checked == false)
					{
						// In archive mode the user editor is a drop-down that also accepts typed
						// text. Otherwise it is a pick list when users are loaded and allowed, and
						// plain text in every other case.
						alUsers = AdvancedSearch.Users;

						pAttribute = new PropAttributeItem(field.DisplayText, "");
                        if (this.checkBoxArchive.Checked){
                          pAttribute.Type = PropAttributeType.DropDown;
                        }
						else{
                          if (!AppObject.User.Manufacturer || AppConfig.LoadUsersForQuoteSearch)
                          {
                              if (alUsers != null && alUsers.Count > 0)
                              {
                                  pAttribute.Type = PropAttributeType.DropList;
                              }
                              else{
                                pAttribute.Type = PropAttributeType.EditText;
                              }
                          }
                          else{
                              pAttribute.Type = PropAttributeType.EditText;
                          }
                        }
                        SetCommonFieldValues(pAttribute, field);
						if (alUsers != null && alUsers.Count > 0)
						{
							pAttribute.Values.Add( "");

							string eachUserName = "";
							for (int j = 0; j < alUsers.Count; j++)
							{
								ParadigmPlus.WebCommon.UserDataMgt eachUser = alUsers[j];
								eachUserName = eachUser.UserName;
								pAttribute.Values.Add(eachUserName);
								pAttribute.Tag = eachUser;
							}
						}
						bDidAddSearchField = true;
					}
				}
				else if (field.DisplayText == "JDE Customer Number" && field.Searchable && field.Visible)
				{
					if(field.AllowArchiveSearch == true && checkBoxArchive.Checked == true 
						|| checkBoxArchive.Checked == false)
					{
						// This branch matches on the field's display text rather than its name.
						// UpdateOneFieldAnswer handles that text only under the IntegrationID
						// field name.
						pAttribute = new PropAttributeItem(field.DisplayText, "");
						pAttribute.Type = PropAttributeType.DropDown;
						SetCommonFieldValues(pAttribute, field);

						// ExtraField1 is expected to hold ClientShipAddress entries; each one is
						// cast, and its customer number is offered as a choice.
						alJDECustomerNumbers = AdvancedSearch.ExtraField1;

						if (alJDECustomerNumbers != null && alJDECustomerNumbers.Count > 0)
						{
							pAttribute.Values.Add( "");

							string eachJDECustomerNumber = "";
							for (int j = 0; j < alJDECustomerNumbers.Count; j++)
							{
								ClientShipAddress eachClientShipAdd = (ClientShipAddress)alJDECustomerNumbers[j];
								eachJDECustomerNumber = eachClientShipAdd.JDECustomerNumber;
								pAttribute.Values.Add(eachJDECustomerNumber);
								pAttribute.Tag = eachClientShipAdd;
							}
						}

						bDidAddSearchField = true;
					}
				}
				else if (field.FieldName == "ExtraData" && field.Searchable && field.Visible)
				{
					if(field.AllowArchiveSearch == true && checkBoxArchive.Checked == true 
						|| checkBoxArchive.Checked == false)
					{
						pAttribute = new PropAttributeItem(field.DisplayText, "");
						pAttribute.Type = PropAttributeType.DropDown;
						SetCommonFieldValues(pAttribute, field);

						// Reads the same ExtraField1 list as the branch above, but offers each
						// entry's shipping number.
						alDASCustShippingNumbers = AdvancedSearch.ExtraField1;

						if (alDASCustShippingNumbers != null && alDASCustShippingNumbers.Count > 0)
						{
							pAttribute.Values.Add( "");

							string eachDASCustShippingNumber = "";
							for (int j = 0; j < alDASCustShippingNumbers.Count; j++)
							{
								ClientShipAddress eachClientShipAdd = (ClientShipAddress)alDASCustShippingNumbers[j];
								eachDASCustShippingNumber = eachClientShipAdd.DASCustShippingNumber;
								pAttribute.Values.Add(eachDASCustShippingNumber);
								pAttribute.Tag = eachClientShipAdd;
							}
						}

						bDidAddSearchField = true;
					}
				}

				else if (field.FieldName == "ClientIntegrationID" && field.Searchable && field.Visible)
				{
					if(field.AllowArchiveSearch == true && checkBoxArchive.Checked == true 
						|| checkBoxArchive.Checked == false)
					{
						// Stays a free-text editor even when names are loaded. The loaded names
						// are still added as values, and UpdateOneFieldAnswer maps a matching name
						// to its Guid.
						pAttribute = new PropAttributeItem(field.DisplayText, "");
						pAttribute.Type = PropAttributeType.EditText;
						SetCommonFieldValues(pAttribute, field);

						alClientsIntegrationID = AdvancedSearch.ExtraField2;

						if (alClientsIntegrationID != null && alClientsIntegrationID.Count > 0)
						{
							pAttribute.Values.Add( "");
							string eachClientIntID = "";
	
							for (int j = 0; j < alClientsIntegrationID.Count; j++)
							{
								CommonLibrary.NameValue.NameGUID eachClientIntegrationID = alClientsIntegrationID[j];
								eachClientIntID = eachClientIntegrationID.Name;
								pAttribute.Values.Add(eachClientIntID);
								pAttribute.Tag = eachClientIntegrationID;
							}
						}
						bDidAddSearchField = true;
					}
				}
                else if (field.FieldName == "ClientIntegrationID2" && field.Searchable && field.Visible)
                {
                    if (field.AllowArchiveSearch == true && checkBoxArchive.Checked == true
                        || checkBoxArchive.Checked == false)
                    {
                        pAttribute = new PropAttributeItem(field.DisplayText, "");
                        pAttribute.Type = PropAttributeType.EditText;
                        SetCommonFieldValues(pAttribute, field);

                        alClientsIntegrationID2 = AdvancedSearch.ExtraField3;

                        if (alClientsIntegrationID2 != null && alClientsIntegrationID2.Count > 0)
                        {
                            pAttribute.Values.Add("");
                            string eachClientIntID = "";

                            for (int j = 0; j < alClientsIntegrationID2.Count; j++)
                            {
                                CommonLibrary.NameValue.NameGUID eachClientIntegrationID = alClientsIntegrationID2[j];
                                eachClientIntID = eachClientIntegrationID.Name;
                                pAttribute.Values.Add(eachClientIntID);
                                pAttribute.Tag = eachClientIntegrationID;
                            }
                        }
                        bDidAddSearchField = true;
                    }
                }

                else if (field.FieldName == "Lot" && field.Searchable && field.Visible)
                {
                    if (field.AllowArchiveSearch == true && checkBoxArchive.Checked == true
                        || checkBoxArchive.Checked == false)
                    {
                        // Lot and Block are plain text and stored exactly as typed, since
                        // UpdateOneFieldAnswer has no case for them.
                        pAttribute = new PropAttributeItem(field.DisplayText, "");
                        pAttribute.Type = PropAttributeType.EditText;
                        SetCommonFieldValues(pAttribute, field);
                        bDidAddSearchField = true;
                    }
                }
                else if (field.FieldName == "Block" && field.Searchable && field.Visible)
                {
                    if (field.AllowArchiveSearch == true && checkBoxArchive.Checked == true
                        || checkBoxArchive.Checked == false)
                    {
                        pAttribute = new PropAttributeItem(field.DisplayText, "");
                        pAttribute.Type = PropAttributeType.EditText;
                        SetCommonFieldValues(pAttribute, field);
                        bDidAddSearchField = true;
                    }
                }
                else if (field.FieldName == "CreationDate" || field.FieldName == "LastServerUpdate")
                {
                    // The creation and last-update date ranges are seeded with the current time as
                    // their first value. Other date-range fields below get no seed.
                    if (field.Searchable && field.Visible)
                    {
                        if (field.AllowArchiveSearch == true && checkBoxArchive.Checked == true
                        || checkBoxArchive.Checked == false)
                        {
                            pAttribute = new PropAttributeItem(field.DisplayText, "");
                            pAttribute.Type = PropAttributeType.DateTimeRange;
                            SetCommonFieldValues(pAttribute, field);
                            DateTime oDateTime = DateTime.Now;
                            pAttribute.Values.Add(oDateTime);
                            bDidAddSearchField = true;
                        }
                    }
                }
				else if (field.Searchable && field.Visible && field.FieldType == FieldType.DateTimeRange)
				{
					if(field.AllowArchiveSearch == true && checkBoxArchive.Checked == true 
						|| checkBoxArchive.Checked == false)
					{
						pAttribute = new PropAttributeItem(field.DisplayText, "");
						pAttribute.Type = PropAttributeType.DateTimeRange;
						SetCommonFieldValues(pAttribute, field);
						bDidAddSearchField = true;
					}
				}
				else if (field.FieldName == "IntegrationID" && field.Searchable && field.Visible)
				{
					if (field.AllowArchiveSearch == true && checkBoxArchive.Checked == true
						|| checkBoxArchive.Checked == false)
					{
						// Skipped with continue when configuration hides the integration ID, so no
						// editor item is made and the field keeps its old Guid.
						if (!m_ShowIntegrationID)
						{
							continue;
						}

						pAttribute = new PropAttributeItem(field.DisplayText, "");
						pAttribute.Type = PropAttributeType.EditText;
						SetCommonFieldValues(pAttribute, field);
						bDidAddSearchField = true;
					}
				}
                else if (field.FieldName == "IntegrationID2" && field.Searchable && field.Visible)
                {
                    if (field.AllowArchiveSearch == true && checkBoxArchive.Checked == true
                        || checkBoxArchive.Checked == false)
                    {
                        // The second integration ID follows its own configuration switch in the
                        // same way.
                        if (!this.AppConfig.ShowIntegrationID2OnSearchForm)
                        {
                            continue;
                        }

                        pAttribute = new PropAttributeItem(field.DisplayText, "");
                        pAttribute.Type = PropAttributeType.EditText;
                        SetCommonFieldValues(pAttribute, field);
                        bDidAddSearchField = true;
                    }
                }
                else if (field.FieldName == "CustomQuoteStatus" && field.Searchable && field.Visible)
                {
                    if (field.AllowArchiveSearch == true && checkBoxArchive.Checked == true
                        || checkBoxArchive.Checked == false)
                    {
                        // The custom statuses are added as they are, without localization, and
                        // UpdateOneFieldAnswer has no case for this field, so the chosen text is
                        // stored unchanged.
                        if (!AppConfig.ShowCustomQuoteStatusTab)
                        {
                            continue;
                        }

                        //init status display
                        pAttribute = new PropAttributeItem(field.DisplayText, "");
                        pAttribute.Type = PropAttributeType.DropDown;
                        SetCommonFieldValues(pAttribute, field);
                        pAttribute.Values.Clear();
                        pAttribute.Values.Add("");

                        pAttribute.Values.Add(CustomQuoteStatus.ApprovedOrder);
                        pAttribute.Values.Add(CustomQuoteStatus.OrderHold);
                        pAttribute.Values.Add(CustomQuoteStatus.AwaitingApproval);
                        pAttribute.Values.Add(CustomQuoteStatus.AwaitingDeposit);
                        pAttribute.Values.Add(CustomQuoteStatus.Locked);
                        pAttribute.Values.Add(CustomQuoteStatus.PendingApproval);
                        pAttribute.Values.Add(CustomQuoteStatus.SendToJDE);
                        pAttribute.Values.Add(CustomQuoteStatus.Signed);
                        pAttribute.Values.Add(CustomQuoteStatus.Unsigned);
                        bDidAddSearchField = true;
                    }
                }
				else if (field.Searchable && field.Visible && field.FieldType == FieldType.DropDownTrueFalse)
				{
					if(field.AllowArchiveSearch == true && checkBoxArchive.Checked == true 
						|| checkBoxArchive.Checked == false)
					{
						pAttribute = new PropAttributeItem(field.DisplayText, "");
						pAttribute.Type = PropAttributeType.DropList;
						SetCommonFieldValues(pAttribute, field);

						// Yes and No are stored as the literal words, since UpdateOneFieldAnswer
						// has no case for this field type.
						pAttribute.Values.Add( "");
						pAttribute.Values.Add( "Yes");
						pAttribute.Values.Add( "No");
						bDidAddSearchField = true;
					}
				}
				else if(field.FieldName == "RepName" && field.Searchable && field.Visible)
				{
					if(field.AllowArchiveSearch == true && checkBoxArchive.Checked == true 
						|| checkBoxArchive.Checked == false)
					{
						// With sales reps loaded, this becomes a pick list of rep names; otherwise
						// it is plain text. Either way the name itself becomes the field value,
						// because UpdateOneFieldAnswer does not translate it.
						pAttribute = new PropAttributeItem(field.DisplayText, "");
						SetCommonFieldValues(pAttribute, field);

						if (AppConfig.LoadSalesRepsForQuoteSearch)
						{
							// Provide select box like ClientID control
							pAttribute.Type = PropAttributeType.DropList;
							pAttribute.Values.Add(String.Empty);
							foreach (CommonLibrary.NameValue.NameGUID salesRep in AdvancedSearch.SalesReps)
							{
								pAttribute.Values.Add(salesRep.Name);
								pAttribute.Tag = salesRep;
							}
						}
						else
                    {
                        pAttribute.Type = PropAttributeType.EditText;
						}
                    

						bDidAddSearchField = true;
					}
				}
				else if (field.FieldName == "TwoStepCompanyID"
					&& !AppObject.User.Manufacturer
					&& !AppObject.User.ValidateSecurity("TwoStepUser")
					&& !AppObject.User.ValidateSecurity("TwoStep")
					&& field.Searchable && field.Visible)
				{
					if(field.AllowArchiveSearch == true && checkBoxArchive.Checked == true 
						|| checkBoxArchive.Checked == false)
					{
						// Clients may not have been loaded yet if no client field came earlier in
						// the list, and they are needed to ask for each client's company list.
						if (alClients == null)
						{
							alClients = AdvancedSearch.Clients;
						}
						if (m_lAvailableTwoStepCompanies == null)
						{
							m_lAvailableTwoStepCompanies = new ParadigmPlus.WebCommon.TwoStepCompanyDataList();
							//Load the companies for each client
							foreach (CommonLibrary.NameValue.NameGUID eachClient in alClients)
							{
								ParadigmPlus.WebCommon.TwoStepCompanyDataList oTempCompanyDataList =
									AppObject.DataAccess.GetCompanyList(eachClient.ID);
								if (oTempCompanyDataList != null && oTempCompanyDataList.Count > 0)
								{
									m_lAvailableTwoStepCompanies.AddRange(oTempCompanyDataList);
								}
							}
							//alphabetical order
						    m_lAvailableTwoStepCompanies.Sort(delegate(
								ParadigmPlus.WebCommon.TwoStepCompanyData Company1,
								ParadigmPlus.WebCommon.TwoStepCompanyData Company2)
							{
								// Companies are ordered by name with string.CompareTo, which is a
								// culture-aware comparison.
								return Company1.CompanyName.CompareTo(Company2.CompanyName);
							});
						}
						if (m_lAvailableTwoStepCompanies != null
							&& m_lAvailableTwoStepCompanies.Count > 0)
						{
							pAttribute = new PropAttributeItem(field.DisplayText, string.Empty);
							SetCommonFieldValues(pAttribute, field);

							pAttribute.Type = PropAttributeType.DropList;
							pAttribute.Values.Add(string.Empty);

							foreach (TwoStepCompanyData CompanyName in m_lAvailableTwoStepCompanies)
							{
								pAttribute.Values.Add(CompanyName.CompanyName);
								pAttribute.Tag = CompanyName;
							}
							bDidAddSearchField = true;
						}
						else
						{
							// With no two-step companies, the field gets no editor at all.
							continue;
						}
					}
				}
				else if(field.FieldName == "ChildType" && field.Searchable && field.Visible)
				{
					if(field.AllowArchiveSearch == true && checkBoxArchive.Checked == true 
						|| checkBoxArchive.Checked == false)
					{
						pAttribute = new PropAttributeItem(field.DisplayText, "");
						pAttribute.Type = PropAttributeType.DropDown;
						SetCommonFieldValues(pAttribute, field);
						pAttribute.Values.Add( "");
						// Every child quote type except the shipping revision and field data types
						// becomes a localized choice. UpdateOneFieldAnswer turns the picked name
						// back into the enum's number.
						foreach (ChildQuoteTypes childQuoteType in Enum.GetValues(typeof(ChildQuoteTypes)))
						{
							// Hide Shipping Service Revision and Closeout Field Change Orders
							switch (childQuoteType)
							{
								case ChildQuoteTypes.ShippingRevision:
								case ChildQuoteTypes.FieldData:
									break;
								default:
									pAttribute.Values.Add(EnumUIStaticLibrary.GetLocalizedName(childQuoteType, CommonLibraryResources.Strings.ResourceManager));
									pAttribute.Tag = (int)childQuoteType;
									break;
							}
						}
						bDidAddSearchField = true;
					}
				}
				else if (field.Searchable && field.Visible)
				{
					if(field.AllowArchiveSearch == true && checkBoxArchive.Checked == true 
						|| checkBoxArchive.Checked == false)
					{
						// Any other searchable, visible field gets a plain text editor, and its
						// text is stored as typed.
						pAttribute = new PropAttributeItem(field.DisplayText, "");
						pAttribute.Type = PropAttributeType.EditText;
						SetCommonFieldValues(pAttribute, field);
						bDidAddSearchField = true;
					}
				}

				if(bDidAddSearchField)
				{
                    // The shared Guid set on the item is what OnPropChangedMe and
                    // RestoreAllSearchCriteria later use to find the field, so the tab chosen here
                    // decides which editor those lookups must search.
                    switch (field.FilterTab)
                    {
                        case QuoteSearchFilterTabs.General:
                            propControlGeneral.AddCategoryAttribute(GeneralFilterTab, ref pAttribute);
                            break;
                        case QuoteSearchFilterTabs.Shipping:
                            propControlShipping.AddCategoryAttribute(ShippingFilterTab, ref pAttribute);
                            break;
                        case QuoteSearchFilterTabs.Billing:
                            propControlBilling.AddCategoryAttribute(BillingFilterTab, ref pAttribute);
                            break;
                    }				
				}
			}

            // Items are only added above; these calls render all three editors at once.
            propControlGeneral.UpdateMe();
            propControlShipping.UpdateMe();
            propControlBilling.UpdateMe();
		}

		/// <summary>
		/// Gives the editor item and the field the same new Guid. Each rebuild issues fresh Guids,
		/// so lookups must always use the ones from the latest InitializePropControl pass.
		/// </summary>
		private void SetCommonFieldValues(PropAttributeItem oPAI, Field field)
		{
			oPAI.ID = Guid.NewGuid();
			field.ID = oPAI.ID;
		}

		string GetAttrValue(System.Xml.XmlNode node, int Count)
		{
			// Returns the value of the attribute at zero-based position Count on the node.
			return node.Attributes.Item(Count).Value;
		}

		/// <summary>
		/// Runs one search and shows it. A disabled application shows a message and keeps the old
		/// results. Otherwise a placeholder row is painted, and then one of three paths runs: a
		/// live search with archive rows merged in, an archive-only search when the archive box is
		/// checked, or a plain live search. Results that may be capped trigger a warning after they
		/// are shown.
		/// </summary>
		void DoSearch()
		{
            //disable search when update has been applied and the
            //client is waiting for its restart to take effect
            if (AppObject.ApplicationDisabled)
            {
                ZALDETIA.CommonLibrary.ZALDETIABox.Show(
                    GeneralUIResources.Strings.SearchingIsDisabledUntilTheApplicationHasBeenRestarted,
                    GeneralUIResources.Strings.Error);
                return;
            }

			//Hide results and display the searching label
            this.Cursor = Cursors.WaitCursor;
            listView2.Items.Clear();
            listView1.Items.Clear();
            listView1.BeginUpdate();
            // The search runs on the UI thread, so the placeholder is drawn with an explicit
            // Refresh before the call blocks.
            ListViewItem searchingItem = new ListViewItem(new string[] { "Searching..." }, -1, SystemColors.WindowText, SystemColors.Window, new Font("Microsoft Sans Serif", 8.25f, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0))));
            listView1.Items.Add(searchingItem);
            listView1.EndUpdate();
            listView1.Refresh();

            SearchResult searchResult = null;
            // In merged mode, archive rows are appended to the live results only for users with
            // the archive right and the box checked. The combined list is then reordered by the
            // configured result field order.
            if (AppConfig.EnableArchiveQuoteSearching && string.IsNullOrEmpty(AppConfig.QuoteArchiveSearchFields))
            {
                this.AdvancedSearch.SearchContext = m_eSearchContext;
                searchResult = this.AdvancedSearch.DoSearch();
                if (AppObject.User.ValidateSecurity("AllowArchiveSearch") && checkBoxArchive.Checked)
                {
                    foreach (FieldCollection archiveRecord in SearchArchive().SearchResultList)
                    {
                        archiveRecord.IsFromArchive = true;
                        searchResult.SearchResultList.Add(archiveRecord);
                    }
                }
                searchResult.SortFields(AppConfig.ResultFieldOrder);
            }
            else if (checkBoxArchive.Checked)
            {
                // Archive-only results are all flagged as archive records, which DisplayResult
                // uses to color them and to hide the last-update column.
                searchResult = SearchArchive();
                foreach (FieldCollection archiveRecord in searchResult.SearchResultList)
                {
                    archiveRecord.IsFromArchive = true;
                }
            }
            else
            {
                this.AdvancedSearch.SearchContext = m_eSearchContext;
                searchResult = this.AdvancedSearch.DoSearch();
            }

            bool resultsIncomplete = (searchResult.ErrorCode == SearchResultErrorCode.MaybeCapped);
            DisplayResult(searchResult.SearchResultList);
            this.Cursor = Cursors.Default;
            if (resultsIncomplete)
            {
                ZALDETIABox.Show(GeneralUIResources.Strings.TheResultsThatYouHaveReceivedMayBeIncompleteIfYouDoNotSeeTheResultYouAreLookingForPleaseRefineYourSearch, GeneralUIResources.Strings.Warning);
            }
		}

		/// <summary>
		/// Runs the current criteria against the archive with a second engine built like the main
		/// one. It gets the same servers, the SearchArchive flag, the main engine's web-service
		/// choice for non-manufacturers, and a clone of the main search object assigned after
		/// Initialize. The main engine's own state is not touched.
		/// </summary>
		SearchResult SearchArchive()
		{
			IAdvancedSearch oAdvancedSearch = InitializeAdvancedSearchObject();
            if (IsWebServiceEnable)
            {
                ArrayList servers = new ArrayList();
                servers.Add(AppConfig.RemoteServer1);
                servers.Add(AppConfig.RemoteServer2);
                servers.Add(AppConfig.RemoteServer3);
                servers.Add(AppConfig.RemoteServer4);

                oAdvancedSearch.InitializeWebService(servers, AppConfig.QuoteService);
            }
			oAdvancedSearch.SearchArchive = true;
			if (!IsManufacturer)
			{
                oAdvancedSearch.UseWebService = this.AdvancedSearch.UseWebService;
            }
			oAdvancedSearch.Initialize();
            oAdvancedSearch.SearchObject = this.AdvancedSearch.SearchObject.CloneMe();
            return oAdvancedSearch.DoSearch();
        }

		/// <summary>
		/// Fills listView1 from the result records. For each record it walks the columns in
		/// collection order: the first column's value becomes the row text and the rest become
		/// sub-items, with an empty cell wherever the record lacks that field. For example, with
		/// columns QuoteNumber and ProjectName and a record holding Q1 and a QuoteID, the row reads
		/// "Q1", "" and is tagged with that quote's Guid.
		/// </summary>
		void DisplayResult(FieldCollectionList resultList)
		{
			listView1.BeginUpdate();
            this.listView1.Items.Clear();
			int poNumberIndex = FindColumnIndex("PONumber");
			m_iProjectNameIndex = FindColumnIndex("ProjectName");
			m_iOpportunityIDIndex = FindColumnIndex("OpportunityID");
			int lastServerUpdateIndex = FindColumnIndex("LastServerUpdate");

			//Hide the Last Server Update column when results are all from archive 
			//Fixes issue with showing a blank column.
			if (resultList.Cast<FieldCollection>().All(fieldCol => fieldCol.IsFromArchive)
				&& lastServerUpdateIndex != -1)
			{
				listView1.Columns[lastServerUpdateIndex].Width = 0;
			}
			else if (lastServerUpdateIndex != -1)
			{
				//Get the Length of the Long Date PS. With the New Canada Date this should be corrected unless
				//Short Dates are Considered.... Audit per client.
				listView1.Columns[lastServerUpdateIndex].Width = 135;
			}
            
			for (int recordNumber = 0; recordNumber < resultList.Count; recordNumber++)
			{
				var isFirst = false;                
				object vendorQuotes = null;
                var listViewItem = new ListViewItem();
				var oFieldCollection = resultList[recordNumber];
                var FieldsList = oFieldCollection.FieldsList;
				
				foreach (ColumnHeader column in listView1.Columns)
				{
					bool bHasAddedResult = false;
					var tag = (Field)column.Tag;

					for (int i=0; i<FieldsList.Count; i++)
					{
						var searchResult = FieldsList[i];

						if (searchResult.FieldName == tag.FieldName)
						{
							bHasAddedResult = true;
							if (isFirst == false)
							{
								listViewItem.Text = searchResult.Value;
								isFirst = true;
							}
							else
							{
								listViewItem.SubItems.Add(searchResult.Value);
							}
						}
                        else if (searchResult.FieldName.ToLowerInvariant() == "quoteid")
                        {
                            // A field named quoteid, in any letter case, becomes the row's Tag,
                            // together with the archive flag. butOpen_Click and the vendor list
                            // read this Tag.
                            var qab = new QuoteArchiveBase(new Guid(searchResult.Value), oFieldCollection.IsFromArchive);
                            listViewItem.Tag = qab;
                        }
						if (searchResult.FieldName == "VendorQuotes")
						{
							vendorQuotes = searchResult.Tag;
						}
					}

					if (!bHasAddedResult)
					{
						if (isFirst == false)
						{
							listViewItem.Text = string.Empty;
							isFirst = true;
						}
						else
						{
							listViewItem.SubItems.Add(string.Empty);
						}
					}

					// In dealer systems, each column pass points m_iVendorListLocation at the
					// row's current last sub-item and stores the vendor-quote XML there. After the
					// last column it is the final sub-item that listView1_SelectedIndexChanged
					// reads.
					if (AppConfig != null && AppConfig.DealerSystem)
					{
						m_iVendorListLocation = listViewItem.SubItems.Count - 1;
						listViewItem.SubItems[m_iVendorListLocation].Tag = vendorQuotes;
					}
				}
                if (oFieldCollection.IsFromArchive)
				{
					listViewItem.BackColor = Color.LightYellow;
				}

				this.listView1.Items.Add(listViewItem);
			}

			if (listView1.Items.Count > 0)
			{
				// The PO number column is fitted to its content. If that makes it narrower than it
				// was, it is refit to its header text instead.
				if (poNumberIndex != -1)
				{
					int beforeSize = listView1.Columns[poNumberIndex].Width;
					listView1.Columns[poNumberIndex].AutoResize(ColumnHeaderAutoResizeStyle.ColumnContent);
					if (listView1.Columns[poNumberIndex].Width < beforeSize)
					{
						listView1.Columns[poNumberIndex].AutoResize(ColumnHeaderAutoResizeStyle.HeaderSize);
					}
				}

				ShowResultSet();
				// With results, Enter now opens the selected quote instead of searching again.
				ParentForm.AcceptButton = butOpen;
				listView1.Focus();
			}
			else
			{
				// The no-result message is added as a plain row without a Tag. ClearSearchResults
				// and ckxServer_Click recognise it by its text.
				listView1.Items.Add(GeneralUIResources.Strings.NoResultMsg);
				HideResultSet();
			}		

			listView1.EndUpdate();
		}

		/// <summary>
		/// Returns the column's position in the Columns collection, which can differ from its
		/// on-screen DisplayIndex after reordering, or -1 when no column holds that field.
		/// </summary>
		int FindColumnIndex(string fieldName)
		{
			foreach (ColumnHeader column in listView1.Columns)
			{
				Field tag = (Field)column.Tag;
				if (tag.FieldName == fieldName)
				{
					return column.Index;
				}
			}

			return -1;
		}

		/// <summary>
		/// Finds the search field whose Guid matches the edited item and stores the answer through
		/// UpdateOneFieldAnswer. Edits on items with no matching field are dropped.
		/// </summary>
		public void OnPropChangedMe(object o, PropChangeEventArgs e)
		{
			string answer = e.Answer.ToString();

			PropAttributeItem propAttributeItem = e.Attribute;
			FieldList searchFieldList = AdvancedSearch.SearchObject.FieldsList;

			for (int fieldNum = 0; fieldNum < searchFieldList.Count; fieldNum++)
			{
				Field field = searchFieldList[fieldNum];
				if (propAttributeItem.ID == field.ID)
				{
					UpdateOneFieldAnswer(field, answer);
					break;
				}
			}
		}

		/// <summary>
		/// Copies the value shown in each field's editor back into the search object, using the tab
		/// from the field's FilterTab and the shared category label. checkBoxArchive_CheckedChanged
		/// calls it after reloading saved editor values into freshly built editors.
		/// </summary>
		public void RestoreAllSearchCriteria()
		{
			FieldList FieldList = AdvancedSearch.SearchObject.FieldsList;
			PropAttributeItem PAttribute = null;
			for (int fieldNum = 0; fieldNum < FieldList.Count; fieldNum++)
			{
				Field field = FieldList[fieldNum];
                switch (field.FilterTab)
                {
                    case QuoteSearchFilterTabs.General:
                        PAttribute = propControlGeneral.FindAttribute(m_sPropCategoryItemLabel, field.ID);
                        break;
                    case QuoteSearchFilterTabs.Shipping:
                        PAttribute = propControlShipping.FindAttribute(m_sPropCategoryItemLabel, field.ID);
                        break;
                    case QuoteSearchFilterTabs.Billing:
                        PAttribute = propControlBilling.FindAttribute(m_sPropCategoryItemLabel, field.ID);
                        break;
                }
				if (PAttribute != null)
				{
					UpdateOneFieldAnswer(field, PAttribute.GetAttributeValue());
				}
			}
		}

		/// <summary>
		/// Turns an editor's display text into the stored field value. Status, child type, vendor,
		/// client, user, company and the list-backed IDs are translated to numbers or Guids.
		/// Anything that matches no entry, and every field without a case, is stored as typed.
		/// </summary>
		void UpdateOneFieldAnswer(Field field, string answer)
		{
			string fieldName = field.FieldName;

			switch (fieldName)
			{
				case "Status":
					//Status
					int status = -1;
					// The "active" entry maps to the open status (None). Any text matching no status
					// name, including the blank choice, leaves -1. For example, a blank pick
					// stores "-1".
					if (answer == CommonLibraryResources.Strings.ActiveQuoteStatusName)
					{
						status = (int)CommonLibrary.Quotation.QuoteStatus.None;
					}
					else
					{
						foreach (CommonLibrary.Quotation.QuoteStatus statusValue in Enum.GetValues(typeof(CommonLibrary.Quotation.QuoteStatus)))
						{
							if (answer == EnumUIStaticLibrary.GetLocalizedName(statusValue, CommonLibraryResources.Strings.ResourceManager))
							{
								status = (int)statusValue;
								break;
							}
						}
					}
					answer = status.ToString();
					break;
				// Stops at the first vendor with that name. An unmatched name stays as the raw
				// text.
				case "VendorName":
					foreach (KeyValuePair<int, string> vendor in m_oVendorDictionary)
					{
						if (answer == vendor.Value)
						{
							int vendorID = vendor.Key;							
							answer = vendorID.ToString();
							break;
						}
					}
					break;
				// The loop does not stop at a match, so if two clients share a name, the last
				// one's Guid is stored. The user case below behaves the same way.
				case "ClientID":
					//Client
					for (int n = 0; n < alClients.Count; n++)
					{
						CommonLibrary.NameValue.NameGUID eachClient = alClients[n];
						if (answer == eachClient.Name)
						{
							Guid ClientID = eachClient.ID;
							answer = ClientID.ToString();
						}
					}
					break;
				case "UserID":
					//User
					for (int n = 0; n < alUsers.Count; n++)
					{
						ParadigmPlus.WebCommon.UserDataMgt eachUser = alUsers[n];
						if (answer == eachUser.UserName)
						{
							Guid userID = eachUser.UserID;
							answer = userID.ToString();
						}
					}
					break;
				case "IntegrationID":
					// Only the field whose display text matches the customer-number label is
					// translated, to the owning client's ID. Other integration IDs keep the typed
					// text.
					if(field.DisplayText == "JDE Customer Number")
					{
						for (int intCount = 0; intCount < alJDECustomerNumbers.Count; intCount++)
						{
							ClientShipAddress eachClientShipAdd = (ClientShipAddress)alJDECustomerNumbers[intCount];
							if (answer == eachClientShipAdd.JDECustomerNumber)
							{
								answer = eachClientShipAdd.ClientID.ToString();
							}
						}
					}
					break;
				case "ExtraData":
					//DAS Number
					for (int intCount = 0; intCount < alDASCustShippingNumbers.Count; intCount++)
					{
						ClientShipAddress eachClientShipAdd = (ClientShipAddress)alDASCustShippingNumbers[intCount];
						if (answer == eachClientShipAdd.DASCustShippingNumber)
						{
							answer = eachClientShipAdd.ClientID.ToString();
						}
					}
					break;
				case "ClientIntegrationID":
					//Client Integration ID
					for (int n = 0; n < alClientsIntegrationID.Count; n++)
					{
						CommonLibrary.NameValue.NameGUID eachClientID = alClientsIntegrationID[n];
						if (answer == eachClientID.Name)
						{
							Guid ClientIntegrationID = eachClientID.ID;
							answer = ClientIntegrationID.ToString();
						}
					}
					break;
                case "ClientIntegrationID2":
                    //Client Integration ID
                    for (int n = 0; n < alClientsIntegrationID2.Count; n++)
                    {
                        CommonLibrary.NameValue.NameGUID eachClientID = alClientsIntegrationID2[n];
                        if (answer == eachClientID.Name)
                        {
                            Guid ClientIntegrationID = eachClientID.ID;
                            answer = ClientIntegrationID.ToString();
                        }
                    }
                    break;
				// Companies are matched by name and stored as their company ID. Without a loaded
				// company list, the name is kept.
				case "TwoStepCompanyID":
					if(m_lAvailableTwoStepCompanies != null)
					{
						foreach (TwoStepCompanyData selectedCompany in m_lAvailableTwoStepCompanies)
						{
							if (answer == selectedCompany.CompanyName)
							{
								answer = Convert.ToString(selectedCompany.CompanyID);
								break;
							}
						}
					}
					break;
					case "ChildType":
					foreach (ChildQuoteTypes childType in Enum.GetValues(typeof(ChildQuoteTypes)))
					{
						if (answer == EnumUIStaticLibrary.GetLocalizedName(childType, CommonLibraryResources.Strings.ResourceManager))
						{
							answer = ((int)childType).ToString();
							break;
						}
					}
					break;
				default:
					break;
            }
            // Whatever the switch left, translated or not, becomes the criterion the engine reads.
            field.Value = answer;
		}

		/// <summary>
		/// Commits pending edits, decides whether any criterion is set, runs DoSearch with timeout
		/// handling, and restores sorting. A Status of "-1" counts as empty, so a search with only
		/// the blank status pick counts as empty. Manufacturers must confirm an empty search, with
		/// No as the default. Errors whose message contains "timed out" show a timeout dialog; any
		/// other error is rethrown.
		/// </summary>
		void PerformSearch()
		{
			bool allowSearch = true;

			//Start search
			propControlGeneral.CurrentControlUpdate();

			// With sold-to search, a failed address validation stops the search before anything is
			// cleared. Otherwise the shipping and billing editors commit their pending edits as
			// well.
			if (AppConfig.EnableSoldToSearch.Count > 0 )
			{
				//Validate City/State/postalcode combo is right
				allowSearch = ctlSoldtoAddressSearch.ValidateBeforeSearch(IsManufacturer || AdvancedSearch.UseWebService);

				if (allowSearch == false)
				{
					return;
				}

				ctlSoldtoAddressSearch.PopulateAddressSearchFields();
			}
			else
			{
				propControlShipping.CurrentControlUpdate();
				propControlBilling.CurrentControlUpdate();
			}

            //Store existing sort and reset it when search is complete
            IComparer storedSortParameters = listView1.ListViewItemSorter;
            // The sorter is removed while rows are added and put back afterwards, so items are not
            // re-sorted on every insert.
            listView1.ListViewItemSorter = null;
            ZALDETIAMessageBox MessageBox = new ZALDETIAMessageBox(GeneralUIResources.Strings.TimeoutErrorMsg, GeneralUIResources.Strings.TimeoutErrorTitle, MessageBoxButtons.OK);

			bool isEmptySearch = true;
			FieldList FieldList = AdvancedSearch.SearchObject.FieldsList;
			for (int fieldNum = 0; fieldNum < FieldList.Count; fieldNum++)
			{
				Field field = FieldList[fieldNum];

				if (field != null && field.Value != null && field.Value.Trim().Length > 0)
				{
					if (field.FieldName == "Status" && field.Value == "-1")
					{
						continue;
					}
					else
					{
						isEmptySearch = false;
						break;
					}
				}
			}
			// Captured before the search. The no-result message row counts as an item, so the
			// saved sort below is reapplied only when the list was truly empty.
			bool hadNoPreviousResults = listView1.Items.Count == 0;
			if (!isEmptySearch)
			{
				try
				{
					DoSearch();
				}
				catch(Exception ex)
				{
					Cursor = Cursors.Default;
					listView1.Items.Clear();
					if (ex.Message.ToLower().Contains("timed out"))
					{
						MessageBox.ShowDialog(this);
					}
					else
					{
						// Wraps the original error with a general message. The empty-search path
						// below rethrows the original exception instead.
						throw new Exception("An error has occurred while searching", ex);
					}
				}
			}
			else
			{
				//It is an empty search
				bool bSatisfied = true;

				if (AppObject.User.Manufacturer)
				{
					//allow manufacturer people to do empty query
					//give warning
					if (System.Windows.Forms.MessageBox.Show(GeneralUIResources.Strings.AnEmptySearchMayResultInAConnectionTimeOutDoYouStillWantToContinue,
						GeneralUIResources.Strings.Warning, 
						MessageBoxButtons.YesNo,
						MessageBoxIcon.Warning,
						MessageBoxDefaultButton.Button2) != DialogResult.Yes)
					{
						bSatisfied = false;
					}
				}

				if (bSatisfied)
				{
					try
					{
						DoSearch();
					}
					catch(Exception ex)
					{
						Cursor = Cursors.Default;
						listView1.Items.Clear();

						if (ex.Message.ToLower().Contains("timed out"))
						{
							MessageBox.ShowDialog(this);
						}
						else
						{
							throw;
						}
					}	//catch Ex
				}	//Sutisfied
			}	// empty search

            listView1.ListViewItemSorter = storedSortParameters;

			// Reapplies the saved sort column and direction. The direction is set to the opposite
			// of the saved one because the simulated click on the current column flips it. For
			// example, a saved Ascending becomes Descending here and Ascending again after the
			// click. If the saved title matches no column, the previous column index is kept.
			if (!string.IsNullOrEmpty(AppObject.User.ApplicationPreferences.FormQuoteSearchSortedColumnName) & hadNoPreviousResults)
			{
				foreach (ColumnHeader column in listView1.Columns)
				{
					if (column.Text == AppObject.User.ApplicationPreferences.FormQuoteSearchSortedColumnName)
					{
						m_iCurrentClickedColumn = column.Index;
						break;
					}
				}
				if (AppObject.User.ApplicationPreferences.FormQuoteSearchSortedColumnOrder.Equals(SortOrder.Ascending.ToString()))
				{
					m_eSortOrder = SortOrder.Descending;
				}
                
				else if (AppObject.User.ApplicationPreferences.FormQuoteSearchSortedColumnOrder.Equals(SortOrder.Descending.ToString()))
				{
					m_eSortOrder = SortOrder.Ascending;
				}

                ColumnClickEventArgs oSortArgs = new ColumnClickEventArgs(m_iCurrentClickedColumn);
                listView1_ColumnClick(this, oSortArgs);
                
			}
		}

		#endregion

		#region EventListeners

		/// <summary>
		/// Also wired to the search button in the location strip.
		/// </summary>
		void butFind_Click(object sender, System.EventArgs e)
		{
			PerformSearch();
		}

		/// <summary>
		/// Also wired to the clear button in the location strip. Both go through the confirmation
		/// in ClearSearchResults.
		/// </summary>
		void butNew_Click(object sender, System.EventArgs e)
		{
			ClearSearchResults();
		}

		void butCancel_Click(object sender, System.EventArgs e)
		{
			if (this.SearchCanceled != null)
				this.SearchCanceled();
		}

		/// <summary>
		/// Rebuilds QuoteGuids from the selected rows and raises QuotesOpened. A selected row
		/// without a Tag, such as the no-result message, ends the method before the event fires. In
		/// the Projects context, the project and opportunity values are read from the row text for
		/// index 0 or from a sub-item for higher indexes, and an opportunity of "None" becomes
		/// null.
		/// </summary>
		void butOpen_Click(object sender, System.EventArgs e)
		{
			this.m_alQuoteArchiveBaseList = new CommonLibrary.Quotation.QuoteArchiveBaseList();
            if (listView1.SelectedItems.Count > 0 || this.m_bAllowSelectingNoQuote)
			{
				foreach (ListViewItem lvi in listView1.SelectedItems)
				{
					//tag can be null if it is an error message
					if (lvi.Tag == null)
						return;

					//It is possible that a Extend search might not have the Quote ID
                    QuoteArchiveBase qab = (QuoteArchiveBase)lvi.Tag;
					
                    m_alQuoteArchiveBaseList.Add(qab);

                    if (this.m_eSearchContext == ParadigmPlus.WebCommon.QuoteSearchContext.Projects)
                    {
                        if (this.m_iProjectNameIndex == 0)
                        {
                            this.ProjectName = lvi.Text;
                        }
                        else if (this.m_iProjectNameIndex > 0)
                        {
                            this.ProjectName = lvi.SubItems[this.m_iProjectNameIndex].Text;
                        }
                        if (this.m_iOpportunityIDIndex == 0)
                        {
                            this.OpportunityID = lvi.Text;
                        }
                        else if (this.m_iOpportunityIDIndex > 0)
                        {
                            this.OpportunityID = lvi.SubItems[this.m_iOpportunityIDIndex].Text;
                        }

                        if (this.OpportunityID == "None")
                        {
                            this.OpportunityID = null;
                        }
                       
                    }
				}

				// Import only if the result is from a server
                this.bImportQuote = this.IsUsingWebService && this.IsWebServiceEnable;

                // Fire the QuotesOpened event if the event handling has been implemented.
                if(this.QuotesOpened != null)
                    this.QuotesOpened();
			}
		}

		/// <summary>
		/// The designer turns AutoCheck off, so this handler toggles the box itself. Confirmation
		/// is asked only when the list holds real rows; an empty list or the lone no-result row
		/// toggles without asking. Cancelling puts the box back from IsUsingWebService. Afterwards
		/// the archive box is enabled only while server search is checked, and cleared otherwise.
		/// </summary>
		private void ckxServer_Click(object sender, System.EventArgs e)
		{
			bool bDoAction = false;
			bool bIsEmpty = true;

			if (listView1.Items.Count == 0)
			{
				bIsEmpty = false;
				bDoAction = true;
			}
			else if (listView1.Items.Count == 1 && listView1.Items[0].Text.Equals(GeneralUIResources.Strings.NoResultMsg))
			{
				bIsEmpty = false;
				bDoAction = true;
			}

			if (bIsEmpty && (ZALDETIABox.Show(GeneralUIResources.Strings.ThisWillClearYourCurrentSearch, 
				GeneralUIResources.Strings.Paradigm,
				MessageBoxButtons.OKCancel) == DialogResult.OK))
			{
				bDoAction = true;
			}

			if (bDoAction)
			{
				//The checkbox does not check itself so toggle it here
				ckxServer.Checked = !ckxServer.Checked;
                IsUsingWebService = ckxServer.Checked;                
                this.AdvancedSearch.UseWebService = IsUsingWebService;
				// The cache option follows the server choice only for non-manufacturers when
				// caching is allowed and the local cache is enabled.
				if (!IsManufacturer
					&& AppConfig.AllowDataCaching
					&& AppObject.LocalDataAccess.QuoteCacheOptions.Enabled)
				{
					panelUseQuoteCache.Visible = ckxServer.Checked;
					chkUseCache.Checked = ckxServer.Checked;
					m_bUseQuoteCache = ckxServer.Checked;
				}

				// Hide and clear results
				HideResultSet();
				listView1.Items.Clear();
                listView2.Items.Clear();
                // Set default enter button to the Find button
                ParentForm.AcceptButton = butFind;
			}
			else
			{
				ckxServer.Checked = IsUsingWebService;
			}

			//Only enable the archive search button if server is checked
			if (ckxServer.Checked == true)
			{
				checkBoxArchive.Enabled = true;
			}
			else
			{
				checkBoxArchive.Enabled = false;
				checkBoxArchive.Checked = false;
			}
		}

		/// <summary>
		/// Double-clicking a row acts like pressing Open.
		/// </summary>
		private void listView1_DoubleClick(object sender, System.EventArgs e)
		{
			butOpen_Click(sender, e);
		}

        /// <summary>
        /// Dealer systems only. The first selected row's vendor-quote XML, read from the sub-item
        /// DisplayResult tagged, is loaded into a vendor-quote list. "NONE" is shown when it holds
        /// nothing. Each entry lists its vendor name from the dictionary, its quote number ("NA"
        /// when its quote Guid is empty), and its line item count.
        /// </summary>
        private void listView1_SelectedIndexChanged(object sender, EventArgs e)
        {
			if (AppConfig == null || !AppConfig.DealerSystem)
			{
				return;
			}

            if (listView1.SelectedItems.Count <= 0 || listView1.SelectedItems[0].Tag == null)
                return;
            listView2.Items.Clear();
            listView2.BeginUpdate();

			//Get the vendor quotes
			string quoteXML = (string)listView1.SelectedItems[0].SubItems[m_iVendorListLocation].Tag;

			CommonLibrary.Quotation.DealerVendorQuoteList dvql = new CommonLibrary.Quotation.DealerVendorQuoteList();
			dvql.LoadSerialization(quoteXML);

            if (dvql == null || dvql.Count == 0)
            {
                listView2.Items.Add("NONE");
                listView2.EndUpdate();
                return;
            }

			foreach (CommonLibrary.Quotation.DealerVendorQuote dvq in dvql)
			{
				string VendorName = "";
				m_oVendorDictionary.TryGetValue(dvq.VendorID, out VendorName);

				String QuoteNumber = "NA";

				if (dvq.QuoteID != Guid.Empty)
				{
					QuoteNumber = dvq.QuoteNumber;
				}

				ListViewItem right = new ListViewItem(VendorName);
				right.SubItems.Add(QuoteNumber);
				right.SubItems.Add(dvq.LineItemCount.ToString());
				listView2.Items.Add(right);
			}

			listView2.EndUpdate();

            listView2.Sorting = SortOrder.Ascending;
        }

        /// <summary>
        /// First click on a column sorts it ascending, and each further click on the same column
        /// flips the direction. The choice is stored in the user's preferences, a type hint is
        /// picked for number and date columns, and the new sorter is installed, which re-sorts the
        /// list. Column order and widths are saved at the end as well.
        /// </summary>
        private void listView1_ColumnClick(object sender, ColumnClickEventArgs e)
        {
            // Specify the default data type as a string
            // (which is the most common type in the .NET framework).
            System.Type columnDataType = typeof(string);

            // If the user has clicked the same column twice,
            // change the sort order. Otherwise, change the
            // sort column and start with an ascending sort.
            if (e.Column == m_iCurrentClickedColumn)
            {
                if (m_eSortOrder == SortOrder.Ascending)
                {
                    m_eSortOrder = SortOrder.Descending;
                }
                else
                {
                    m_eSortOrder = SortOrder.Ascending;
                }
            }
            else
            {
                m_iCurrentClickedColumn = e.Column;
                m_eSortOrder = SortOrder.Ascending;
            }

            // Set the new sort order for the specified column.
            ListViewExtensions.SetSortIcon(listView1, m_iCurrentClickedColumn, m_eSortOrder);
            AppObject.User.ApplicationPreferences.FormQuoteSearchSortedColumnName = listView1.Columns[m_iCurrentClickedColumn].Text;
            AppObject.User.ApplicationPreferences.FormQuoteSearchSortedColumnOrder = m_eSortOrder.ToString();

            var fieldList = this.AdvancedSearch.ResultObject.FieldsList;
            //Change the sort to accommodate numbers sorting correctly
            if (m_iCurrentClickedColumn < fieldList.Count)
            {
                switch (fieldList[m_iCurrentClickedColumn].FieldName.ToLower())
                {
                    case "quotenumber":
                        columnDataType = typeof(CommonLibrary.Quotation.LineItemMasterComparer);
                        break;
                    case "creationdate":
                    case "lastserverupdate":
                        columnDataType = typeof(DateTime);
                        break;
                }

            }

            // Use a ListViewItemComparer object to sort
            // the ListView items.
            //To sort When Quote Number are Different but do NOT have Revisions in the Quote
            //Number Check the Following Link

            // http://support.microsoft.com/Default.aspx?scid=kb;en-us;319401&Product=win2000
            listView1.ListViewItemSorter = new ListViewItemComparer(m_iCurrentClickedColumn, m_eSortOrder, columnDataType);
            SaveColumnSorting();
        }

        /// <summary>
        /// Compares two list rows by the text of one sub-item using string.Compare, which is
        /// culture-aware. Descending order swaps the arguments, and anything that isn't a
        /// ListViewItem compares as equal.
        /// </summary>
        class ListViewComparer : System.Collections.IComparer
        {
            private int m_iColumnIndex;
            private bool m_bSortAscending;
            private Type m_oColumnType;

            #region Public Methods
            public int ColumnIndex
            {
                get { return m_iColumnIndex; }
                set { m_iColumnIndex = value; }
            }

            public bool SortAscending
            {
                get { return m_bSortAscending; }
                set { m_bSortAscending = value; }
            }

            public System.Type ColumnType
            {
                get { return m_oColumnType; }
                set { m_oColumnType = value; }
            }

            public int Compare(object obj1, object obj2)
            {
                if (!(obj1 is ListViewItem) || !(obj2 is ListViewItem))
                {
                    return 0;
                }

                ListViewItem a = (ListViewItem)obj1;
                ListViewItem b = (ListViewItem)obj2;

                if (m_bSortAscending)
                {
                    return string.Compare(a.SubItems[m_iColumnIndex].Text, b.SubItems[m_iColumnIndex].Text);
                }
                else
                {
                    return string.Compare(b.SubItems[m_iColumnIndex].Text, a.SubItems[m_iColumnIndex].Text);
                }
            }
            #endregion
        }

		private void chkUseCache_CheckedChanged(object sender, System.EventArgs e)
		{
			m_bUseQuoteCache = chkUseCache.Checked;
		}

        /// <summary>
        /// Enter in any editor's combo box moves focus to Find and runs the search, so the edit is
        /// committed before PerformSearch reads the fields.
        /// </summary>
        private void activeComboBox_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode.Equals(Keys.Enter))
            {
                this.butFind.Focus();
                butFind_Click(sender, e);
            }
        }

		/// <summary>
		/// Entering the general editor makes Find the default button again, since DisplayResult
		/// hands that role to Open.
		/// </summary>
		private void propControl1_Enter(object sender, EventArgs e)
		{
            ParentForm.AcceptButton = butFind;
		}

		/// <summary>
		/// Switching archive mode changes which fields may appear. The current editor values are
		/// saved under the shared label, the editors are rebuilt by ResetSearch, the values are
		/// loaded back into the new items, and RestoreAllSearchCriteria writes them into the
		/// cleared search object. The tabs are then adjusted to the new mode.
		/// </summary>
		private void checkBoxArchive_CheckedChanged(object sender, EventArgs e)
		{
			//Save on property control before doing a reset
			//to take search filters from form again after reset.
            propControlGeneral.SaveCategoryValues(m_sPropCategoryItemLabel);
            propControlShipping.SaveCategoryValues(m_sPropCategoryItemLabel);
            propControlBilling.SaveCategoryValues(m_sPropCategoryItemLabel);

			ResetSearch();

            propControlGeneral.LoadCategoryValues(m_sPropCategoryItemLabel);
            propControlShipping.LoadCategoryValues(m_sPropCategoryItemLabel);
            propControlBilling.LoadCategoryValues(m_sPropCategoryItemLabel);

			RestoreAllSearchCriteria();

			//Disable is soldto search
			if (AppConfig.EnableSoldToSearch.Count > 0 )
			{
				// With sold-to search, the address tab is detached in archive mode and re-attached
				// otherwise.
				if (checkBoxArchive.Checked == true)
				{
					tpAddress.Parent = null;
				}
				else
				{
					tpAddress.Parent = tabControl1;
				}
			}
			else
			{
				if (checkBoxArchive.Checked == true)
				{
					tabControl1.Controls.Remove(tpBilling);
					tabControl1.Controls.Remove(tpShipping);
				}
				else
				{
                    // Without sold-to search, the shipping and billing tabs come back only when
                    // the schema and address-filter settings allow them. Controls.Add places them
                    // after the existing tabs.
                    if (this.AppObject.AppConfig.SwitchToLatestDBSchemaVersion && this.AppObject.AppConfig.DisplayFindQuoteAddressFilters)
					{
						tabControl1.Controls.Add(tpBilling);
						tabControl1.Controls.Add(tpShipping);
					}
				}
			}
		}

        /// <summary>
        /// Closes the parent dialog with OK, the same result an opened quote may give, so
        /// NewQuoteSelected is how hosts tell the two apart.
        /// </summary>
        private void buttonNewQuote_Click(object sender, EventArgs e)
        {
            this.NewQuoteSelected = true;
            this.ParentForm.DialogResult = DialogResult.OK;
        }

        /// <summary>
        /// Puts the columns back in their created order, sizes them to their headers, and saves
        /// that as the user's layout.
        /// </summary>
        private void resetSearchResultsColumnsToolStripMenuItem_Click(object sender, EventArgs e)
        {
            listView1.BeginUpdate();
            for (int i = 0; i < listView1.Columns.Count; ++i)
            {
                listView1.Columns[i].DisplayIndex = i;
            }
            listView1.AutoResizeColumns(ColumnHeaderAutoResizeStyle.HeaderSize);
            listView1.EndUpdate();
            SaveColumnSorting();
        }
		#endregion




	}
}
