/*
 * Hosts a user control that builds line-item search criteria from a field list, runs the search,
 * and hands back the quote and line-item-master IDs of the rows the user picks. Initialize sets up
 * the search object, loaded from a configured assembly or else the base implementation. It then
 * builds one property entry per searchable, visible field and one grid column per result field. As
 * the user edits an entry, OnPropChangedMe converts the answer into the form the search uses and
 * stores it on the matching field, found through a GUID that the entry and the field share. Find
 * runs the search on those values and binds the first table; Open, a double-click or Enter copies
 * the selected rows' IDs into the lists and raises QuotesOpened, while Cancel raises
 * SearchCanceled.
 */
#region Directives
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using ZALDETIA.AdvancedSearch;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.AdvancedSearch;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Quotation;
using DorroTo.PropControl;
using ZALDETIA.IDataAccess;
using WeltaRia;
using WeltaRia.WebCommon;
using ZALDETIA.GeneralUI.GeneralUIResources;
#endregion

namespace ZALDETIA.GeneralUI
{
    /// <summary>
    /// Provides a UI to search line items.  By default, nothing is selected,
    /// but this can be easily overridden.
    /// </summary>
    public partial class LineItemSearch : UserControl
    {
        #region Member Variables
        /// <summary>
        /// Last DataSet returned by the search object; null until the first search, and only its
        /// first table is ever bound or cleared.
        /// </summary>
        DataSet m_oResults;
        /// <summary>
        /// Line-item-master IDs collected by btnOpen_Click, kept free of duplicates; created in
        /// Initialize, so the property returns null before then.
        /// </summary>
        List<Guid> m_alSelectedLIMs;
        List<Guid> m_alSelectedQuotes;
        ZALDETIA.ApplicationObject.clsApplicationObject m_oAppObject;
        ZALDETIA.ApplicationConfiguration.clsApplicationConfiguration m_oAppConfig;
        ZALDETIA.User.clsUser m_oUser;
        IAdvancedLineItemSearch m_oAdvancedLineItemSearch;
        ZALDETIA.IDataAccess.IDataAccess m_oDataAccess;
        /// <summary>
        /// Clients loaded while the property control is built; kept so OnPropChangedMe can turn a
        /// chosen client name back into its ID.
        /// </summary>
        NameGUIDList m_alClients;
        /// <summary>
        /// Users loaded while the property control is built; kept so OnPropChangedMe can turn a
        /// chosen user name back into its user ID.
        /// </summary>
        UserDataMgtList m_alUsers;
        /// <summary>
        /// Read in Initialize, DoSearch and the selection and Open handlers: when true, Open stays
        /// enabled with no row selected and may raise QuotesOpened with the lists unchanged.
        /// </summary>
        bool m_bAllowSelectingNoQuote;
        /// <summary>
        /// Read only when the quote-status drop list is built, so it must be set before Initialize
        /// or before a reset to take effect.
        /// </summary>
        QuoteSearchContext m_eSearchContext;
        #endregion

        #region Events
        public delegate void OnSearchCanceled();
        /// <summary>
        /// Raised by the Cancel button; because that button's DialogResult is Cancel, a modal
        /// parent form also closes on the same click.
        /// </summary>
        public event OnSearchCanceled SearchCanceled;
        public delegate void OnOpenQuotes();
        /// <summary>
        /// Raised after the selected IDs have been added, so a handler can read QuoteGuids and
        /// SelectedLineItemMaster straight away.
        /// </summary>
        public event OnOpenQuotes QuotesOpened;
        #endregion

        #region Constructors and Deconstructors
        public LineItemSearch()
        {
            InitializeComponent();
        }
        #endregion

        #region Properties
        /// <summary>
        /// Quote IDs gathered from every Open click since Initialize; nothing here empties the list
        /// between clicks.
        /// </summary>
        public List<Guid> QuoteGuids
        {
            get
            {
                return m_alSelectedQuotes;
            }
        }

        public List<Guid> SelectedLineItemMaster
        {
            get
            {
                return m_alSelectedLIMs;
            }
        }

