/*
 * Hosts a quote search screen: the user fills in criteria on two property-control tabs, runs the
 * search through an IAdvancedSearch object, and picks quotes from a list view. Initialize must run
 * once after construction and before any other use, because it creates m_oAdvancedSearch, which
 * every handler reads. Each searchable Field is given the Guid of the editor built for it, which
 * lets edits flow back into the search object's field values. Opening a selection fills QuoteGuids
 * with QuoteArchiveBase items and then raises QuotesOpened. Whether the search goes to the remote
 * server depends on the caller's flag, the FindOnServer right, the manufacturer flag, network
 * availability and the server checkbox.
 */
using System;
using System.Collections;
using System.Reflection;
using System.Windows.Forms;
using System.Collections.Generic;
using System.Drawing;

using WeltaRia;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.AdvancedSearch;
using ZALDETIA.ApplicationObject;
using ZALDETIA.GeneralUI.GeneralUIResources;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.User;
using ZALDETIA.IDataAccess;

namespace ZALDETIA.GeneralUI
{
	public class TQQuoteSearch : System.Windows.Forms.UserControl
	{
        /// <summary>
        /// Raised by btnOpen_Click after QuoteGuids has been rebuilt from the selection, so a
        /// handler can read QuoteGuids and ImportQuote straight away.
        /// </summary>
        public delegate void OnOpenQuotes();
        public event OnOpenQuotes QuotesOpened;

        /// <summary>
        /// Raised only by the Cancel button; nothing in the control is reset before it fires.
        /// </summary>
        public delegate void OnSearchCanceled();
        public event OnSearchCanceled SearchCanceled;

        private ZALDETIA.ApplicationObject.clsApplicationObject m_oAppObject;	
        private ZALDETIA.ApplicationConfiguration.clsApplicationConfiguration m_oAppConfig;
        private ZALDETIA.User.clsUser m_oUser;
		private WeltaRia.IAdvancedSearch m_oAdvancedSearch;
        private ZALDETIA.IDataAccess.IDataAccess m_oDataAccess;

        private DorroTo.PropControl.PropControl GenernalPropctl;
        private System.ComponentModel.IContainer components;
        private Panel pnlButtons;
        private ZALDETIA.CommonLibrary.Quotation.QuoteArchiveBaseList m_alQuoteArchiveBaseList;
        private Button btnFind;
        private Button btnNewSearch;
        private Button btnCancel;
        private bool m_bIsManufacturer = false;

        /// <summary>
        /// Whether server search is permitted, fixed in Initialize; IsUsingWebService is whether
        /// the user currently has the server checkbox ticked.
        /// </summary>
        private bool IsWebServiceEnable = false;
        private bool IsUsingWebService = false;
        /// <summary>
        /// When true, Open stays enabled with no results and opening with nothing selected raises
        /// QuotesOpened with an empty list.
        /// </summary>
        private bool m_bAllowSelectingNoQuote;

        /// <summary>
        /// Column-click sort state; the column starts at 0 and the order at SortOrder.None, so a
        /// first click on column 0 goes to None-not-Ascending and becomes Ascending.
        /// </summary>
        private int m_iCurrentClickedColumn;
        private SortOrder m_eSortOrder;
        private DataGridViewTextBoxColumn dataGridViewTextBoxColumn1;
        private DataGridViewTextBoxColumn dataGridViewTextBoxColumn2;
        private DataGridViewTextBoxColumn dataGridViewTextBoxColumn3;
        private GroupBox gbxResults;
        private Button btnOpen;
        private ListView listView1;
        private TabControl tabControl1;
        private TabPage tabPageGeneral;
        private TabPage tabPageAddress;
        private DorroTo.PropControl.PropControl addressPropCtrl;
        private FlowLayoutPanel flowLayoutPanel1;
        private GroupBox gbSearchLocation;
        private CheckBox cbxServer;

        /// <summary>
        /// Write-only; Initialize reads it to set the starting state of Open, so set it before
        /// calling Initialize.
        /// </summary>
        public bool AllowSelectingNoQuote
        {
            set
            {
                this.m_bAllowSelectingNoQuote = value;
            }
        }

        /// <summary>
        /// Returns the list built by the last Open, or a fresh empty list if Open has not run, so
        /// callers never get null.
        /// </summary>
        public CommonLibrary.Quotation.QuoteArchiveBaseList QuoteGuids
        {
            get
            {
                if (m_alQuoteArchiveBaseList != null)
                {
                    return m_alQuoteArchiveBaseList;
                }

                return new CommonLibrary.Quotation.QuoteArchiveBaseList();
            }
        }
        /// <summary>
        /// Reset to false in Initialize and set on each Open to true only when server search was
        /// both permitted and selected.
        /// </summary>
        public bool ImportQuote { get; set; }

