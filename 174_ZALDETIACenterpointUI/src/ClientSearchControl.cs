/*
 * A WinForms control that lets a user enter client search criteria in a property grid, fetches
 * matching clients through the programming points object, and lists them in a sortable list view,
 * with sub-accounts indented under their parents. Setting AppObject adjusts the columns from
 * configuration and then builds the criteria grid, so ProgrammingPoints and AppObject must both be
 * set before any search runs. The search button turns the grid rows into a SqlSearchList and a
 * status filter, and the private DoSearch builds the rows and loads them into the list. Selection
 * changes store the chosen client GUID in m_alClientIDs and raise the selection events.
 * ValidateForm and SetDataToCloseForm check and confirm the selection, and can set a quote's
 * parent client from relationships found during searches.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Windows.Forms;

using DorroTo.PropControl;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.ApplicationObject;
using WeltaRia.ProgrammingPoints;

namespace ZALDETIA.CenterpointUI
{
	/// <summary>
	/// Each list item keeps its client GUID in Tag; selection, validation, relationship lookup and
	/// reordering all cast Tag back to Guid.
	/// </summary>
	public class ClientSearchControl : System.Windows.Forms.UserControl
	{
        #region Globals
        /// <summary>
        /// Kept as a field so the column-click handler can find the credit balance column by
        /// reference and sort it as decimal, even after configured columns are inserted before it.
        /// </summary>
        private ColumnHeader columnHeaderCreditBalance;

        // sorting
        private int m_iColumn;
        /// <summary>
        /// Together with m_iColumn this holds the sort state. Both start at their defaults (column
        /// 0, SortOrder.None), so the first click on column 0 falls through to Ascending, just as a
        /// first click on any other column does.
        /// </summary>
        private SortOrder m_eSortOrder;
        /// <summary>
        /// Source of the client data set; DoSearch calls it without a null check, so it must be set
        /// before a search.
        /// </summary>
        private AProgrammingPoints m_oProgrammingPoints;
        private clsApplicationObject m_oAppObject;
        private clsQuotation m_oQuote;
        /// <summary>
        /// Rebuilt by each private DoSearch. Disabled clients never enter it, and ReOrderListView
        /// inserts indented child copies into it before it is loaded into the list view.
        /// </summary>
        private List<ListViewItem> m_dlist;
        /// <summary>
        /// Maps a child client ID to its parent client ID. Searches only add entries and keep the
        /// first mapping seen for a child, so the map grows across searches.
        /// </summary>
        private Dictionary<Guid, Guid> m_dctClientRelationships;

        /// <summary>
        /// Raised with the flag true when the selection changes, and with the flag false when
        /// SetDataToCloseForm confirms a single selected client.
        /// </summary>
        public event OnClientSelectedHandler ClientSelected;
        /// <summary>
        /// Raised only from the selection-changed handler, before the other two events.
        /// </summary>
        public event OnClientSelectedHandler ClientSelectedForTemplates;
        public event OnEditClientButtonEnabledOrDisabledHandler EditClientButtonEnabledOrDisabledEvent;

        /// <summary>
        /// isClientSelectedIndexChanged tells handlers whether the call came from a selection
        /// change (true) or from a confirmation (false). A client ID of Guid.Empty means nothing is
        /// selected.
        /// </summary>
        public delegate void OnClientSelectedHandler(Guid clientID, bool isClientSelectedIndexChanged);
        /// <summary>
        /// Raised with false when a search returns no rows or no extra search fields are
        /// configured, and with true or false as the selection is made or cleared.
        /// </summary>
        public delegate void OnEditClientButtonEnabledOrDisabledHandler(bool isEnabled);

        // ClientIDs
        private List<Guid> m_alClientIDs;

        /// <summary>
        /// A random ID generated at construction and given to the status drop list row, so DoSearch
        /// can recognise that row among the grid items. m_gDealerClientTypeID does the same for the
        /// dealer client type row.
        /// </summary>
        private Guid m_gStatusID;
        private Guid m_gDealerClientTypeID;
        private IContainer components;
        private Panel panelTop;
        private PropControl propControlSearch;
        private Panel pnlSearchButton;
        private Button butSearch;
        private ListView listViewClients;
        private ColumnHeader columnHeaderCustomerNumber;
        private ColumnHeader columnHeaderName;
        private ColumnHeader columnHeaderAddress1;
        private ColumnHeader columnHeaderAddress2;
        private ColumnHeader columnHeaderAddress3;
        private ColumnHeader columnHeaderCity;
        private ColumnHeader columnHeaderState;
        private ColumnHeader columnHeaderZip;
        private ColumnHeader columnHeaderPhone;
        private ColumnHeader columnHeaderFax;
        private ColumnHeader columnHeaderComment;
        private Splitter splitterTop;

        #endregion

        #region Constructor
        /// <summary>
        /// Wires the list view events here rather than in the designer code. The control is not
        /// usable until AppObject is set, because that setter builds the search grid.
        /// </summary>
        public ClientSearchControl()
		{
			InitializeComponent();

            this.m_alClientIDs = new List<Guid>();

            this.m_gStatusID = Guid.NewGuid();
            this.m_gDealerClientTypeID = Guid.NewGuid();

            this.m_dctClientRelationships = new Dictionary<Guid, Guid>();

            propControlSearch.SetupStyle(false);

            listViewClients.ColumnClick += new ColumnClickEventHandler(listView1_ColumnClick);
            listViewClients.DoubleClick += new EventHandler(listView1_DoubleClick);
            listViewClients.SelectedIndexChanged += new EventHandler(listViewClients_SelectedIndexChanged);

            this.butSearch.AutoSize = true;
        }
        #endregion

        #region Properties
        /// <summary>
        /// Write-only; it has to be assigned before DoSearch, which calls GetAllClients on it.
        /// </summary>
        public AProgrammingPoints ProgrammingPoints
        {
            set { this.m_oProgrammingPoints = value; }
        }

        /// <summary>
        /// Assigning this does the real setup. It relabels columns from configuration, removes the
        /// credit balance column when it is not displayed, inserts configured extra columns, and
        /// then rebuilds the search grid through InitSearch.
        /// </summary>
        public clsApplicationObject AppObject
        {
            set
            {
                m_oAppObject = value;

                // columnHeaderCustomer used to be hardcoded to "Customer No", we're going to 
                // replace that with the appconfig
                if (m_oAppObject.AppConfig.SystemNameClientSingular != null && m_oAppObject.AppConfig.SystemNameClientSingular != "")
                    columnHeaderCustomerNumber.Text = string.Format(CenterpointUIResources.Strings.ClientNumberLabel, m_oAppObject.AppConfig.SystemNameClientSingular);

                // columnHeaderState used to be hardcoded to "State", we're going to 
                // replace that with the appconfig
                if (m_oAppObject.AppConfig.SystemNameStateName != "")
                    columnHeaderState.Text = m_oAppObject.AppConfig.SystemNameStateName;

                // columnHeaderZip used to be hardcoded to "Zip", we're going to 
                // replace that with the appconfig
                if (m_oAppObject.AppConfig.SystemNameZipName != "")
                    columnHeaderZip.Text = m_oAppObject.AppConfig.SystemNameZipName;

                // remove the credit balance field if it's not enabled
                if (!m_oAppObject.AppConfig.DisplayClientCreditBalance)
                {
                    // The column is found by its exact header text. If no header has that text,
                    // nothing is removed.
                    ColumnHeader chRemove = null;
                    foreach (ColumnHeader oClientSearchColumn in listViewClients.Columns)
                    {
                        // The comparison is on the text the header carries at runtime, which the
                        // designer resources supply.
                        if (oClientSearchColumn.Text == "Credit Balance")
                        {
                            chRemove = oClientSearchColumn;
                            break;
                        }
                    }
                    if (chRemove != null)
                        listViewClients.Columns.Remove(chRemove);
                }

                // add the extra columns
                if (m_oAppObject.AppConfig.ClientSearchConfiguration.ClientSearchFields.Count > 0)
                {
                    
                    // Every ClientSearchColumn value is tried, but only values with a configured
                    // field add a column. ResultOrder is 1-based against the current column count.
                    // With 12 columns, ResultOrder 3 inserts at index 2, while ResultOrder 20, 0
                    // or a negative value appends. Each insert raises the count seen by later
                    // values.
                    foreach (ClientSearchColumn oCSC in Enum.GetValues(typeof(ClientSearchColumn)))
                    {
                        ClientSearchField oCSF = this.m_oAppObject.AppConfig.ClientSearchConfiguration.GetField(oCSC);

                        int iOrder = -1;


                        string sDisplayText = oCSC.ToString();
                        if (oCSF != null)
                        {
                            sDisplayText = oCSF.Name;

                            if (oCSF.ResultOrder <= listViewClients.Columns.Count)
                                iOrder = oCSF.ResultOrder - 1;

                            if (iOrder < 0)
                                listViewClients.Columns.Add(sDisplayText);
                            else
                                listViewClients.Columns.Insert(iOrder, sDisplayText);
                        }


                    }
                }



                // Built after the columns are set, because InitSearch reads the same configuration
                // to label the search rows.
                this.InitSearch();
            }
        }

        /// <summary>
        /// Used by ValidateForm for the brand check and passed to GetAllClients to shape the
        /// search.
        /// </summary>
        public clsQuotation Quote
        {
            get { return this.m_oQuote; }
            set { this.m_oQuote = value; }
        }

        public int SelectedItemCount
        {
            get { return this.listViewClients.SelectedItems.Count; }
        }

        public int ClientCount
        {
            get { return this.listViewClients.Items.Count; }
        }

        /// <summary>
        /// Exposes the live list. SetDataToCloseForm and the selection handler clear and refill
        /// this same object unless a caller replaces it.
        /// </summary>
        public List<Guid> ClientIDs
        {
            get
            {
                return this.m_alClientIDs;
            }
            set
            {
                this.m_alClientIDs = value;
            }
        }
        #endregion

        #region Public Methods
        /// <summary>
        /// Selecting an item raises SelectedIndexChanged, so this also fires the selection events.
        /// </summary>
        public void SelectFirstClient()
        {
            if (this.listViewClients.Items.Count > 0)
                this.listViewClients.Items[0].Selected = true;
        }

        /// <summary>
        /// Selects the first item whose Tag equals the ID and stops. If no item matches, nothing
        /// changes.
        /// </summary>
        public void SelectClient(Guid clientID)
        {
            foreach (ListViewItem oLVI in listViewClients.Items)
            {
                if ((Guid)oLVI.Tag == clientID)
                {
                    oLVI.Selected = true;
                    return;
                }
            }
        }

        /// <summary>
        /// Reading Handle makes the list view create its window handle if it does not have one yet.
        /// </summary>
        public IntPtr ListviewHandle()
        {
            return this.listViewClients.Handle;
        }

        public void SetDataToCloseForm(bool throwEvent)
        {
            this.SetDataToCloseForm(throwEvent, false, null);
        }

        /// <summary>
        /// Write-only. When true, SetDataToCloseForm collects every selected ID instead of handling
        /// a single client.
        /// </summary>
        public bool AllowMultiSelect
        {
            set
            {
                this.listViewClients.MultiSelect = value;
            }
        }

        public void SetDataToCloseForm(bool throwEvent, bool clientDataAlreadySynced)
        {
            this.SetDataToCloseForm(throwEvent, clientDataAlreadySynced, null);
        }

        /// <summary>
        /// Does nothing without a selection, leaving m_alClientIDs as it was. In multi-select mode
        /// it only gathers the selected IDs, with no sync, no quote update and no event. In
        /// single-select mode it stores the one ID, syncs client data for users with the
        /// external-client-search right unless told the data is already synced, and copies a known
        /// parent into the quote.
        /// </summary>
        public void SetDataToCloseForm(bool throwEvent, bool clientDataAlreadySynced, clsQuotation quote)
        {
            if (this.listViewClients.SelectedItems != null && this.listViewClients.SelectedItems.Count > 0)
            {
                if (this.listViewClients.MultiSelect == true)
                {
                    //selected clients will be stored inside m_alClientIDs array
                    m_alClientIDs.Clear();
                    foreach (ListViewItem oLVI in this.listViewClients.SelectedItems)
                        m_alClientIDs.Add((Guid)oLVI.Tag);
                }
                else
                {
                    ListViewItem oLVItem = this.listViewClients.SelectedItems[0];
                    // Any exception from the Tag cast, the sync or the quote update is swallowed.
                    // If the cast fails, the list stays empty and no event is raised. If a later
                    // step fails, the ID is already stored and the event still fires.
                    try
                    {
                        m_alClientIDs.Clear();
                        m_alClientIDs.Add((Guid)oLVItem.Tag);

                        // VISION-9419: for web service clients we need to sync the client data
                        // before we try to use it
                        if (m_oAppObject.User.ValidateSecurity("UseClientSearchForExternalUsers") && !clientDataAlreadySynced)
                            m_oAppObject.SyncClientData(m_alClientIDs[0], true);

                        // update the quote with the client relationship if needed
                        if (quote != null && m_alClientIDs[0] != Guid.Empty && m_dctClientRelationships.ContainsKey(m_alClientIDs[0]))
                            quote.ParentClientID = m_dctClientRelationships[m_alClientIDs[0]];
                    }
                    catch
                    {
                        //The Error will be Raised if the record Selected Value is Null.
                        //Normally for Right Click On the Clients Search Window, if No Current Records exist.
                    }
                    // The event carries only the first stored ID and the flag false, which marks a
                    // confirmation rather than a selection change.
                    if (throwEvent == true && m_alClientIDs.Count > 0)
                        if (this.ClientSelected != null)
                            this.ClientSelected(m_alClientIDs[0], false);
                }
            }
        }

        public bool ValidateForm(bool ShowErrors)
        {
            return this.ValidateForm(ShowErrors, true);
        }

        /// <summary>
        /// Returns false, showing a message only when ShowErrors is true, for an inactive client,
        /// for a client missing one of the quote's brands, or for no selection when configuration
        /// requires one. On success with setData true, it stores the selection through
        /// SetDataToCloseForm without raising ClientSelected.
        /// </summary>
        public bool ValidateForm(bool ShowErrors, bool setData)
        {
            if (this.listViewClients.SelectedItems != null && this.listViewClients.SelectedItems.Count > 0)
            {
                ListViewItem oLVItem = this.listViewClients.SelectedItems[0];
                // LightYellow is the back colour DoSearch gives gray-status clients, so the colour
                // itself marks an inactive client here.
                if (oLVItem.BackColor == Color.LightYellow)
                {
                    if (ShowErrors == true)
                        ZALDETIABox.Show(oLVItem.Text + " - " + oLVItem.SubItems[1].Text + CenterpointUIResources.Strings.IsAnInactiveCustomerPleaseSelectAnActiveCustomerToContinue, CenterpointUIResources.Strings.Warning);
                    return false;
                }

                // checked for valid brands
                if (this.m_oAppObject.AppConfig.BrandFilter == BrandFilterType.BrandFilterType_FilterClientsByDefaultBrand || this.m_oAppObject.AppConfig.BrandFilter == BrandFilterType.BrandFilterType_FilterClientsByAssociatedBrands)
                {
                    // make sure the client and the quote have some brands
                    if (this.m_oQuote != null && this.m_oQuote.BrandIDs.Count > 0 && oLVItem.Tag is Guid)
                    {
                        // make sure the client has these brands
                        if (m_oAppObject.User.ValidateSecurity("UseClientSearchForExternalUsers"))
                        {
                            // The sync has just been done here, so the closing SetDataToCloseForm
                            // call at the end is skipped.
                            setData = false;// setting data twice was causing problems
                            m_oAppObject.SyncClientData((Guid)oLVItem.Tag, true);
                        }

                        // The client's brand IDs are read after any sync, so the check uses the
                        // freshly synced data.
                        List<int> alClientBrandIDs = this.m_oAppObject.DataAccess.GetClientsToBrands((Guid)oLVItem.Tag);
                        foreach (int iQuoteBrandID in m_oQuote.BrandIDs)
                        {
                            // A quote brand ID of 0 is skipped. Any other quote brand the client
                            // lacks fails validation at once. For example, quote brands {0, 5}
                            // pass when the client has {5}.
                            if (iQuoteBrandID != 0 && !alClientBrandIDs.Contains(iQuoteBrandID))
                            {
                                if (ShowErrors == true)
                                    ZALDETIABox.Show(string.Format(CenterpointUIResources.Strings.SomeLinesOnTheCurrentQuoteAreNotCompatibleWithTheSelectedCustomerPleaseSelectADifferentCustomer, m_oAppObject.AppConfig.SystemNameClientSingular), CenterpointUIResources.Strings.InvalidSelection);
                                return false;
                            }
                        }
                    }
                }
            }

            // When configuration removes client selection from the new quote form, an empty
            // selection passes validation.
            if (!this.m_oAppObject.AppConfig.RemoveClientSelectionFromNewQuoteForm)
            {
                if (this.listViewClients.SelectedItems.Count == 0)
                {
                    if (ShowErrors == true)
                        ZALDETIABox.Show(CenterpointUIResources.Strings.PleaseSelectA + this.m_oAppObject.AppConfig.SystemNameClientSingular + CenterpointUIResources.Strings.BeforeContinuing, CenterpointUIResources.Strings.InvalidSelection);
                    return false;
                }
            }

            // setData is true here, so !setData passes false and ClientSelected is not raised. The
            // double-click handler raises it itself.
            if (setData)
                this.SetDataToCloseForm(!setData);

            return true;
        }

        /// <summary>
        /// Converts the grid rows into criteria. The status row only picks the ClientFilter
        /// (ShowActive by default) and is never added as a criterion. A dealer type of NotSpecified
        /// is skipped. Any other row is added only when its text is not blank.
        /// </summary>
        public void DoSearch(bool ShowUI)
        {
            ClientFilter oFilter = ClientFilter.ShowActive;
            // create our search list, we'll reference it later


            SqlSearchList oSearchList = new SqlSearchList();

            
            foreach (PropAttributeItem oSearch in ((PropCategoryItem)propControlSearch.Categories[0]).AttributePropItems)
            {
                // This is the SqlSearch object InitSearch stored in the row's Tag. Its Search
                // value is overwritten in place on each search.
                SqlSearch oSearchFilter = (SqlSearch)oSearch.Tag;
                bool blnAdd = false;

                if (oSearch.ID == m_gStatusID)
                {
                    // try to match the status
                    foreach (ClientFilter oCFValue in Enum.GetValues(typeof(ClientFilter)))
                        if (new EnumUIWrapper<ClientFilter>(oCFValue, CommonLibraryResources.Strings.ResourceManager).ToString() == oSearch.Attribute)
                        {
                            oFilter = oCFValue;
                            break;
                        }
                }
                else if (oSearch.ID == this.m_gDealerClientTypeID)
                {
                    DealerClientType eDCValue = DealerClientTypeStatic.ConvertFromReadableString(oSearch.Attribute);
                    if (eDCValue == DealerClientType.NotSpecified)
                        continue;

                    // The dealer client type is sent as its integer enum value in string form.
                    oSearchFilter.Search = ((int)eDCValue).ToString();
                    blnAdd = true;
                }
                else if (oSearch.Attribute.Trim().Length > 0)
                {
                    // Percent signs are removed and the rest is kept as typed, so "Sm%ith"
                    // searches for "Smith" and surrounding spaces stay.
                    oSearchFilter.Search = oSearch.Attribute.Replace("%", "");
                    blnAdd = true;
                }

                if (blnAdd == true)
                    oSearchList.Add(oSearchFilter);

            }

            
            

            this.DoSearch(oSearchList, oFilter);

        }
        #endregion

        #region Private Methods

        /// <summary>
        /// Clears the grid and rebuilds one category. The fixed rows come in this order: number,
        /// secondary number, name, status, city, state, postal code, phone, then the optional
        /// dealer type, then the configured extra fields. Each row's Tag is a SqlSearch naming the
        /// database field that DoSearch filters on.
        /// </summary>
        private void InitSearch()
        {

            this.propControlSearch.ClearMe();

            PropAttributeItem oPAI;
            SqlSearch oSearch;
            string sCustomer;


            // sCustomer prefixes every row label. The resource word is used when no singular
            // client name is configured.
            if (m_oAppObject.AppConfig.SystemNameClientSingular != null && m_oAppObject.AppConfig.SystemNameClientSingular.Length > 0)
                sCustomer = m_oAppObject.AppConfig.SystemNameClientSingular;
            else
                sCustomer = CenterpointUIResources.Strings.Customer;

            Guid gCategoryID = propControlSearch.AddCategory(CenterpointUIResources.Strings.Search);

            oPAI = new PropAttributeItem(String.Format(CenterpointUIResources.Strings.ClientNumberLabel, sCustomer), "");
            oPAI.Type = PropAttributeType.EditText;
            oPAI.ID = Guid.NewGuid();	// This is redundant, but it ensures the process is the same for all cases
            oSearch = new SqlSearch();
            oSearch.DisplayName = "Customer Number";
            oSearch.FieldName = "IntegrationID";
            oSearch.FieldType = typeof(String);
            oPAI.Tag = oSearch;
            propControlSearch.AddCategoryAttribute(gCategoryID, ref oPAI);

            oPAI = new PropAttributeItem(String.Format(CenterpointUIResources.Strings.SecondaryClientNumberLabel, sCustomer), "");
            oPAI.Type = PropAttributeType.EditText;
            oPAI.ID = Guid.NewGuid();	// This is redundant, but it ensures the process is the same for all cases
            oSearch = new SqlSearch();
            oSearch.DisplayName = "Secondary Customer Number";
            oSearch.FieldName = "IntegrationID2";
            oSearch.FieldType = typeof(String);
            oPAI.Tag = oSearch;
            propControlSearch.AddCategoryAttribute(gCategoryID, ref oPAI);

            oPAI = new PropAttributeItem(String.Format(CenterpointUIResources.Strings.ClientNameLabel, sCustomer), "");
            oPAI.Type = PropAttributeType.EditText;
            oPAI.ID = Guid.NewGuid();	// This is redundant, but it ensures the process is the same for all cases
            oSearch = new SqlSearch();
            oSearch.DisplayName = "Client Name";
            oSearch.FieldName = "ClientName";
            oSearch.FieldType = typeof(String);
            oPAI.Tag = oSearch;
            propControlSearch.AddCategoryAttribute(gCategoryID, ref oPAI);

            // The status row defaults to the ShowActive display string and lists the display
            // string of every ClientFilter value; DoSearch maps the chosen string back to the
            // enum.
            oPAI = new PropAttributeItem(String.Format(CenterpointUIResources.Strings.ClientStatusLabel, sCustomer), new EnumUIWrapper<ClientFilter>(ClientFilter.ShowActive, CommonLibraryResources.Strings.ResourceManager).ToString());
            oPAI.Type = PropAttributeType.DropList;
            // The fixed ID, not a new one, lets DoSearch recognise this row.
            oPAI.ID = m_gStatusID;
            foreach (ClientFilter oCF in Enum.GetValues(typeof(ClientFilter)))
                oPAI.Values.Add(new EnumUIWrapper<ClientFilter>(oCF, CommonLibraryResources.Strings.ResourceManager).ToString());
            oSearch = new SqlSearch();
            oSearch.DisplayName = "customer status";
            oSearch.FieldName = "status";
            oSearch.FieldType = typeof(int);
            oPAI.Tag = oSearch;
            propControlSearch.AddCategoryAttribute(gCategoryID, ref oPAI);

            oPAI = new PropAttributeItem(String.Format(CenterpointUIResources.Strings.ClientCityLabel, sCustomer), "");
            oPAI.Type = PropAttributeType.EditText;
            oPAI.ID = Guid.NewGuid();	// This is redundant, but it ensures the process is the same for all cases
            oSearch = new SqlSearch();
            oSearch.DisplayName = "Client City";
            oSearch.FieldName = "BillCity";
            oSearch.FieldType = typeof(String);
            oPAI.Tag = oSearch;
            propControlSearch.AddCategoryAttribute(gCategoryID, ref oPAI);

            // Uses the configured state name when one is set, otherwise the resource word,
            // matching the state column header set in AppObject.
            if (m_oAppObject.AppConfig.SystemNameStateName != "")
                oPAI = new PropAttributeItem(sCustomer + " " + m_oAppObject.AppConfig.SystemNameStateName, "");
            else
                oPAI = new PropAttributeItem(sCustomer + " " + CenterpointUIResources.Strings.State, "");
            oPAI.Type = PropAttributeType.EditText;
            oPAI.ID = Guid.NewGuid();	// This is redundant, but it ensures the process is the same for all cases
            oSearch = new SqlSearch();
            oSearch.DisplayName = "Client State";
            oSearch.FieldName = "BillState";
            oSearch.FieldType = typeof(String);
            oPAI.Tag = oSearch;
            propControlSearch.AddCategoryAttribute(gCategoryID, ref oPAI);


            if (m_oAppObject.AppConfig.SystemNameZipName != "")
                oPAI = new PropAttributeItem(sCustomer + " " + m_oAppObject.AppConfig.SystemNameZipName, "");
            else
                oPAI = new PropAttributeItem(sCustomer + " " + CenterpointUIResources.Strings.PostalCode, "");
            oPAI.Type = PropAttributeType.EditText;
            oPAI.ID = Guid.NewGuid();	// This is redundant, but it ensures the process is the same for all cases
            oSearch = new SqlSearch();
            oSearch.DisplayName = "Client Postal Code";
            oSearch.FieldName = "BillZip";
            oSearch.FieldType = typeof(String);
            oPAI.Tag = oSearch;
            propControlSearch.AddCategoryAttribute(gCategoryID, ref oPAI);

            oPAI = new PropAttributeItem(String.Format(CenterpointUIResources.Strings.ClientPhoneNumberLabel, sCustomer), "");
            oPAI.Type = PropAttributeType.EditText;
            oPAI.ID = Guid.NewGuid();	// This is redundant, but it ensures the process is the same for all cases
            oSearch = new SqlSearch();
            oSearch.DisplayName = "Client Phone Number";
            oSearch.FieldName = "BillPhone";
            oSearch.FieldType = typeof(String);
            oPAI.Tag = oSearch;
            propControlSearch.AddCategoryAttribute(gCategoryID, ref oPAI);

            // the the dealer and some of the manufacturers have their own versions of the default client
            if (this.m_oAppObject.AppConfig.UseDealerClientType == true)
            {
                oPAI = new PropAttributeItem(String.Format(CenterpointUIResources.Strings.ClientTypeLabel, sCustomer), "");
                oPAI.Type = PropAttributeType.DropList;
                // The fixed ID lets DoSearch convert this row's readable text back to a
                // DealerClientType.
                oPAI.ID = this.m_gDealerClientTypeID;
                foreach (DealerClientType oCF in Enum.GetValues(typeof(DealerClientType)))
                    oPAI.Values.Add(DealerClientTypeStatic.ConvertToReadableString(oCF));
                oSearch = new SqlSearch();
                oSearch.DisplayName = "Dealer Client Type";
                oSearch.FieldName = "DealerClientType";
                oSearch.FieldType = typeof(int);
                oPAI.Tag = oSearch;
                propControlSearch.AddCategoryAttribute(gCategoryID, ref oPAI);
            }


            
            // SearchOrder is 1-based against the rows already in the category. With the 8 fixed
            // rows, SearchOrder 2 inserts at index 1, while 12 or 0 appends. The field name sent
            // to the query is the enum name, not the configured display name.
            if (m_oAppObject.AppConfig.ClientSearchConfiguration.ClientSearchFields.Count > 0)
            {
                foreach (ClientSearchColumn oCSC in Enum.GetValues(typeof(ClientSearchColumn)))
                {
                    ClientSearchField oCSF = this.m_oAppObject.AppConfig.ClientSearchConfiguration.GetField(oCSC);

                    int iOrder = -1;
                    string sControlText = oCSC.ToString();
                    if (oCSF != null)
                    {
                        sControlText = oCSF.Name;
                        if (oCSF.SearchOrder <= ((PropCategoryItem)propControlSearch.Categories[0]).AttributePropItems.Count)
                            iOrder = oCSF.SearchOrder - 1;
                    
                    
                        oPAI = new PropAttributeItem(sCustomer + " " + sControlText, "");
                        oPAI.Type = PropAttributeType.EditText;
                        oPAI.ID = Guid.NewGuid();
                        oSearch = new SqlSearch();
                        oSearch.DisplayName = sControlText;
                        oSearch.FieldName = oCSC.ToString();
                        oSearch.FieldType = typeof(String);
                        oPAI.Tag = oSearch;
                        if (iOrder < 0)
                            propControlSearch.AddCategoryAttribute(gCategoryID, ref oPAI);
                        else
                            propControlSearch.InsertCategoryAttribute(gCategoryID, ref oPAI, iOrder);
                    }
                    
                }
            }
            else
            {
                //there are no rows in search table to show on search. therfore disable the edit client button on search client form
                if (this.EditClientButtonEnabledOrDisabledEvent != null)
                    this.EditClientButtonEnabledOrDisabledEvent(false);
            }

            // The grid shows the new rows only after this call.
            propControlSearch.UpdateMe();
        }

        /// <summary>
        /// Clears the list and rebuilds it from GetAllClients. Sub-items are added in the same
        /// order as the designer columns, with credit balance only when it is displayed. Configured
        /// extras are placed by ResultOrder, and children are regrouped before loading. If the data
        /// set is null or has no tables, the list is left empty and no event is raised.
        /// </summary>
        private void DoSearch(SqlSearchList list, ClientFilter filter)
        {
            Cursor.Current = Cursors.WaitCursor;
            // The sorter is removed before items are added, so the new rows keep the order of
            // m_dlist instead of being sorted as they arrive. The last sort column and direction
            // stay in m_iColumn and m_eSortOrder.
            this.listViewClients.ListViewItemSorter = null;
            this.listViewClients.Items.Clear();

            List<ListViewItemGuid> parentItems = new List<ListViewItemGuid>();
            DataSet oDS = this.m_oProgrammingPoints.GetAllClients(this.m_oAppObject, this.m_oAppObject.User.Manufacturer, filter, list, this.m_oAppObject.AppConfig.ClientsCanHaveSubAccounts, this.m_oQuote);
            this.m_dlist = new List<ListViewItem>();
            bool blnIsChild = false;

            if (oDS != null && oDS.Tables.Count > 0 )
            {
                if(oDS.Tables[0].Rows.Count > 0)
                {
                    // go through the returned rows
                    foreach (DataRow oDR in oDS.Tables[0].Rows)
                    {
                        blnIsChild = false;

                        ListViewItem oLVI = new ListViewItem();
                        oLVI.Tag = oDR["ClientID"];

                        // A row counts as a child only when sub-accounts are enabled and it has a
                        // parent ID. A disabled status later clears this.
                        if (this.m_oAppObject.AppConfig.ClientsCanHaveSubAccounts && !oDR.IsNull("ParentClientID"))
                            blnIsChild = true;

                        // A null IntegrationID leaves the item text empty; the other text columns
                        // get an empty sub-item so the positions stay aligned.
                        if (oDR.IsNull("IntegrationID") == false)
                            oLVI.Text = ((string)oDR["IntegrationID"]).Trim();
                        
                        if (oDR.IsNull("ClientName") == false)
                            oLVI.SubItems.Add(((string)oDR["ClientName"]).Trim());
                        else
                            oLVI.SubItems.Add("");
                        if (oDR.IsNull("BillAddress1") == false)
                            oLVI.SubItems.Add(((string)oDR["BillAddress1"]).Trim());
                        else
                            oLVI.SubItems.Add("");
                        if (oDR.IsNull("BillAddress2") == false)
                            oLVI.SubItems.Add(((string)oDR["BillAddress2"]).Trim());
                        else
                            oLVI.SubItems.Add("");
                        if (oDR.IsNull("BillAddress3") == false)
                            oLVI.SubItems.Add(((string)oDR["BillAddress3"]).Trim());
                        else
                            oLVI.SubItems.Add("");
                        if (oDR.IsNull("BillCity") == false)
                            oLVI.SubItems.Add(((string)oDR["BillCity"]).Trim());
                        else
                            oLVI.SubItems.Add("");
                        if (oDR.IsNull("BillState") == false)
                            oLVI.SubItems.Add(((string)oDR["BillState"]).Trim());
                        else
                            oLVI.SubItems.Add("");
                        if (oDR.IsNull("BillZip") == false)
                            oLVI.SubItems.Add(((string)oDR["BillZip"]).Trim());
                        else
                            oLVI.SubItems.Add("");
                        if (oDR.IsNull("BillPhone") == false)
                            oLVI.SubItems.Add(((string)oDR["BillPhone"]).Trim());
                        else
                            oLVI.SubItems.Add("");
                        if (oDR.IsNull("BillFax") == false)
                            oLVI.SubItems.Add(((string)oDR["BillFax"]).Trim());
                        else
                            oLVI.SubItems.Add("");
                        if (oDR.IsNull("Comment") == false)
                            oLVI.SubItems.Add(((string)oDR["Comment"]).Trim());
                        else
                            oLVI.SubItems.Add("");

                        // Formatted with the current culture's currency format, so 1234.5 shows as
                        // "$1,234.50" under en-US.
                        if (this.m_oAppObject.AppConfig.DisplayClientCreditBalance)
                        {
                            if (oDR.IsNull("CreditBalance") == false)
                                oLVI.SubItems.Add(((decimal)oDR["CreditBalance"]).ToString("C"));
                            else
                                oLVI.SubItems.Add("");
                        }

                        // add extra columns
                        if (this.m_oAppObject.AppConfig.ClientSearchConfiguration.ClientSearchFields.Count > 0)
                        {
                            foreach (ClientSearchColumn oCSC in Enum.GetValues(typeof(ClientSearchColumn)))
                            {
                                ClientSearchField oCSF = this.m_oAppObject.AppConfig.ClientSearchConfiguration.GetField(oCSC);

                                int iOrder = -1;
                                string sDisplayText = string.Empty;
                                if (oCSF != null)
                                {
                                    // The value is taken from the column named after the enum
                                    // value and converted with ToString; a null value gives an
                                    // empty cell.
                                    if (oDR.IsNull(oCSC.ToString()) == false)
                                        sDisplayText = oDR[oCSC.ToString()].ToString();
                             
                                    // ResultOrder is compared with the current sub-item count,
                                    // which counts the item text as index 0. So ResultOrder 2 on
                                    // an item with 11 sub-items inserts at index 1.
                                    if (oCSF != null && oCSF.ResultOrder <= oLVI.SubItems.Count)
                                        iOrder = oCSF.ResultOrder - 1;
                                    
                                    if (iOrder < 0)
                                        oLVI.SubItems.Add(new ListViewItem.ListViewSubItem(oLVI, sDisplayText));
                                    else
                                        oLVI.SubItems.Insert(iOrder, new ListViewItem.ListViewSubItem(oLVI, sDisplayText));
                                }
                            }
                        }

                        oLVI.Tag = oDR["ClientID"];
                        // A null status is treated as enabled.
                        StatusTypes iStatus = StatusTypes.statusEnabled;
                        if (oDR.IsNull("Status") == false)
                            iStatus = (StatusTypes)Convert.ToInt32(oDR["Status"]);
                        // Enabled clients are listed normally. Gray clients are listed in italic
                        // on LightYellow, which ValidateForm rejects. Disabled clients are left
                        // out and are never regrouped as children.
                        switch (iStatus)
                        {
                            case StatusTypes.statusEnabled:
                                this.m_dlist.Add(oLVI);
                                break;
                            case StatusTypes.statusGray:
                                oLVI.BackColor = Color.LightYellow;
                                oLVI.Font = new Font("Microsoft Sans Serif", 7.8f, FontStyle.Italic, GraphicsUnit.Point, ((byte)(0)));
                                this.m_dlist.Add(oLVI);
                                break;
                            case StatusTypes.statusDisabled:
                                blnIsChild = false;
                                break;
                        }

                        // add parents and children
                        if (blnIsChild)
                        {
                            // The parent ID is parsed from the column's string form; the item is
                            // kept with it for ReOrderListView.
                            Guid gParentID = new Guid(oDR["ParentclientID"].ToString());
                            parentItems.Add(new ListViewItemGuid(oLVI, gParentID));

                            Guid gClient = oLVI.Tag != null ? (Guid)oLVI.Tag : Guid.Empty;
                            // An item without a client ID is not recorded, and an existing mapping
                            // for a child is not replaced.
                            if (gClient != Guid.Empty && !this.m_dctClientRelationships.ContainsKey(gClient))
                                this.m_dctClientRelationships.Add(gClient, gParentID);
                        }
                    } // end of row loop

                    // indent sub accounts if needed
                    if (this.m_oAppObject.AppConfig.ClientsCanHaveSubAccounts && parentItems.Count > 0)
                        this.ReOrderListView(parentItems);

                    this.listViewClients.Items.AddRange(this.m_dlist.ToArray());

                    // Selecting the first row fires SelectedIndexChanged, so a successful search
                    // also raises the selection events for that client.
                    if (this.listViewClients.Items.Count > 0)
                        this.listViewClients.Items[0].Selected = true;
                }
                else
                {
                    //there are no rows in search table to show on search. therfore disable the edit client button on search client form
                    if (this.EditClientButtonEnabledOrDisabledEvent != null)
                        this.EditClientButtonEnabledOrDisabledEvent(false);
                }
            }
            
            Cursor.Current = Cursors.Default;
        }

        /// <summary>
        /// Reorders the listview to have the child accounts indented under the parents
        /// </summary>
        /// <param name="alSubItems"></param>
        private void ReOrderListView(List<ListViewItemGuid> alSubItems)
        {
            // For each item in m_dlist, every child pointing at it is cloned, indented and
            // inserted right after it and its earlier children, and the original is queued for
            // removal. For example, [P, C] with C a child of P becomes [P, C', C] and then [P,
            // C']. A child whose parent is not listed keeps its original place, unindented.
            this.listViewClients.BeginUpdate();
            List<ListViewItem> children = new List<ListViewItem>();
            for (int x = 0; x < this.m_dlist.Count; x++)
            {
                ListViewItem oParentLV = (ListViewItem)this.m_dlist[x];
                int iCount = 0;
                int iIndex = this.ChildExists(alSubItems, (Guid)oParentLV.Tag);
                while (iIndex >= 0)
                {
                    iCount++;
                    ListViewItem oChildLV = (ListViewItem)alSubItems[iIndex].LVI.Clone();
                    // SubItems[0] is the item's own text, so the indent goes on the first column.
                    oChildLV.SubItems[0].Text = "       " + oChildLV.SubItems[0].Text;
                    this.m_dlist.Insert(x + iCount, oChildLV);
                    children.Add(alSubItems[iIndex].LVI);
                    alSubItems.RemoveAt(iIndex);

                    iIndex = this.ChildExists(alSubItems, (Guid)oParentLV.Tag);
                }
                // Skips over the clones just inserted so they are not scanned again as parents.
                x += iCount;
            }

            // remove old children
            foreach (ListViewItem oLVI in children)
                this.m_dlist.Remove(oLVI);

            this.listViewClients.EndUpdate();
        }

        /// <summary>
        /// Linear scan that returns the index of the first pending child of the given parent, or -1
        /// when none is left.
        /// </summary>
        private int ChildExists(List<ListViewItemGuid> alSubItems, Guid ParentClientID)
        {
            for (int x = 0; x < alSubItems.Count; x++)
            {
                if (alSubItems[x].ParentClientID == ParentClientID)
                    return x;
            }
            return -1;
        }

        private void listView1_ColumnClick(object sender, ColumnClickEventArgs e)
        {
            // Clicks outside the current column range are ignored.
            if (e.Column < 0 || e.Column >= this.listViewClients.Columns.Count)
                return;

            Type headerType;
            // Customer numbers sort as integers only when configuration marks them numeric, and
            // credit balance sorts as decimal. Every other column, including configured extras,
            // sorts as text.
            if (this.listViewClients.Columns[e.Column] == this.columnHeaderCustomerNumber && this.m_oAppObject.AppConfig.CustomerNumberNumeric)
                headerType = typeof(Int32);
            else if (this.listViewClients.Columns[e.Column] == this.columnHeaderCreditBalance)
                headerType = typeof(decimal);
            else
                headerType = typeof(string);

            // Clicking a new column starts ascending, and clicking the same column again toggles
            // the direction.
            if (e.Column != m_iColumn)
            {
                m_iColumn = e.Column;
                m_eSortOrder = SortOrder.Ascending;
            }
            else if (m_eSortOrder == SortOrder.Ascending)
            {
                m_eSortOrder = SortOrder.Descending;
            }
            else
            {
                m_eSortOrder = SortOrder.Ascending;
            }

            // Assigning a new comparer makes the list view re-sort at once.
            listViewClients.ListViewItemSorter = new ListViewItemComparer(e.Column, m_eSortOrder, headerType);
            
        }

        /// <summary>
        /// Validates with messages shown but without storing data, then confirms through
        /// SetDataToCloseForm, which raises ClientSelected with the flag false.
        /// </summary>
        private void listView1_DoubleClick(object sender, EventArgs e)
        {
            if (!this.ValidateForm(true, false))
                return;

            // set the data and close the form
            this.SetDataToCloseForm(true);

        }

        private void butSearch_Click(object sender, System.EventArgs e)
        {
            this.DoSearch(true);
        }

        /// <summary>
        /// Uses only the first selected item. The events are raised in this order: templates, edit
        /// button, then ClientSelected, each with the flag true. An empty selection clears the
        /// stored IDs, sends Guid.Empty and disables the edit button.
        /// </summary>
        private void listViewClients_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (this.listViewClients.SelectedItems.Count > 0)
            {
                m_alClientIDs.Clear();
                m_alClientIDs.Add((Guid)this.listViewClients.SelectedItems[0].Tag);

                if (this.ClientSelectedForTemplates != null)
                    this.ClientSelectedForTemplates(m_alClientIDs[0], true);

                if (this.EditClientButtonEnabledOrDisabledEvent != null)
                    this.EditClientButtonEnabledOrDisabledEvent(true);

                if (this.ClientSelected != null)
                    this.ClientSelected(m_alClientIDs[0], true);
            }
            else
            {
                m_alClientIDs.Clear();

                if (this.ClientSelectedForTemplates != null)
                    this.ClientSelectedForTemplates(Guid.Empty, true);

                if (this.EditClientButtonEnabledOrDisabledEvent != null)
                    this.EditClientButtonEnabledOrDisabledEvent(false);

                if (this.ClientSelected != null)
                    this.ClientSelected(Guid.Empty, true);
            }
        }

        #endregion

        #region Component Designer generated code
        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				if (components != null) 
					components.Dispose();
			}
			base.Dispose(disposing);
		}

        /// <summary>
        /// The column headers are added here in the order that DoSearch follows when adding
        /// sub-items; their text and layout come from the resource file.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ClientSearchControl));
            this.panelTop = new System.Windows.Forms.Panel();
            this.propControlSearch = new DorroTo.PropControl.PropControl();
            this.pnlSearchButton = new System.Windows.Forms.Panel();
            this.butSearch = new System.Windows.Forms.Button();
            this.listViewClients = new System.Windows.Forms.ListView();
            this.columnHeaderCustomerNumber = new System.Windows.Forms.ColumnHeader();
            this.columnHeaderName = new System.Windows.Forms.ColumnHeader();
            this.columnHeaderAddress1 = new System.Windows.Forms.ColumnHeader();
            this.columnHeaderAddress2 = new System.Windows.Forms.ColumnHeader();
            this.columnHeaderAddress3 = new System.Windows.Forms.ColumnHeader();
            this.columnHeaderCity = new System.Windows.Forms.ColumnHeader();
            this.columnHeaderState = new System.Windows.Forms.ColumnHeader();
            this.columnHeaderZip = new System.Windows.Forms.ColumnHeader();
            this.columnHeaderPhone = new System.Windows.Forms.ColumnHeader();
            this.columnHeaderFax = new System.Windows.Forms.ColumnHeader();
            this.columnHeaderComment = new System.Windows.Forms.ColumnHeader();
            this.columnHeaderCreditBalance = new System.Windows.Forms.ColumnHeader();
            this.splitterTop = new System.Windows.Forms.Splitter();
            this.panelTop.SuspendLayout();
            this.pnlSearchButton.SuspendLayout();
            this.SuspendLayout();
            // 
            // panelTop
            // 
            this.panelTop.Controls.Add(this.propControlSearch);
            resources.ApplyResources(this.panelTop, "panelTop");
            this.panelTop.Name = "panelTop";
            // 
            // propControlSearch
            // 
            this.propControlSearch.AutoAdvanceToAnyProperty = false;
            this.propControlSearch.BackColor = System.Drawing.SystemColors.ControlLightLight;
            resources.ApplyResources(this.propControlSearch, "propControlSearch");
            this.propControlSearch.EnableAutoAdvance = false;
            this.propControlSearch.HelpDisabled = false;
            this.propControlSearch.HideSelection = true;
            this.propControlSearch.Name = "propControlSearch";
            this.propControlSearch.SelectedID = new System.Guid("00000000-0000-0000-0000-000000000000");
            // 
            // pnlSearchButton
            // 
            this.pnlSearchButton.Controls.Add(this.butSearch);
            resources.ApplyResources(this.pnlSearchButton, "pnlSearchButton");
            this.pnlSearchButton.Name = "pnlSearchButton";
            // 
            // butSearch
            // 
            resources.ApplyResources(this.butSearch, "butSearch");
            this.butSearch.Name = "butSearch";
            this.butSearch.Click += new System.EventHandler(this.butSearch_Click);
            // 
            // listViewClients
            // 
            this.listViewClients.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeaderCustomerNumber,
            this.columnHeaderName,
            this.columnHeaderAddress1,
            this.columnHeaderAddress2,
            this.columnHeaderAddress3,
            this.columnHeaderCity,
            this.columnHeaderState,
            this.columnHeaderZip,
            this.columnHeaderPhone,
            this.columnHeaderFax,
            this.columnHeaderComment,
            this.columnHeaderCreditBalance});
            resources.ApplyResources(this.listViewClients, "listViewClients");
            this.listViewClients.FullRowSelect = true;
            this.listViewClients.HideSelection = false;
            this.listViewClients.MultiSelect = false;
            this.listViewClients.Name = "listViewClients";
            this.listViewClients.UseCompatibleStateImageBehavior = false;
            this.listViewClients.View = System.Windows.Forms.View.Details;
            // 
            // columnHeaderCustomerNumber
            // 
            resources.ApplyResources(this.columnHeaderCustomerNumber, "columnHeaderCustomerNumber");
            // 
            // columnHeaderName
            // 
            resources.ApplyResources(this.columnHeaderName, "columnHeaderName");
            // 
            // columnHeaderAddress1
            // 
            resources.ApplyResources(this.columnHeaderAddress1, "columnHeaderAddress1");
            // 
            // columnHeaderAddress2
            // 
            resources.ApplyResources(this.columnHeaderAddress2, "columnHeaderAddress2");
            // 
            // columnHeaderAddress3
            // 
            resources.ApplyResources(this.columnHeaderAddress3, "columnHeaderAddress3");
            // 
            // columnHeaderCity
            // 
            resources.ApplyResources(this.columnHeaderCity, "columnHeaderCity");
            // 
            // columnHeaderState
            // 
            resources.ApplyResources(this.columnHeaderState, "columnHeaderState");
            // 
            // columnHeaderZip
            // 
            resources.ApplyResources(this.columnHeaderZip, "columnHeaderZip");
            // 
            // columnHeaderPhone
            // 
            resources.ApplyResources(this.columnHeaderPhone, "columnHeaderPhone");
            // 
            // columnHeaderFax
            // 
            resources.ApplyResources(this.columnHeaderFax, "columnHeaderFax");
            // 
            // columnHeaderComment
            // 
            resources.ApplyResources(this.columnHeaderComment, "columnHeaderComment");
            // 
            // columnHeaderCreditBalance
            // 
            resources.ApplyResources(this.columnHeaderCreditBalance, "columnHeaderCreditBalance");
            // 
            // splitterTop
            // 
            resources.ApplyResources(this.splitterTop, "splitterTop");
            this.splitterTop.Name = "splitterTop";
            this.splitterTop.TabStop = false;
            // 
            // ClientSearchControl
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.listViewClients);
            this.Controls.Add(this.pnlSearchButton);
            this.Controls.Add(this.splitterTop);
            this.Controls.Add(this.panelTop);
            this.Name = "ClientSearchControl";
            this.panelTop.ResumeLayout(false);
            this.pnlSearchButton.ResumeLayout(false);
            this.ResumeLayout(false);

        }
        #endregion
    }
}