        /// <summary>
        /// Permits the search to select multiple line items at a time.  By
        /// default, only one line item will be allowed.
        /// </summary>
        public bool AllowMultipleLineSelect
        {
            get
            {
                return grdvResults.MultiSelect;
            }
            set
            {
                grdvResults.MultiSelect = value;
            }
        }

        /// <summary>
        /// Permits the user to alter the text on the Accept button.
        /// </summary>
        public string AcceptButtonText
        {
            // A null or empty value is ignored, so the button keeps its resource text.
            set
            {
                if (!string.IsNullOrEmpty(value))
                {
                    btnOpen.Text = value;
                }
            }
        }

        /// <summary>
        /// Allows a user to select no quote.  By default, the "Open" button
        /// will be disabled if no quote is selected.
        /// </summary>
        public bool AllowSelectingNoQuote
        {
            // Only the backing field is set; the Open button state is first applied from it inside
            // Initialize, so set this beforehand.
            set
            {
                m_bAllowSelectingNoQuote = value;
            }
        }

        public QuoteSearchContext SearchContext
        {
            set
            {
                m_eSearchContext = value;
            }
        }
        #endregion

        #region Methods
        /// <summary>
        /// Initializes your control.  This must be called first and only once
        /// per user control.
        /// </summary>
        /// <param name="DataAccess">Your data access object</param>
        /// <param name="AppObject">Your application object</param>
        public void Initialize(ZALDETIA.IDataAccess.IDataAccess DataAccess, ApplicationObject.clsApplicationObject AppObject)
        {
            // The steps run in a fixed order: the search object must exist and be initialized
            // before its field list is read to build the property entries and grid columns.
            m_alSelectedLIMs = new List<Guid>();
            m_alSelectedQuotes = new List<Guid>();
            m_oDataAccess = DataAccess;
            m_oAppObject = AppObject;
            m_oAppConfig = m_oAppObject.AppConfig;
            m_oUser = m_oAppObject.User;
            InitializeAdvancedLineItemSearchObject();
            m_oAdvancedLineItemSearch.InitializeLineItemSearch();
            InitializePropControl(false);
            InitializeDataGridViewColumns();
            // Open starts disabled unless selecting no quote is allowed; the selection handler
            // enables it once a row is picked.
            btnOpen.Enabled = m_bAllowSelectingNoQuote;
            // Makes Find the parent's accept button whenever the criteria area gets focus, undoing
            // the switch to Open made on row selection.
            this.propctlSearch.Enter += new EventHandler(propctlSearch_Enter);
        }
        /// <summary>
        /// Exposes the Find button so the host can, for example, make it a form's accept button.
        /// </summary>
        public Button FindButton
        {
            get
            {
                return this.btnFind;
            }
        }

        /// <summary>
        /// Picks the search implementation: when both the assembly and class names are configured,
        /// the class is created by reflection with the application object and its remote SQL access
        /// as constructor arguments.
        /// </summary>
        private void InitializeAdvancedLineItemSearchObject()
        {
            bool bUseBase = true;
            if (m_oAppConfig.AdvancedSearchAssembly.Length > 0 &&
                m_oAppConfig.AdvancedLineItemSearchClass.Length > 0)
            {
                try
                {
                    string strAssemblyName = m_oAppConfig.AdvancedSearchAssembly;
                    string strClassName = m_oAppConfig.AdvancedLineItemSearchClass;
                    Assembly oAssembly = Assembly.Load(strAssemblyName);
                    if (oAssembly != null)
                    {
                        object[] oArguments = { m_oAppObject, m_oAppObject.RemoteDataAccessSQL };
                        // The class name is matched ignoring case; CreateInstance returns null
                        // when no such type exists, and a type that does not implement the
                        // interface makes the cast throw, which the catch below handles.
                        m_oAdvancedLineItemSearch = (IAdvancedLineItemSearch)oAssembly.CreateInstance(strClassName, true, BindingFlags.Default, null, oArguments, null, null);

                        if (m_oAdvancedLineItemSearch != null)
                        {
                            bUseBase = false;
                        }
                        else
                        {
                            bUseBase = true;
                        }
                    }

                }
                catch
                {
                    // Any failure, such as an assembly that cannot be loaded or a constructor that
                    // throws, falls back to the base search rather than stopping Initialize.
                    bUseBase = true;
                }
            }

            if (bUseBase)
            {
                m_oAdvancedLineItemSearch = new BaseAdvancedLineItemSearch(m_oAppObject, m_oAppObject.RemoteDataAccessSQL);
            }
        }