		public TQQuoteSearch() 
		{
			// This call is required by the Windows.Forms Designer.
			InitializeComponent();
		}

		/// <summary>
		/// Order matters here: the web-service flag is computed before the search object is created
		/// because it is passed to its constructor, and the search object must exist before the
		/// checkbox is set, since a change of Checked runs cbxServer_CheckedChanged, which writes
		/// to it.
		/// </summary>
		public void Initialize(IDataAccess.IDataAccess DataAccess, ApplicationObject.clsApplicationObject AppObject, bool isManufacturer, bool allowWebService)
		{
            m_oDataAccess = DataAccess;
			m_oAppObject = AppObject;
			m_oUser = AppObject.User;
			m_oAppConfig = AppObject.AppConfig;
            m_bIsManufacturer = isManufacturer;
			IsUsingWebService = false;
            ImportQuote = false;
            
            // Server search stays disabled unless the caller allows it, the application is not the
            // new version, the user holds FindOnServer and the control is not in manufacturer
            // mode.
            if (allowWebService && !m_oAppObject.NewApplicationVersion)
            {
                IsWebServiceEnable = m_oUser.ValidateSecurity("FindOnServer") && !this.m_bIsManufacturer;
            } 
            // Without a network the checkbox is disabled, but it can still show as visible.
            if(!m_oAppObject.NetworkIsAvailable)
            {
                cbxServer.Enabled = false;
            }
			m_oAdvancedSearch = InitializeAdvancedSearchObject();
			if (IsWebServiceEnable)
			{
				System.Collections.ArrayList alServerList = new System.Collections.ArrayList();
				alServerList.Add(m_oAppConfig.RemoteServer1);
				alServerList.Add(m_oAppConfig.RemoteServer2);
				alServerList.Add(m_oAppConfig.RemoteServer3);
				alServerList.Add(m_oAppConfig.RemoteServer4);
				// The four configured remote servers are passed in this order together with the
				// quote service setting.
				m_oAdvancedSearch.InitializeWebService(alServerList, m_oAppConfig.QuoteService);
			}

			cbxServer.Visible = this.IsWebServiceEnable;
			// In manufacturer mode IsUsingWebService was just set to false, so the box is
			// unchecked.
			if (isManufacturer)
			{
				cbxServer.Checked = this.IsUsingWebService;
			}
			else
			{
                // Adds a network check on top of IsWebServiceEnable: with server search permitted
                // but the network down, the box stays unchecked and the local search is used.
                cbxServer.Checked = this.IsWebServiceEnable && AppObject.NetworkIsAvailable && m_oUser.ValidateSecurity("FindOnServer") && !m_oAppObject.NewApplicationVersion;
				if (cbxServer.Checked)
				{
					IsUsingWebService = true;
					m_oAdvancedSearch.UseWebService = true;
				}
			}

            // With no results yet, Open is usable only when an empty selection is allowed.
            btnOpen.Enabled = m_bAllowSelectingNoQuote;

			m_oAdvancedSearch.InitializeTouchQuote();
            InitializePropControl(false);
			InitializeDataGridViewColumns();
			// Entering the general criteria makes Enter run Find and Esc run Cancel on the hosting
			// form.
			this.GenernalPropctl.Enter += new EventHandler(propctlSearch_Enter);
        }

        /// <summary>
        /// Loads the configured assembly and creates the configured class by name, ignoring case,
        /// passing user ID, manufacturer flag, web-service flag, data access and application object
        /// to its constructor. If either setting is empty, loading throws, or the instance is null,
        /// BaseAdvancedSearch is built with the same five arguments, so the result is never null.
        /// </summary>
        private IAdvancedSearch InitializeAdvancedSearchObject()
        {
            IAdvancedSearch oSearch = null;
            bool bUseBaseAdvancedSearch = true;
            if (m_oAppConfig.AdvancedSearchAssembly.Length > 0 &&
                m_oAppConfig.AdvancedSearchClass.Length > 0)
            {
                try
                {
                    string strAssemblyName = m_oAppConfig.AdvancedSearchAssembly;
                    string strClassName = m_oAppConfig.AdvancedSearchClass; 
                    Assembly oAssembly = System.Reflection.Assembly.Load(strAssemblyName);
                    if (oAssembly != null)
                    {
                        object[] oParams = { m_oUser.UserID, m_bIsManufacturer, this.IsWebServiceEnable, this.m_oDataAccess, m_oAppObject };
                        oSearch = (IAdvancedSearch)oAssembly.CreateInstance(strClassName, true, BindingFlags.Default, null, oParams, null, null);

                        if (oSearch != null)
                        {
                            bUseBaseAdvancedSearch = false;
                        }
                        else
                        {
                            bUseBaseAdvancedSearch = true;
                        }
                    }
                }
                catch (System.Exception e)
                {
					string errmessage = e.Message;
                    bUseBaseAdvancedSearch = true;
                }
            }

            if (bUseBaseAdvancedSearch)
            {
                oSearch = new ZALDETIA.AdvancedSearch.BaseAdvancedSearch(m_oUser.UserID, m_bIsManufacturer, this.IsWebServiceEnable, this.m_oDataAccess, m_oAppObject);
            }
            return oSearch;
        }

        /// <summary>
        /// Uses ParentForm, so the control must be placed on a form before the user can enter the
        /// criteria.
        /// </summary>
        private void propctlSearch_Enter(object sender, System.EventArgs e)
        {
            this.ParentForm.AcceptButton = this.btnFind;
			this.ParentForm.CancelButton = this.btnCancel;
        }

        /// <summary>
        /// Rebuilds both property controls from the search object's field list. Only fields that
        /// are Searchable and typed QuoteSearchResult get an editor; each editor gets a new Guid
        /// that is also written to the Field so OnPropChangedMe can find it. With ResetValues every
        /// field value is blanked except TabletQuoteType.
        /// </summary>
        private void InitializePropControl(bool ResetValues)
		{
			FieldList oFieldList = this.m_oAdvancedSearch.SearchObject.FieldsList;
				this.m_oAdvancedSearch.ShowSearchField();
				
				GenernalPropctl.ClearMe();
				GenernalPropctl.SetupStyle(false);
				GenernalPropctl.PropertyChanged += new DorroTo.PropControl.PropControl.OnPropertyChangeHandler(OnPropChangedMe);
				GenernalPropctl.ActiveComboBox.KeyDown += new KeyEventHandler(this.activeComboBox_KeyDown);
				Guid CategoryGuid = GenernalPropctl.AddCategory("General Fields");
				
				addressPropCtrl.ClearMe();
				addressPropCtrl.SetupStyle(false);
				addressPropCtrl.PropertyChanged += new DorroTo.PropControl.PropControl.OnPropertyChangeHandler(OnPropChangedMe);
				addressPropCtrl.ActiveComboBox.KeyDown += new KeyEventHandler(this.activeComboBox_KeyDown);
				Guid AddressCategory = addressPropCtrl.AddCategory("Address Fields");

				DorroTo.PropControl.PropAttributeItem oNewAttribute = null;
				for (int i = 0; i < oFieldList.Count; i++)
				{
					Field oField = oFieldList[i];

					if (ResetValues)
					{
						// TabletQuoteType is kept because it is a fixed filter, not one the user
						// types.
						if (oField.FieldName != "TabletQuoteType") oField.Value = string.Empty;
					}

					if (oField.Searchable && oField.ResultType == ResultFieldType.QuoteSearchResult)
					{
						switch (oField.FieldType)
						{
							// Date ranges start at the current date and always go on the General
							// tab.
							case FieldType.DateTimeRange:
								oNewAttribute = new DorroTo.PropControl.PropAttributeItem(oField.DisplayText, "");
								oNewAttribute.Type = DorroTo.PropControl.PropAttributeType.DateTimeRange;
								oNewAttribute.ID = System.Guid.NewGuid();
								oField.ID = oNewAttribute.ID;
								oNewAttribute.Values.Add(System.DateTime.Now);
								GenernalPropctl.AddCategoryAttribute(CategoryGuid, ref oNewAttribute);
								break;
							// The first, empty entry means no filter; the other entries are enum
							// names, which OnPropChangedMe turns into their integer values.
							case FieldType.WBCTypeDesc:
								oNewAttribute = new DorroTo.PropControl.PropAttributeItem(oField.DisplayText, "");
								oNewAttribute.Type = DorroTo.PropControl.PropAttributeType.DropList;
								oNewAttribute.ID = System.Guid.NewGuid();
								oField.ID = oNewAttribute.ID;

								oNewAttribute.Values.Add("");
                                oNewAttribute.Values.Add(WBCProductCategory.Tables.ToString());
                                oNewAttribute.Values.Add(WBCProductCategory.Upholstery.ToString());
                                oNewAttribute.Values.Add(WBCProductCategory.Storage.ToString());
                                oNewAttribute.Values.Add(WBCProductCategory.Cs_Chairs.ToString());
                                oNewAttribute.Values.Add(WBCProductCategory.Cs_Tables.ToString());
                                oNewAttribute.Values.Add(WBCProductCategory.Cs_Low_Tdt.ToString());
                                oNewAttribute.Values.Add(WBCProductCategory.Cs_Other_Tdt.ToString());
                                oNewAttribute.Values.Add(WBCProductCategory.SeatingComponents.ToString());
                                oNewAttribute.Values.Add(WBCProductCategory.CSTypeI.ToString());

                                GenernalPropctl.AddCategoryAttribute(CategoryGuid, ref oNewAttribute);
                                break;
							default:
								oNewAttribute = new DorroTo.PropControl.PropAttributeItem(oField.DisplayText, "");
								oNewAttribute.Type = DorroTo.PropControl.PropAttributeType.EditText;
								oNewAttribute.ID = System.Guid.NewGuid();
								oField.ID = oNewAttribute.ID;
								// Free-text fields tagged GeneralFields1 are shown on the Address
								// tab; all other text fields go on the General tab.
								if (oField.FilterTab == ZALDETIA.CommonLibrary.QuoteSearchFilterTabs.GeneralFields1)
									addressPropCtrl.AddCategoryAttribute(AddressCategory, ref oNewAttribute);
								else
									GenernalPropctl.AddCategoryAttribute(CategoryGuid, ref oNewAttribute);

								break;
						} //switch
					} //if
					else
					{
						// The hidden TabletQuoteType field is forced to "1" so it is always part
						// of the query; btnFind_Click ignores it when deciding whether the search
						// is empty.
						if (oField.FieldType == FieldType.EditText && oField.FieldName == "TabletQuoteType")
							oField.Value = "1";
					}
				}
						
			// Both controls are redrawn only once, after all attributes have been added.
			GenernalPropctl.UpdateMe();
			addressPropCtrl.UpdateMe();
		}