        /// <summary>
        /// Adds one column per result field after the three columns made in the designer, so bound
        /// data appears under each field's header text.
        /// </summary>
        private void InitializeDataGridViewColumns()
        {
            FieldList alFields = m_oAdvancedLineItemSearch.LineItemSearchFields.FieldsList;
            for (int i = 0; i < alFields.Count; i++)
            {
                Field oField = (Field)alFields[i];
                switch (oField.ResultType)
                {
                    // Fields marked NotVisible still get a column, hidden, so their values stay
                    // bound to the grid rows without being shown.
                    case ResultFieldType.NotVisible:
                    case ResultFieldType.Visible:
                        DataGridViewTextBoxColumn oColumn = new DataGridViewTextBoxColumn();
                        // The column binds to the alias when there is one, otherwise to the field
                        // name; for an empty alias and a field name of X, DataPropertyName is X
                        // and the column name is colX.
                        oColumn.DataPropertyName = oField.Alias.Length > 0 ? oField.Alias : oField.FieldName;
                        oColumn.HeaderText = oField.DisplayText;
                        oColumn.Width = 100;
                        oColumn.Name = "col" + oColumn.DataPropertyName;
                        oColumn.ReadOnly = true;
                        oColumn.Resizable = DataGridViewTriState.True;
                        oColumn.Visible = oField.ResultType == ResultFieldType.Visible;
                        // A non-empty ResultCellStyle is used as a .NET format string for the
                        // column's cells, and null cells stay blank.
                        if (oField.ResultCellStyle.Length > 0)
                        {
                            DataGridViewCellStyle oCellStyle = new DataGridViewCellStyle();
                            oCellStyle.Format = oField.ResultCellStyle;
                            oCellStyle.NullValue = null;
                            oColumn.DefaultCellStyle = oCellStyle;
                        }
                        grdvResults.Columns.Add(oColumn);
                        break;
                    case ResultFieldType.VisibleCheckbox:
                        DataGridViewCheckBoxColumn oCheckColumn = new DataGridViewCheckBoxColumn();
                        oCheckColumn.DataPropertyName = oField.Alias.Length > 0 ? oField.Alias : oField.FieldName;
                        oCheckColumn.HeaderText = oField.DisplayText;
                        oCheckColumn.Width = 100;
                        oCheckColumn.Name = "col" + oCheckColumn.DataPropertyName;
                        oCheckColumn.ReadOnly = true;
                        oCheckColumn.Resizable = DataGridViewTriState.True;
                        oCheckColumn.Visible = true;
                        grdvResults.Columns.Add(oCheckColumn);
                        break;
                    // Comparison fields, like any other unlisted result type, get no column at
                    // all.
                    case ResultFieldType.Comparison:
                        break;
                    default:
                        break;
                }
            }

            grdvResults.Update();
        }

        /// <summary>
        /// Initializes the property control.  Expects a boolean that specifies
        /// whether all the search values should be reset.
        /// </summary>
        /// <param name="ResetValues"></param>
        private void InitializePropControl(bool ResetValues)
        {
            FieldList alFields = m_oAdvancedLineItemSearch.LineItemSearchFields.FieldsList;

            // Clearing first lets this run again on every reset without piling up entries.
            propctlSearch.ClearMe();
            propctlSearch.SetupStyle(false);
            // Removing before adding keeps exactly one handler attached: the designer already
            // subscribes OnPropChangedMe once, and each later call would otherwise add another.
            propctlSearch.PropertyChanged -= new PropControl.OnPropertyChangeHandler(OnPropChangedMe);
            propctlSearch.PropertyChanged += new PropControl.OnPropertyChangeHandler(OnPropChangedMe);
            // Same remove-then-add pattern, so Enter in the combo box starts one search rather
            // than one per reset.
            propctlSearch.ActiveComboBox.KeyDown -= new KeyEventHandler(activeComboBox_KeyDown);
            propctlSearch.ActiveComboBox.KeyDown += new KeyEventHandler(activeComboBox_KeyDown);

            Guid guidCategory = propctlSearch.AddCategory("Search Fields");
            PropAttributeItem oItem = null;
            for (int i = 0; i < alFields.Count; i++)
            {
                Field oField = (Field)alFields[i];
                // A reset blanks every field's value, including fields that are not shown, so no
                // stale criteria reach the next search.
                if (ResetValues)
                {
                    oField.Value = string.Empty;
                }

                // Only fields that are both searchable and visible get an entry; the rest keep
                // whatever value they hold.
                if (oField.Searchable && oField.Visible)
                {
                    switch (oField.FieldType)
                    {
                        case FieldType.DateTimeRange:
                            oItem = new PropAttributeItem(oField.DisplayText, "");
                            oItem.Type = PropAttributeType.DateTimeRange;
                            // A fresh GUID per entry is also stored on the field; OnPropChangedMe
                            // relies on it to find the field through GetField, and a reset issues
                            // new GUIDs.
                            oItem.ID = Guid.NewGuid();
                            oField.ID = oItem.ID;
                            oItem.Values.Add(DateTime.Now);
                            propctlSearch.AddCategoryAttribute(guidCategory, ref oItem);
                            break;
                        case FieldType.Integer:
                            oItem = new PropAttributeItem(oField.DisplayText, "");
                            oItem.Type = PropAttributeType.EditText;
                            oItem.ID = Guid.NewGuid();
                            oField.ID = oItem.ID;
                            propctlSearch.AddCategoryAttribute(guidCategory, ref oItem);
                            break;
                        case FieldType.DropDownTrueFalse:
                            oItem = new PropAttributeItem(oField.DisplayText, "");
                            oItem.Type = PropAttributeType.DropList;
                            oItem.ID = Guid.NewGuid();
                            oField.ID = oItem.ID;
                            // The leading empty choice lets the user clear the filter;
                            // OnPropChangedMe turns it into an empty value.
                            oItem.Values.Add("");
                            oItem.Values.Add("Yes");
                            oItem.Values.Add("No");
                            propctlSearch.AddCategoryAttribute(guidCategory, ref oItem);
                            break;
                        // Both kinds show True and False, but only InverseBoolean is converted to
                        // 1 or 0 in OnPropChangedMe; an OrdersOnlyInverseBool answer is stored as
                        // the text chosen.
                        case FieldType.InverseBoolean:
                        case FieldType.OrdersOnlyInverseBool:
                            oItem = new PropAttributeItem(oField.DisplayText, "");
                            oItem.Type = PropAttributeType.DropList;
                            oItem.ID = Guid.NewGuid();
                            oField.ID = oItem.ID;
                            oItem.Values.Add("");
                            oItem.Values.Add("True");
                            oItem.Values.Add("False");
                            propctlSearch.AddCategoryAttribute(guidCategory, ref oItem);
                            break;
                        case FieldType.DropDownClient:
                            oItem = new PropAttributeItem(oField.DisplayText, "");

                            // A free text box is used only for a manufacturer user when the config
                            // does not ask for clients to be loaded; in every other case a
                            // drop-down is shown.
                            if (!m_oUser.Manufacturer || m_oAppConfig.LoadClientsForQuoteSearch)
                            {
                                oItem.Type = PropAttributeType.DropDown;
                            }
                            else
                            {
                                oItem.Type = PropAttributeType.EditText;
                            }

                            oItem.ID = Guid.NewGuid();
                            oField.ID = oItem.ID;
                            // The list is cached in the field so OnPropChangedMe can map the
                            // chosen name to an ID; with a null or empty list the entry gets no
                            // choices.
                            m_alClients = m_oAdvancedLineItemSearch.ClientsForSearch;
                            if (m_alClients != null && m_alClients.Count > 0)
                            {
                                oItem.Values.Add("");
                                for (int j = 0; j < m_alClients.Count; j++)
                                {
                                    NameGUID oClient = m_alClients[j];
                                    oItem.Values.Add(oClient.Name);
                                    oItem.Tag = oClient;
                                }
                            }
                            propctlSearch.AddCategoryAttribute(guidCategory, ref oItem);
                            break;
                        case FieldType.DropDownUser:
                            oItem = new PropAttributeItem(oField.DisplayText, "");

                            // Same rule as for clients: a manufacturer user gets a text box unless
                            // the config asks for users to be loaded.
                            if (!m_oUser.Manufacturer || m_oAppConfig.LoadUsersForQuoteSearch)
                            {
                                oItem.Type = PropAttributeType.DropDown;
                            }
                            else
                            {
                                oItem.Type = PropAttributeType.EditText;
                            }

                            oItem.ID = Guid.NewGuid();
                            oField.ID = oItem.ID;

                            m_alUsers = m_oAdvancedLineItemSearch.UsersForSearch;
                            if (m_alUsers != null && m_alUsers.Count > 0)
                            {
                                oItem.Values.Add("");
                                for (int j = 0; j < m_alUsers.Count; j++)
                                {
                                    UserDataMgt oUser = (UserDataMgt)m_alUsers[j];
                                    oItem.Values.Add(oUser.UserName);
                                    oItem.Tag = oUser;
                                }
                            }
                            propctlSearch.AddCategoryAttribute(guidCategory, ref oItem);
                            break;
                        case FieldType.DropDownEnum:
                            // An enum field with no enum type gets no entry at all.
                            if (oField.EnumType != null)
                            {
                                oItem = new PropAttributeItem(oField.DisplayText, "");
                                oItem.Type = PropAttributeType.DropList;
                                oItem.ID = Guid.NewGuid();
                                oField.ID = oItem.ID;
                                oItem.Values.Add("");

                                if (oField.EnumType == typeof(QuoteStatus))
                                {
                                    switch (m_eSearchContext)
                                    {
                                        // For exports the only choice is SpecialOrder, already
                                        // chosen and locked; the field value is set here directly
                                        // in numeric form, the same form OnPropChangedMe would
                                        // store, so the search filters on it even if the user
                                        // never touches the entry.
                                        case QuoteSearchContext.Exports:
                                            //Special Order
                                            oItem.Values.Clear();
                                            oItem.Values.Add(QuoteStatus.SpecialOrder.ToString());
                                            oItem.Attribute = oItem.Values[0].ToString();
                                            oItem.Locked = true;
                                            oField.Value = QuoteStatus.SpecialOrder.ToString("D");
                                            break;
                                        default:
                                            // Users holding this security right see a fixed status
                                            // list, with templates added only when enabled;
                                            // everyone else gets the longer list below, shaped by
                                            // config flags and rights.
                                            if (m_oAppObject.User.ValidateSecurity("ElvovioQuoteStatusValues"))
                                            {
                                                //Pending
                                                oItem.Values.Add(QuoteStatus.PENDING.ToString());
                                                //PO Requested
                                                oItem.Values.Add(QuoteStatus.POrequested.ToString());
                                                //Order Approval Failed
                                                oItem.Values.Add(QuoteStatus.OrderApprovalFailed.ToString());
                                                //Order Approved
                                                oItem.Values.Add(QuoteStatus.OrderApproved.ToString());
                                                //Order Approval Bypassed
                                                oItem.Values.Add(QuoteStatus.InternalApprovalBypassed.ToString());
                                                //Order Submitted
                                                oItem.Values.Add(QuoteStatus.Complete.ToString());
                                                //Special Request
                                                oItem.Values.Add(QuoteStatus.SpecialOrder.ToString());

                                                if (m_oAppObject.AppConfig.UseQuoteTemplates)
                                                {
                                                    //Quote Template
                                                    oItem.Values.Add(QuoteStatus.QuoteTemplate.ToString());
                                                }
                                            }
                                            else
                                            {
                                                //Pending
                                                oItem.Values.Add(QuoteStatus.PENDING.ToString());
                                                if (m_oAppObject.AppConfig.CertifyVisible)
                                                {
                                                    //Certify
                                                    oItem.Values.Add(QuoteStatus.InEstimating.ToString());
                                                }
                                                //Assigned For Book
                                                oItem.Values.Add(QuoteStatus.AssignedForBook.ToString());
                                                //Special Order
                                                oItem.Values.Add(QuoteStatus.SpecialOrder.ToString());
                                                if (m_oAppObject.AppConfig.ShowAggregateQuoteStatuses)
                                                {
                                                    //Completing Work
                                                    oItem.Values.Add(QuoteStatus.CompleteingWork.ToString());
                                                    //Ready For PAC (non-FB)
                                                    oItem.Values.Add(QuoteStatus.ReadyForPAC.ToString());
                                                }
                                                //Manufactured
                                                oItem.Values.Add(QuoteStatus.Manufactured.ToString());
                                                //Shipped
                                                oItem.Values.Add(QuoteStatus.Shipped.ToString());
                                                if (m_oAppObject.User.ValidateSecurity("CanFindCustomPrepay"))
                                                {
                                                    //Custom Prepay
                                                    oItem.Values.Add(QuoteStatus.CustomPrepay.ToString());
                                                }
                                                if (m_oAppObject.AppConfig.UseQuoteTemplates)
                                                {
                                                    //QTI - Quotes Templates
                                                    oItem.Values.Add(QuoteStatus.QuoteTemplate.ToString());
                                                }
                                                if (m_oAppObject.AppConfig.SpecialOrder && m_oAppObject.User.ValidateSecurity("EngineerQuote"))
                                                {
                                                    //In Engineering
                                                    oItem.Values.Add(QuoteStatus.InEngineering.ToString());
                                                }
                                                if (m_oAppObject.AppConfig.EnableQuoteVerificationQueue || m_oAppObject.AppConfig.DealerSystem || m_oAppObject.AppConfig.EnableWFQ)
                                                {
                                                    //Ready for Verification
                                                    oItem.Values.Add(QuoteStatus.IncompleteOrderSet.ToString());
                                                }
                                                //Quote Sent (non-FB)
                                                oItem.Values.Add(QuoteStatus.QuoteSent.ToString());
                                                //Job Complete (non-FB)
                                                oItem.Values.Add(QuoteStatus.Complete.ToString());
                                                //Amendment Sent
                                                oItem.Values.Add(QuoteStatus.AmendmentSent.ToString());
                                            }
                                            break;
                                    }
                                }
                                else
                                {
                                    // Any other enum lists all its names after the empty choice;
                                    // OnPropChangedMe parses the chosen name back into its numeric
                                    // value.
                                    oItem.Values.AddRange(Enum.GetNames(oField.EnumType));
                                }
                                propctlSearch.AddCategoryAttribute(guidCategory, ref oItem);
                            }
                            break;
                        default:
                            oItem = new PropAttributeItem(oField.DisplayText, "");
                            oItem.Type = PropAttributeType.EditText;
                            oItem.ID = Guid.NewGuid();
                            oField.ID = oItem.ID;
                            propctlSearch.AddCategoryAttribute(guidCategory, ref oItem);
                            break;
                    }
                }
            }

            // Called once after all entries are added so the control shows them together.
            propctlSearch.UpdateMe();
        }