		/// <summary>
		/// Adds one list column per visible result field; the width of 8 pixels per character (a
		/// 12-character caption gives 96) is then replaced by the auto-resize to header size below.
		/// </summary>
		private void InitializeDataGridViewColumns()
		{
			FieldList oFieldList = this.m_oAdvancedSearch.ResultObject.FieldsList;
			for (int i = 0; i < oFieldList.Count; i++)
			{
				Field oField = oFieldList[i];
				
				ColumnHeader newHeader = new ColumnHeader();
				newHeader.Text = oField.DisplayText;
				int width = (oField.DisplayText.Length * 8);
				newHeader.Width = width;
				if (oField.Visible)
				{
					this.listView1.Columns.Add(newHeader);
				}
			}

			this.listView1.AutoResizeColumns(ColumnHeaderAutoResizeStyle.HeaderSize);
		}

		/// <summary>
		/// Pressing Enter in a drop-down runs the search at once, with focus moved to Find first.
		/// </summary>
		private void activeComboBox_KeyDown(object sender, KeyEventArgs e)
		{
			if (e.KeyCode == Keys.Enter)
			{
				this.btnFind.Focus();
				this.btnFind_Click(sender, e);
			}
		}

		/// <summary>
		/// Looks up the Field by the edited attribute's Guid and stores the answer, which is cast
		/// to string. For the product-category list the enum name is parsed to its integer and
		/// stored as text; an empty answer stays empty so the filter is cleared.
		/// </summary>
		private void OnPropChangedMe(object o, DorroTo.PropControl.PropChangeEventArgs e)
		{
			string strAnswer = (string)e.Answer;
			DorroTo.PropControl.PropAttributeItem oAttribute = e.Attribute;
			Field oField = m_oAdvancedSearch.SearchObject.GetField(oAttribute.ID);
			if (oField != null)
			{
				if (oField.FieldType == FieldType.WBCTypeDesc && !string.IsNullOrEmpty(strAnswer))
				{
					strAnswer = ((int)Enum.Parse(typeof(WBCProductCategory), strAnswer)).ToString();
				}
				oField.Value = strAnswer;
			}
		}

		private void btnNewSearch_Click(object sender, EventArgs e)
		{
			// Asks for confirmation because the reset wipes every criterion and the result list.
			if (ZALDETIABox.Show(GeneralUIResources.Strings.ThisWillClearYourCurrentSearch, GeneralUIResources.Strings.Paradigm, MessageBoxButtons.OKCancel) == DialogResult.OK)
			{
				ResetSearch();
			}
		}

		/// <summary>
		/// Clears the results and the search object, then rebuilds the editors with reset values
		/// and makes Find the default button again.
		/// </summary>
		private void ResetSearch()
		{
			this.HideResultSet();
			this.listView1.Items.Clear();
			this.m_oAdvancedSearch.ClearSearchObject();
			this.InitializePropControl(true);
			this.ParentForm.AcceptButton = this.btnFind;
		}