        /// <summary>
        /// Clears criteria and field values, empties the current results table in place so the grid
        /// shows no rows, and makes Find the accept button again; a parent form is required.
        /// </summary>
        private void ResetSearch()
        {
            InitializePropControl(true);
            if (m_oResults != null && m_oResults.Tables.Count > 0)
            {
                m_oResults.Tables[0].Rows.Clear();
            }
            this.ParentForm.AcceptButton = btnFind;
        }

        /// <summary>
        /// Runs the search on the values already stored on the fields and binds the first returned
        /// table; an empty DataSet only shows a message, leaving the grid bound to the previous
        /// results.
        /// </summary>
        private void DoSearch()
        {
            Cursor = Cursors.WaitCursor;
            // Open is disabled again because the rows about to be bound have not been selected
            // yet.
            btnOpen.Enabled = m_bAllowSelectingNoQuote;
            m_oResults = m_oAdvancedLineItemSearch.GetSearchResults();
            if (m_oResults.Tables.Count > 0)
            {
                grdvResults.DataSource = m_oResults.Tables[0];
            }
            else
            {
                ZALDETIABox.Show(Strings.TheCurrentSearchHasNoResultsToDisplayPleaseTryADifferentSearch, Strings.Information);
            }

            // Turning off header-based sizing once data is bound stops the grid from resizing
            // columns again on later changes.
            grdvResults.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None;
            Cursor = Cursors.Default;
        }
        #endregion