		/// <summary>
		/// The search counts as empty when every field other than TabletQuoteType is blank after
		/// trimming; such a search runs only after the user agrees to the time-out warning.
		/// </summary>
		private void btnFind_Click(object sender, EventArgs e)
		{
			bool bAreTheyAllEmpty = true;
			FieldList oFieldList = this.m_oAdvancedSearch.SearchObject.FieldsList;
			for (int i = 0; i < oFieldList.Count; i++)
			{
				Field oField = oFieldList[i];
				if (oField.FieldName != "TabletQuoteType" && oField.Value.Trim().Length != 0)
				{
					bAreTheyAllEmpty = false;
					break;
				}
			}

			if (!bAreTheyAllEmpty)
			{
				DoSearch();
			}
			else
			{
				ZALDETIAMessageBox oConfirm = new ZALDETIAMessageBox("An empty may result a connection time-out, do you still want to continue?", "Warning", MessageBoxButtons.YesNo);
				if (oConfirm.ShowDialog(this) == DialogResult.Yes)
				{
					DoSearch();
				}
			}
		}

		/// <summary>
		/// The search runs on the UI thread, so the "Searching..." row and the wait cursor are what
		/// the user sees while it runs; a null result is shown as an empty list.
		/// </summary>
		private void DoSearch()
		{
			this.Cursor = Cursors.WaitCursor;

			// Display "Searching..." on listview prior to the search
			this.listView1.Items.Clear();
			this.listView1.BeginUpdate();
			ListViewItem oWaitItem = new ListViewItem(new string[]{"Searching..."},
				-1, SystemColors.WindowText, SystemColors.Window,
				new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0))));
			this.listView1.Items.Add(oWaitItem);
			this.listView1.EndUpdate();

			SearchResult oResult = null;
			oResult = m_oAdvancedSearch.DoSearch();
			// Open is enabled here only for a non-empty result; DisplayResult then sets the final
			// state.
			if (oResult != null && oResult.SearchResultList.Count > 0)
			{
				this.btnOpen.Enabled = true;
			}
			else
			{
				ZALDETIABox.Show(GeneralUIResources.Strings.TheCurrentSearchHasNoResultsToDisplayPleaseTryADifferentSearch, GeneralUIResources.Strings.Information);
			}
			this.DisplayResult(oResult != null ? oResult.SearchResultList : new FieldCollectionList());
			this.Cursor = Cursors.Default;
		}

		/// <summary>
		/// Each result row's first field is a Guid string, turned into a QuoteArchiveBase with the
		/// row's archive flag and kept in Tag; the second becomes the row text and the rest become
		/// subitems. A row with fields guid, number and date gives text = number and one subitem =
		/// date.
		/// </summary>
		private void DisplayResult(FieldCollectionList resultList)
		{
			this.listView1.Items.Clear();
			this.listView1.BeginUpdate();
			for (int i = 0; i < resultList.Count; i++)
			{
				ListViewItem oItem = new ListViewItem();
				FieldCollection oFieldCollection = resultList[i];
				FieldList oCurrQuote = oFieldCollection.FieldsList;
				for (int j = 0; j < oCurrQuote.Count; j++)
				{
					if (j == 0)
					{
                        // First item is the guid, stuff it in the tag, don't display it
                        CommonLibrary.Quotation.QuoteArchiveBase oQuote = new CommonLibrary.Quotation.QuoteArchiveBase(new System.Guid(oCurrQuote[j].Value), oFieldCollection.IsFromArchive);
                        oItem.Tag = oQuote;
                    }
                    else if (j == 1)
					{
						oItem.Text = oCurrQuote[j].Value;
					}
					else
					{
						oItem.SubItems.Add(oCurrQuote[j].Value);
					}
				}

				this.listView1.Items.Add(oItem);
			}



			// With results, the first row is selected and Enter now opens. Otherwise a message row
			// without a Tag is added, which btnOpen_Click stops on.
			if (this.listView1.Items.Count > 0)
			{
				ShowResultSet();
				this.ParentForm.AcceptButton = this.btnOpen;
				this.listView1.Focus();
			}
			else
			{
				// Notify user no result found
				listView1.Items.Add(Strings.NoResultMsg);
				HideResultSet();
			}

			this.listView1.EndUpdate();
		}

		/// <summary>
		/// Open stays usable with no results only when an empty selection is allowed.
		/// </summary>
		private void HideResultSet()
		{
			this.btnOpen.Enabled = this.m_bAllowSelectingNoQuote;
		}

		private void ShowResultSet()
		{
			if (this.listView1.Items.Count > 0)
			{
				this.listView1.Select();
				this.listView1.Items[0].Selected = true;
			}

			this.btnOpen.Enabled = true;
		}

		private void btnCancel_Click(object sender, EventArgs e)
		{
			if (SearchCanceled!=null)
			{
				SearchCanceled();
			}
		}

		/// <summary>
		/// Builds a new list on each click, so any earlier selection is dropped. Reaching a row
		/// with no Tag (a message row) leaves at once without raising QuotesOpened, keeping only
		/// items already added.
		/// </summary>
		private void btnOpen_Click(object sender, EventArgs e)
		{
            this.m_alQuoteArchiveBaseList = new ZALDETIA.CommonLibrary.Quotation.QuoteArchiveBaseList();
			if (this.listView1.SelectedItems.Count > 0 || m_bAllowSelectingNoQuote)
			{
				foreach (ListViewItem oItem in this.listView1.SelectedItems)
				{
					if(oItem.Tag == null)
                    {
						return; // We must exit here. The user tried to click on one of the messages about the network connection in the searched results.
                    }
                    CommonLibrary.Quotation.QuoteArchiveBase QuoteArchive = (CommonLibrary.Quotation.QuoteArchiveBase)oItem.Tag;
                    this.m_alQuoteArchiveBaseList.Add(QuoteArchive);
				}
                // ImportQuote is true only if the server checkbox was ticked and server search was
                // permitted.
                this.ImportQuote = IsUsingWebService && IsWebServiceEnable;
                if (QuotesOpened != null)
				{
					QuotesOpened();
				}
			}
			else
            {
                ZALDETIABox.Show(GeneralUIResources.Strings.YouHaveNotSelectedAnyItemsToImport, GeneralUIResources.Strings.ValidationError);
			}
		}

		/// <summary>
		/// Clicking the current column again toggles between ascending and descending; a new column
		/// starts ascending. The column caption and order are saved to the user's preferences, and
		/// the sort type is picked from the result field at the same position: quotenumber uses the
		/// line item comparer type, creationdate uses DateTime, anything else sorts as text.
		/// </summary>
		private void listView1_ColumnClick(object sender, ColumnClickEventArgs e)
		{// Change the sort order
			Type oSortType = typeof(string);

			if (e.Column == m_iCurrentClickedColumn)
			{
				if (m_eSortOrder == SortOrder.Ascending)
					m_eSortOrder = SortOrder.Descending;
				else
					m_eSortOrder = SortOrder.Ascending;
			}
			else
			{
				m_iCurrentClickedColumn = e.Column;
				m_eSortOrder = SortOrder.Ascending;
			}

			this.listView1.SetSortIcon(m_iCurrentClickedColumn, m_eSortOrder);
			m_oAppObject.User.ApplicationPreferences.FormQuoteSearchSortedColumnName = listView1.Columns[m_iCurrentClickedColumn].Text;
			m_oAppObject.User.ApplicationPreferences.FormQuoteSearchSortedColumnOrder = m_eSortOrder.ToString();
            FieldList oFieldList = m_oAdvancedSearch.ResultObject.FieldsList;
			// The clicked index can exceed the result field list, in which case text sorting is
			// kept.
			if (m_iCurrentClickedColumn < oFieldList.Count)
			{
				switch (oFieldList[m_iCurrentClickedColumn].FieldName.ToLower())
				{
					case "quotenumber":
						oSortType = typeof(CommonLibrary.Quotation.LineItemMasterComparer);
						break;
					case "creationdate":
						oSortType = typeof(DateTime);
						break;
				}
			}
			// Set the ListViewItemSorter property to a new ListViewItemComparer
			// object. Setting this property immediately sorts the 
			// ListView using the ListViewItemComparer object.
            this.listView1.ListViewItemSorter = new ListViewItemComparer(m_iCurrentClickedColumn, m_eSortOrder, oSortType);
                        
		}

		/// <summary>
		/// Double-clicking a row acts like Open on the current selection.
		/// </summary>
		private void listView1_DoubleClick(object sender, EventArgs e)
		{
			btnOpen_Click(sender, e);
		}


        /// <summary>
        /// Keeps the local flag and the search object's UseWebService in step with the checkbox.
        /// </summary>
        private void cbxServer_CheckedChanged(object sender, EventArgs e)
        {
            this.IsUsingWebService = cbxServer.Checked;
            m_oAdvancedSearch.UseWebService = this.IsUsingWebService;
        }

        private void TQQuoteSearch_Load(object sender, EventArgs e)
        {
            // When server search is not offered, the whole search-location group is hidden, not
            // just the checkbox.
            if (!this.cbxServer.Visible)
            {
                this.gbSearchLocation.Visible = false;
            }
        }

        /// <summary>
        /// Gives the host access to the Find button.
        /// </summary>
        public Button FindButton
        {
            get { return this.btnFind; }
        }

        #region Component Designer generated code
		/// <summary> 
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			// Only managed components are released, and only when disposing is true.
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		/// <summary> 
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(TQQuoteSearch));
			System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle1 = new System.Windows.Forms.DataGridViewCellStyle();
			this.pnlButtons = new System.Windows.Forms.Panel();
			this.btnFind = new System.Windows.Forms.Button();
			this.btnNewSearch = new System.Windows.Forms.Button();
			this.btnCancel = new System.Windows.Forms.Button();
			this.GenernalPropctl = new DorroTo.PropControl.PropControl();
			this.gbxResults = new System.Windows.Forms.GroupBox();
			this.listView1 = new System.Windows.Forms.ListView();
			this.btnOpen = new System.Windows.Forms.Button();
			this.tabControl1 = new System.Windows.Forms.TabControl();
			this.tabPageGeneral = new System.Windows.Forms.TabPage();
			this.tabPageAddress = new System.Windows.Forms.TabPage();
			this.addressPropCtrl = new DorroTo.PropControl.PropControl();
			this.flowLayoutPanel1 = new System.Windows.Forms.FlowLayoutPanel();
			this.gbSearchLocation = new System.Windows.Forms.GroupBox();
			this.cbxServer = new System.Windows.Forms.CheckBox();
			this.dataGridViewTextBoxColumn1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.dataGridViewTextBoxColumn2 = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.dataGridViewTextBoxColumn3 = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.pnlButtons.SuspendLayout();
			this.gbxResults.SuspendLayout();
			this.tabControl1.SuspendLayout();
			this.tabPageGeneral.SuspendLayout();
			this.tabPageAddress.SuspendLayout();
			this.gbSearchLocation.SuspendLayout();
			this.SuspendLayout();
			// 
			// pnlButtons
			// 
			resources.ApplyResources(this.pnlButtons, "pnlButtons");
			this.pnlButtons.Controls.Add(this.btnFind);
			this.pnlButtons.Controls.Add(this.btnNewSearch);
			this.pnlButtons.Controls.Add(this.btnCancel);
			this.pnlButtons.Name = "pnlButtons";
			// 
			// btnFind
			// 
			resources.ApplyResources(this.btnFind, "btnFind");
			this.btnFind.Name = "btnFind";
			this.btnFind.Click += new System.EventHandler(this.btnFind_Click);
			// 
			// btnNewSearch
			// 
			resources.ApplyResources(this.btnNewSearch, "btnNewSearch");
			this.btnNewSearch.Name = "btnNewSearch";
			this.btnNewSearch.Click += new System.EventHandler(this.btnNewSearch_Click);
			// 
			// btnCancel
			// 
			this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			resources.ApplyResources(this.btnCancel, "btnCancel");
			this.btnCancel.Name = "btnCancel";
			this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
			// 
			// GenernalPropctl
			// 
			this.GenernalPropctl.AutoAdvanceToAnyProperty = false;
			this.GenernalPropctl.BackColor = System.Drawing.SystemColors.ControlLightLight;
			resources.ApplyResources(this.GenernalPropctl, "GenernalPropctl");
			this.GenernalPropctl.EnableAutoAdvance = false;
			this.GenernalPropctl.GoToNextControlOnEnter = false;
			this.GenernalPropctl.HelpDisabled = false;
			this.GenernalPropctl.HideSelection = true;
			this.GenernalPropctl.Name = "GenernalPropctl";
			this.GenernalPropctl.SelectedID = new System.Guid("00000000-0000-0000-0000-000000000000");
			// 
			// gbxResults
			// 
			resources.ApplyResources(this.gbxResults, "gbxResults");
			this.gbxResults.Controls.Add(this.listView1);
			this.gbxResults.Name = "gbxResults";
			this.gbxResults.TabStop = false;
			// 
			// listView1
			// 
			this.listView1.AllowColumnReorder = true;
			this.listView1.Cursor = System.Windows.Forms.Cursors.Arrow;
			resources.ApplyResources(this.listView1, "listView1");
			this.listView1.FullRowSelect = true;
			this.listView1.HideSelection = false;
			this.listView1.Name = "listView1";
			this.listView1.UseCompatibleStateImageBehavior = false;
			this.listView1.View = System.Windows.Forms.View.Details;
			this.listView1.ColumnClick += new System.Windows.Forms.ColumnClickEventHandler(this.listView1_ColumnClick);
			this.listView1.DoubleClick += new System.EventHandler(this.listView1_DoubleClick);
			// 
			// btnOpen
			// 
			resources.ApplyResources(this.btnOpen, "btnOpen");
			this.btnOpen.Name = "btnOpen";
			this.btnOpen.Click += new System.EventHandler(this.btnOpen_Click);
			// 
			// tabControl1
			// 
			resources.ApplyResources(this.tabControl1, "tabControl1");
			this.tabControl1.Controls.Add(this.tabPageGeneral);
			this.tabControl1.Controls.Add(this.tabPageAddress);
			this.tabControl1.Name = "tabControl1";
			this.tabControl1.SelectedIndex = 0;
			// 
			// tabPageGeneral
			// 
			this.tabPageGeneral.Controls.Add(this.GenernalPropctl);
			resources.ApplyResources(this.tabPageGeneral, "tabPageGeneral");
			this.tabPageGeneral.Name = "tabPageGeneral";
			this.tabPageGeneral.UseVisualStyleBackColor = true;
			// 
			// tabPageAddress
			// 
			this.tabPageAddress.Controls.Add(this.addressPropCtrl);
			resources.ApplyResources(this.tabPageAddress, "tabPageAddress");
			this.tabPageAddress.Name = "tabPageAddress";
			this.tabPageAddress.UseVisualStyleBackColor = true;
			// 
			// addressPropCtrl
			// 
			this.addressPropCtrl.AutoAdvanceToAnyProperty = false;
			this.addressPropCtrl.BackColor = System.Drawing.SystemColors.ControlLightLight;
			resources.ApplyResources(this.addressPropCtrl, "addressPropCtrl");
			this.addressPropCtrl.EnableAutoAdvance = false;
			this.addressPropCtrl.GoToNextControlOnEnter = false;
			this.addressPropCtrl.HelpDisabled = false;
			this.addressPropCtrl.HideSelection = true;
			this.addressPropCtrl.Name = "addressPropCtrl";
			this.addressPropCtrl.SelectedID = new System.Guid("00000000-0000-0000-0000-000000000000");
			// 
			// flowLayoutPanel1
			// 
			resources.ApplyResources(this.flowLayoutPanel1, "flowLayoutPanel1");
			this.flowLayoutPanel1.Name = "flowLayoutPanel1";
			// 
			// gbSearchLocation
			// 
			resources.ApplyResources(this.gbSearchLocation, "gbSearchLocation");
			this.gbSearchLocation.Controls.Add(this.cbxServer);
			this.gbSearchLocation.Name = "gbSearchLocation";
			this.gbSearchLocation.TabStop = false;
			// 
			// cbxServer
			// 
			resources.ApplyResources(this.cbxServer, "cbxServer");
			this.cbxServer.Name = "cbxServer";
			this.cbxServer.UseVisualStyleBackColor = true;
			this.cbxServer.CheckedChanged += new System.EventHandler(this.cbxServer_CheckedChanged);
			// 
			// dataGridViewTextBoxColumn1
			// 
			this.dataGridViewTextBoxColumn1.DataPropertyName = "QuoteID";
			resources.ApplyResources(this.dataGridViewTextBoxColumn1, "dataGridViewTextBoxColumn1");
			this.dataGridViewTextBoxColumn1.Name = "dataGridViewTextBoxColumn1";
			this.dataGridViewTextBoxColumn1.ReadOnly = true;
			this.dataGridViewTextBoxColumn1.Resizable = System.Windows.Forms.DataGridViewTriState.True;
			this.dataGridViewTextBoxColumn1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
			// 
			// dataGridViewTextBoxColumn2
			// 
			this.dataGridViewTextBoxColumn2.DataPropertyName = "LineItemMasterID";
			dataGridViewCellStyle1.NullValue = null;
			this.dataGridViewTextBoxColumn2.DefaultCellStyle = dataGridViewCellStyle1;
			resources.ApplyResources(this.dataGridViewTextBoxColumn2, "dataGridViewTextBoxColumn2");
			this.dataGridViewTextBoxColumn2.Name = "dataGridViewTextBoxColumn2";
			this.dataGridViewTextBoxColumn2.ReadOnly = true;
			this.dataGridViewTextBoxColumn2.Resizable = System.Windows.Forms.DataGridViewTriState.True;
			this.dataGridViewTextBoxColumn2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
			// 
			// dataGridViewTextBoxColumn3
			// 
			this.dataGridViewTextBoxColumn3.DataPropertyName = "LineItemID";
			resources.ApplyResources(this.dataGridViewTextBoxColumn3, "dataGridViewTextBoxColumn3");
			this.dataGridViewTextBoxColumn3.Name = "dataGridViewTextBoxColumn3";
			this.dataGridViewTextBoxColumn3.ReadOnly = true;
			this.dataGridViewTextBoxColumn3.Resizable = System.Windows.Forms.DataGridViewTriState.True;
			this.dataGridViewTextBoxColumn3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
			// 
			// TQQuoteSearch
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.gbSearchLocation);
			this.Controls.Add(this.pnlButtons);
			this.Controls.Add(this.tabControl1);
			this.Controls.Add(this.btnOpen);
			this.Controls.Add(this.gbxResults);
			this.Name = "TQQuoteSearch";
			this.Load += new System.EventHandler(this.TQQuoteSearch_Load);
			this.pnlButtons.ResumeLayout(false);
			this.gbxResults.ResumeLayout(false);
			this.tabControl1.ResumeLayout(false);
			this.tabPageGeneral.ResumeLayout(false);
			this.tabPageAddress.ResumeLayout(false);
			this.gbSearchLocation.ResumeLayout(false);
			this.gbSearchLocation.PerformLayout();
			this.ResumeLayout(false);

		}
		#endregion
	}
}