        #region Event Handlers
        private void btnCancel_Click(object sender, EventArgs e)
        {
            if (SearchCanceled != null)
            {
                SearchCanceled();
            }
        }

        /// <summary>
        /// Asks for confirmation first, since a reset discards both the criteria and the results
        /// shown.
        /// </summary>
        private void btnNewSearch_Click(object sender, EventArgs e)
        {
            if (ZALDETIABox.Show(Strings.ThisWillClearYourCurrentSearch, Strings.Paradigm, MessageBoxButtons.OKCancel) == DialogResult.OK)
            {
                ResetSearch();
            }
        }

        /// <summary>
        /// Runs the search straight away when any field holds a non-blank value; with all values
        /// blank it first asks the user, and runs only on Yes.
        /// </summary>
        private void btnFind_Click(object sender, EventArgs e)
        {
            /*
             * Warn the user that they are about to do a search with no parameters.
             */
            FieldList alFields = m_oAdvancedLineItemSearch.LineItemSearchFields.FieldsList;
            bool bAllEmpty = true;

            for (int i = 0; i < alFields.Count; i++)
            {
                Field oField = (Field)alFields[i];
                // A value of only spaces counts as empty, so whitespace-only criteria still
                // trigger the prompt.
                if (oField.Value.Trim().Length != 0)
                {
                    bAllEmpty = false;
                    break;
                }
            }

            if (!bAllEmpty)
            {
                DoSearch();
            }
            else
            {
                ZALDETIAMessageBox oMessage = new ZALDETIAMessageBox("An empty may result a connection time-out, do you still want to continue?", "Warning", MessageBoxButtons.YesNo);
                if (oMessage.ShowDialog(this) == DialogResult.Yes)
                {
                    DoSearch();
                }
            }
        }

        /// <summary>
        /// Header cells report an index of -1, so only double-clicks on data cells open the row.
        /// </summary>
        private void grdvResults_CellDoubleClick(object sender, DataGridViewCellEventArgs e)
        {
            if (e.RowIndex >= 0 && e.ColumnIndex >= 0)
            {
                btnOpen_Click(sender, e);
            }
        }

        /// <summary>
        /// Validates the selection, adds each selected row's quote ID and line-item-master ID to
        /// the lists, then raises QuotesOpened.
        /// </summary>
        private void btnOpen_Click(object sender, EventArgs e)
        {
            if (grdvResults.SelectedRows.Count == 0 && !m_bAllowSelectingNoQuote)
            {
                ZALDETIABox.Show(Strings.YouHaveNotSelectedAnyItemsToImport, Strings.ValidationError);
                return;
            }

            foreach (DataGridViewRow dgvr in grdvResults.SelectedRows)
            {
                // Reads cells through the designer columns bound to QuoteID and LineItemMasterID,
                // so the result table must carry those columns with values that parse as GUIDs.
                Guid quoteID = new Guid(dgvr.Cells[colQuoteID.Name].Value.ToString());
                // Several selected rows may share a quote, so an ID is added only once.
                if (!m_alSelectedQuotes.Contains(quoteID))
                {
                    m_alSelectedQuotes.Add(quoteID);
                }

                Guid limID = new Guid(dgvr.Cells[colLIMID.Name].Value.ToString());
                if (!m_alSelectedLIMs.Contains(limID))
                {
                    m_alSelectedLIMs.Add(limID);
                }
            }

            // With no rows selected and selecting no quote allowed, the event is still raised with
            // the lists as they were.
            if (QuotesOpened != null)
            {
                QuotesOpened();
            }
        }

        /// <summary>
        /// Keeps Open in step with the selection; once a row is chosen, Open becomes the accept
        /// button and takes focus, so Enter opens the selection.
        /// </summary>
        private void grdvResults_SelectionChanged(object sender, EventArgs e)
        {
            if (grdvResults.SelectedRows.Count == 0)
            {
                if (!m_bAllowSelectingNoQuote)
                {
                    btnOpen.Enabled = false;
                }
            }
            else
            {
                btnOpen.Enabled = true;
                this.ParentForm.AcceptButton = btnOpen;
                btnOpen.Focus();
            }
        }

        /// <summary>
        /// Converts the answer the user gave in an entry into the value the search expects and
        /// stores it on the field that shares the entry's GUID; answers for unknown GUIDs are
        /// ignored.
        /// </summary>
        private void OnPropChangedMe(object o, PropChangeEventArgs e)
        {
            string strAnswer = (string)e.Answer;
            PropAttributeItem pai = e.Attribute;
            Field oField = m_oAdvancedLineItemSearch.LineItemSearchFields.GetField(pai.ID);

            if (oField != null)
            {
                /*
                 * If this value is a combo box with true and false, convert it
                 * to a type that we can actually use in a real search.
                 */
                switch (oField.FieldType)
                {
                    case FieldType.DropDownTrueFalse:
                    case FieldType.InverseBoolean:
                        // Matching ignores case, so Yes or TRUE both become "1", No or false
                        // become "0", and the empty choice or any other text becomes empty.
                        switch (strAnswer.ToUpper())
                        {
                            case "TRUE":
                            case "YES":
                                strAnswer = Convert.ToInt32(true).ToString();
                                break;
                            case "FALSE":
                            case "NO":
                                strAnswer = Convert.ToInt32(false).ToString();
                                break;
                            default:
                                strAnswer = string.Empty;
                                break;
                        }
                        break;
                    case FieldType.DropDownClient:
                        // Swaps a matching client name for the client's ID; a typed name with no
                        // match, as from the text box, is stored as entered.
                        for (int i = 0; m_alClients != null && i < m_alClients.Count; i++)
                        {
                            NameGUID oClient = m_alClients[i];
                            if (strAnswer == oClient.Name)
                            {
                                strAnswer = oClient.ID.ToString();
                            }
                        }
                        break;
                    case FieldType.DropDownUser:
                        // Same mapping for users: a matching user name becomes the user ID, any
                        // other text stays as typed.
                        for (int i = 0; m_alUsers != null && i < m_alUsers.Count; i++)
                        {
                            UserDataMgt oUser = (UserDataMgt)m_alUsers[i];
                            if (strAnswer == oUser.UserName)
                            {
                                strAnswer = oUser.UserID.ToString();
                            }
                        }
                        break;
                    case FieldType.DropDownEnum:
                        if (!string.IsNullOrEmpty(strAnswer))
                        {
                            // Enum.Parse turns the chosen name into its value, stored as an
                            // integer string; an empty answer is kept empty so the filter is
                            // cleared.
                            strAnswer = Convert.ToInt32(Enum.Parse(oField.EnumType, strAnswer)).ToString();
                        }
                        break;
                    default:
                        break;
                }

                oField.Value = strAnswer;
            }
        }

        /// <summary>
        /// Copies the selected cells; with full-row selection that means whole rows, in the grid's
        /// clipboard formats.
        /// </summary>
        private void menuItemCopySelected_Click(object sender, EventArgs e)
        {
            Clipboard.SetDataObject(grdvResults.GetClipboardContent());
        }

        /// <summary>
        /// Enter in the property control's active combo box runs a search at once; focus moves to
        /// Find before the search and to Open after it.
        /// </summary>
        private void activeComboBox_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Return)
            {
                btnFind.Focus();
                btnFind_Click(sender, e);
                btnOpen.Focus();
            }
        }

        /// <summary>
        /// Find is made the accept button while the user edits criteria, so Enter searches; a
        /// parent form must exist.
        /// </summary>
        private void propctlSearch_Enter(object sender, EventArgs e)
        {
            this.ParentForm.AcceptButton = btnFind;
        }
        #endregion
    }
}
