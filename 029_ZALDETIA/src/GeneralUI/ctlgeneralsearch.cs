/*
 * Collects the general criteria of an advanced quote search in a Windows Forms panel and writes
 * them into the search object's field list. Initialize must run first: it stores the application
 * object, search context and IAdvancedSearch, relabels fields from configuration, resets the date
 * pickers and fills the status, client and user combos. PopulateGeneralSearchFields then maps each
 * control to the field of the same name. It turns combo selections into their DictionaryEntry keys
 * and the two checked date pickers into one range string. ClearFields resets the controls, and the
 * picker event handlers keep the end date no earlier than the start and the two check boxes in
 * step.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using WeltaRia;
using WeltaRia.WebCommon;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.AdvancedSearch;
using ZALDETIA.CommonLibrary.NameValue;

namespace ZALDETIA.GeneralUI
{
    /// <summary>
    /// A general search for Advanced Search
    /// </summary>
    public class ctlGeneralSearch : UserControl
    {
        private IContainer components;
        private Panel pnlGeneralData;
        private TextBox txtQuoteAddress;
        private TextBox txtClientIntegrationID2;
        private TextBox txtClientIntegrationID;
        private TextBox txtQuoteName;
        private TextBox txtProjectName;
        private Label lblUserName;
        private Label lblClientName;
        private Label lblQuoteAddress;
        private Label lblClientIntegrationID2;
        private Label lblClientIntegrationID;
        private Label lblQuoteName;
        private Label lblProjectName;
        private Label lblStatus;
        private TableLayoutPanel tableLayoutPanel1;
        private Label lblCreationDate;
        private TableLayoutPanel tableLayoutPanel3;
        private DateTimePicker dtpStartCreationDate;
        private DateTimePicker dtpEndCreationDate;
        private Label lblTo;
        /// <summary>
        /// Set in Initialize; InitializeStatus reads its configuration and uses its user for
        /// security checks.
        /// </summary>
        private ZALDETIA.ApplicationObject.clsApplicationObject m_oAppObject;
        private ComboBox cboStatus;
        private ComboBox cboClientName;
        private ComboBox cboUserName;
        /// <summary>
        /// Decides in InitializeStatus whether the status list is restricted to a single status.
        /// </summary>
        private QuoteSearchContext m_eSearchContext;
        /// <summary>
        /// Supplies the field list that PopulateGeneralSearchFields writes and the client and user
        /// lists; it is null until Initialize runs.
        /// </summary>
        private IAdvancedSearch m_oAdvancedSearch;

        public ctlGeneralSearch()
        {
            InitializeComponent();
        }

        public void Initialize(clsApplicationObject appObject, QuoteSearchContext searchContext, IAdvancedSearch advancedSearch)
        {
            // The three fields are stored before the Initialize calls below because those methods
            // read them.
            m_oAppObject = appObject;
            m_eSearchContext = searchContext;
            m_oAdvancedSearch = advancedSearch;

            //Update Client Integration ID labels
            if (!string.IsNullOrEmpty(appObject.AppConfig.ClientIntegrationIDSearchName))
            {
                // Each label keeps its designer text unless configuration supplies a non-empty
                // name.
                lblClientIntegrationID.Text = appObject.AppConfig.ClientIntegrationIDSearchName;
            }

            if (!string.IsNullOrEmpty(appObject.AppConfig.ClientIntegrationID2SearchName))
            {
                lblClientIntegrationID2.Text = appObject.AppConfig.ClientIntegrationID2SearchName;
            }

            // Update Client Name label
            if (!string.IsNullOrEmpty(m_oAppObject.AppConfig.SystemNameClientSingular))
            {
                // The localized ClientName string serves as the format, with the configured
                // singular client term as its argument.
                lblClientName.Text = string.Format(GeneralUIResources.Strings.ClientName, m_oAppObject.AppConfig.SystemNameClientSingular);
            }

            //Initialize Date search widgets
            dtpStartCreationDate.CustomFormat = System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern;
            // Start dates are capped at midnight of the current day, so a future start cannot be
            // picked; the end picker gets no maximum here.
            dtpStartCreationDate.MaxDate = DateTime.Today;
            // An unchecked picker means no date filter; a range is sent only when both pickers are
            // checked.
            dtpStartCreationDate.Checked = false;

            dtpEndCreationDate.CustomFormat = System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern;
            dtpEndCreationDate.Checked = false;

            //Initialize Status, Client Names, User Names
            InitializeStatus();
            // Clients and users come from the IAdvancedSearch passed in, not from the application
            // object.
            InitializeClients();
            InitializeUsers();
        }

        /// <summary>
        /// (Re)populates the advanced-search field-values for the General-Search category,
        ///  from the values in the user-input controls.
        /// </summary>
        public void PopulateGeneralSearchFields()
        {
            // Only fields already in the search object's list are filled. A field whose name
            // matches no branch keeps its previous Value, and no field is ever added.
            FieldList oFieldList = m_oAdvancedSearch.SearchObject.FieldsList;
           
            // For the combos, index 0 is the blank row and SelectedIndex is -1 when nothing is
            // selected or the list was never filled. Only indexes above 0 hold a DictionaryEntry,
            // except a status list restricted to one status, whose index 0 holds it.
            // Casting the blank string row would throw InvalidCastException.
            for (int index = 0; index < oFieldList.Count; index++)
            {
                // Example: for a user without ElvovioQuoteStatusValues, row index 2 follows the
                // blank row and the Active row and holds Quoted. Its Key is the int value of
                // QuoteStatus.Quoted, so the field receives that number as a string. With both
                // pickers checked, CreationDate becomes the two short dates joined by " - ".
                Field oField = oFieldList[index];

                // An unselected or blank status is sent as "-1", or as the one status of a
                // restricted list; an unselected client or user is sent as an empty string. The
                // creation date is sent as "<start> - <end>" in the current culture's short date
                // form, and only when both pickers are checked.
                if (oField.FieldName == "Status")
                {
                    // -1 indicates "all statuses" (indexZero)
                    if (cboStatus.SelectedIndex > 0)
                        oField.Value = ((DictionaryEntry)cboStatus.SelectedItem).Key.ToString();
                    else if (cboStatus.Items.Count > 0 && cboStatus.Items[0] is DictionaryEntry)
                        oField.Value = ((DictionaryEntry)cboStatus.Items[0]).Key.ToString();
                    else
                        oField.Value = "-1";
                }

                else if (oField.FieldName == "ProjectName")
                    oField.Value = txtProjectName.Text;

                else if (oField.FieldName == "QuoteName")
                    oField.Value = txtQuoteName.Text;

                else if (oField.FieldName == "ClientIntegrationID")
                    oField.Value = txtClientIntegrationID.Text;

                else if (oField.FieldName == "ClientIntegrationID2")
                    oField.Value = txtClientIntegrationID2.Text;

                else if (oField.FieldName == "QuoteAddress")
                    oField.Value = txtQuoteAddress.Text;

                else if (oField.FieldName == "ClientID")
                {
                    // client name
                    if (cboClientName.SelectedIndex > 0)
                        oField.Value = ((DictionaryEntry)cboClientName.SelectedItem).Key.ToString();
                    else
                        oField.Value = String.Empty;
                }

                else if (oField.FieldName == "UserID")
                {
                    // user name
                    if (cboUserName.SelectedIndex > 0)
                        oField.Value = ((DictionaryEntry)cboUserName.SelectedItem).Key.ToString();
                    else
                        oField.Value = String.Empty;
                }

                else if (oField.FieldName == "CreationDate")
                {
                    // creation date
                    if (dtpStartCreationDate.Checked && dtpEndCreationDate.Checked)
                        oField.Value = String.Format("{0} - {1}", dtpStartCreationDate.Value.ToShortDateString(), dtpEndCreationDate.Value.ToShortDateString());
                    else 
                        oField.Value = String.Empty;
                }
            }
        }

        /// <summary>
        /// Returns the inputs to a no-criteria state but leaves the search field list untouched, so
        /// PopulateGeneralSearchFields must run again for the cleared values to reach the search.
        /// The status combo keeps its items. With SelectedIndex -1, a restricted list still yields
        /// its single status and a general list yields "-1".
        /// </summary>
        public void ClearFields()
        {
            //reset status, clients, and users
            cboStatus.SelectedIndex = -1;

            txtProjectName.Text = String.Empty;
            txtQuoteName.Text = String.Empty;
            txtClientIntegrationID.Text = String.Empty;
            txtClientIntegrationID2.Text = String.Empty;
            txtQuoteAddress.Text = String.Empty;

            // The client and user lists keep their items; with no selection their fields are sent
            // as empty strings.
            cboClientName.SelectedIndex = -1;
            cboUserName.SelectedIndex = -1;

            //reset creation date
            DateTime dtNow = DateTime.Now;
            // MaxDate is set before Value because the earlier cap of midnight would reject a Value
            // later in the day with ArgumentOutOfRangeException.
            dtpStartCreationDate.MaxDate = dtNow;
            dtpStartCreationDate.Value = dtNow;

            // The end minimum rises to the current moment, so earlier end dates are refused until
            // dtpEndCreationDate_Enter lowers the minimum to the start value.
            dtpEndCreationDate.MinDate = DateTime.Now;
            dtpEndCreationDate.Value = DateTime.Now;

            // Unchecking comes after the value assignments and any ValueChanged handlers they
            // trigger, so both pickers finish unchecked and CreationDate is sent empty.
            dtpEndCreationDate.Checked = false;
            dtpStartCreationDate.Checked = false;
        }

        #region Properties

        /// <summary>
        /// These getters return the raw, untrimmed text box contents, independent of the search
        /// field list.
        /// </summary>
        public string ProjectName
        {
            get
            {
                return txtProjectName.Text;
            }
        }

        public string QuoteName
        {
            get
            {
                return txtQuoteName.Text;
            }
        }

        public string ClientIntegrationID
        {
            get
            {
                return txtClientIntegrationID.Text;
            }
        }

        public string ClientIntegrationID2
        {
            get
            {
                return txtClientIntegrationID2.Text;
            }
        }

        public string QuoteAddress
        {
            get
            {
                return txtQuoteAddress.Text;
            }
        }
        #endregion

        #region Combo Box Population
        /// <summary>
        /// Initializes the status combobox according to user seucrity, appConfig and the page being viewed.
        /// <remarks>Quote statuses will show based on visibility or user security. If the ShowQuoteStatusTab is false, the control will not be populated.</remarks>
        /// </summary>
        private void InitializeStatus()
        {
            // With no configuration, or with ShowQuoteStatusTab off, the combo stays empty, and
            // the Status field is later sent as "-1".
            if (m_oAppObject.AppConfig != null)
            {
                if (m_oAppObject.AppConfig.ShowQuoteStatusTab)
                {
                    // DisplayMember makes each DictionaryEntry show its Value text; the selection
                    // code reads the Key directly from the selected item.
                    cboStatus.DisplayMember = "Value";
                    cboStatus.ValueMember = "Key";

                    // The GeneralForOrder and GeneralForDrawingRequest contexts, and users holding
                    // SearchOrderedQuotesOnly, get a single disabled Ordered entry at index 0 with
                    // no blank row. This test runs before the template test, so such a user sees
                    // Ordered even in the quote template context.
                    if (m_eSearchContext == QuoteSearchContext.GeneralForOrder
                        || m_eSearchContext == QuoteSearchContext.GeneralForDrawingRequest
                        || m_oAppObject.User.ValidateSecurity("SearchOrderedQuotesOnly"))
                    {
                        // Clearing first leaves the single entry alone at index 0 even if items
                        // were added before.
                        cboStatus.Items.Clear();
                        cboStatus.Items.Add(new DictionaryEntry((int)QuoteStatus.Ordered, EnumUIStaticLibrary.GetLocalizedName(QuoteStatus.Ordered, CommonLibraryResources.Strings.ResourceManager)));
                        cboStatus.Enabled = false;
                    }
                    else if (m_eSearchContext == QuoteSearchContext.GeneralForQuoteTemplate)
                    {
                        // The quote template context gets the same single, disabled, blank-free
                        // list with QuoteTemplate as its only status.
                        cboStatus.Items.Clear();
                        cboStatus.Items.Add(new DictionaryEntry((int)QuoteStatus.QuoteTemplate, EnumUIStaticLibrary.GetLocalizedName(QuoteStatus.QuoteTemplate, CommonLibraryResources.Strings.ResourceManager)));
                        cboStatus.Enabled = false;
                    }
                    else
                    {
                        // The blank row at index 0 means no status filter; it is a plain string,
                        // not a DictionaryEntry, and this branch appends without clearing.
                        cboStatus.Items.Add(""); // Blank Line
                        // Users with ElvovioQuoteStatusValues get the order-lifecycle statuses;
                        // everyone else gets the general list. The order of the Add calls is the
                        // display order.
                        if (m_oAppObject.User.ValidateSecurity("ElvovioQuoteStatusValues"))
                        {
                            // The Active row uses the int value of QuoteStatus.None as its key and
                            // a resource string as its text, not the localized enum name.
                            cboStatus.Items.Add(new DictionaryEntry((int)QuoteStatus.None, CommonLibraryResources.Strings.ActiveQuoteStatusName));
                            cboStatus.Items.Add(new DictionaryEntry((int)QuoteStatus.OrderConfirmationRejected, EnumUIStaticLibrary.GetLocalizedName(QuoteStatus.OrderConfirmationRejected, CommonLibraryResources.Strings.ResourceManager)));
                            cboStatus.Items.Add(new DictionaryEntry((int)QuoteStatus.OrderConfirmed, EnumUIStaticLibrary.GetLocalizedName(QuoteStatus.OrderConfirmed, CommonLibraryResources.Strings.ResourceManager)));
                            cboStatus.Items.Add(new DictionaryEntry((int)QuoteStatus.OrderAcknowledged, EnumUIStaticLibrary.GetLocalizedName(QuoteStatus.OrderAcknowledged, CommonLibraryResources.Strings.ResourceManager)));
                            cboStatus.Items.Add(new DictionaryEntry((int)QuoteStatus.OrderInvoiced, EnumUIStaticLibrary.GetLocalizedName(QuoteStatus.OrderInvoiced, CommonLibraryResources.Strings.ResourceManager)));
                            cboStatus.Items.Add(new DictionaryEntry((int)QuoteStatus.OrderCanceled, EnumUIStaticLibrary.GetLocalizedName(QuoteStatus.OrderCanceled, CommonLibraryResources.Strings.ResourceManager)));
                            cboStatus.Items.Add(new DictionaryEntry((int)QuoteStatus.Ordered, EnumUIStaticLibrary.GetLocalizedName(QuoteStatus.Ordered, CommonLibraryResources.Strings.ResourceManager)));
                            if (m_oAppObject.AppConfig.UseQuoteTemplates)
                            {
                                cboStatus.Items.Add(new DictionaryEntry((int)QuoteStatus.QuoteTemplate,EnumUIStaticLibrary.GetLocalizedName(QuoteStatus.QuoteTemplate, CommonLibraryResources.Strings.ResourceManager)));
                            }
                        }
                        else
                        {
                            cboStatus.Items.Add(new DictionaryEntry((int)QuoteStatus.None, CommonLibraryResources.Strings.ActiveQuoteStatusName));
                            cboStatus.Items.Add(new DictionaryEntry((int)QuoteStatus.Quoted, EnumUIStaticLibrary.GetLocalizedName(QuoteStatus.Quoted, CommonLibraryResources.Strings.ResourceManager)));
                            cboStatus.Items.Add(new DictionaryEntry((int)QuoteStatus.OrderSubmitted, EnumUIStaticLibrary.GetLocalizedName(QuoteStatus.OrderSubmitted, CommonLibraryResources.Strings.ResourceManager)));
                            cboStatus.Items.Add(new DictionaryEntry((int)QuoteStatus.Ordered, EnumUIStaticLibrary.GetLocalizedName(QuoteStatus.Ordered, CommonLibraryResources.Strings.ResourceManager)));
                            // Shipped and Delivered appear only when aggregate statuses are
                            // configured.
                            if (m_oAppObject.AppConfig.ShowAggregateQuoteStatuses)
                            {
                                cboStatus.Items.Add(new DictionaryEntry((int)QuoteStatus.Shipped, EnumUIStaticLibrary.GetLocalizedName(QuoteStatus.Shipped, CommonLibraryResources.Strings.ResourceManager)));
                                cboStatus.Items.Add(new DictionaryEntry((int)QuoteStatus.Delivered, EnumUIStaticLibrary.GetLocalizedName(QuoteStatus.Delivered, CommonLibraryResources.Strings.ResourceManager)));
                            }
                            cboStatus.Items.Add(new DictionaryEntry((int)QuoteStatus.Expired, EnumUIStaticLibrary.GetLocalizedName(QuoteStatus.Expired, CommonLibraryResources.Strings.ResourceManager)));
                            cboStatus.Items.Add(new DictionaryEntry((int)QuoteStatus.Inactive, EnumUIStaticLibrary.GetLocalizedName(QuoteStatus.Inactive, CommonLibraryResources.Strings.ResourceManager)));

                            // PrepayTaken depends on a user right rather than on configuration.
                            if (m_oAppObject.User.ValidateSecurity("CanFindCustomPrepay"))
                            {
                                cboStatus.Items.Add(new DictionaryEntry((int)QuoteStatus.PrepayTaken, EnumUIStaticLibrary.GetLocalizedName(QuoteStatus.PrepayTaken, CommonLibraryResources.Strings.ResourceManager)));
                            }

                            if (m_oAppObject.AppConfig.UseQuoteTemplates)
                            {
                                cboStatus.Items.Add(new DictionaryEntry((int)QuoteStatus.QuoteTemplate, EnumUIStaticLibrary.GetLocalizedName(QuoteStatus.QuoteTemplate, CommonLibraryResources.Strings.ResourceManager)));
                            }

                            cboStatus.Items.Add(new DictionaryEntry((int)QuoteStatus.OrderConfirmationRejected, EnumUIStaticLibrary.GetLocalizedName(QuoteStatus.OrderConfirmationRejected, CommonLibraryResources.Strings.ResourceManager)));
                            cboStatus.Items.Add(new DictionaryEntry((int)QuoteStatus.OrderRejected, EnumUIStaticLibrary.GetLocalizedName(QuoteStatus.OrderRejected, CommonLibraryResources.Strings.ResourceManager)));
                            cboStatus.Items.Add(new DictionaryEntry((int)QuoteStatus.Canceled, EnumUIStaticLibrary.GetLocalizedName(QuoteStatus.Canceled, CommonLibraryResources.Strings.ResourceManager)));
                            cboStatus.Items.Add(new DictionaryEntry((int)QuoteStatus.OrderCanceled, EnumUIStaticLibrary.GetLocalizedName(QuoteStatus.OrderCanceled, CommonLibraryResources.Strings.ResourceManager)));
                            cboStatus.Items.Add(new DictionaryEntry((int)QuoteStatus.Closed, EnumUIStaticLibrary.GetLocalizedName(QuoteStatus.Closed, CommonLibraryResources.Strings.ResourceManager)));
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Fills the client combo with a blank row followed by one DictionaryEntry per client,
        /// keyed by ID and shown by Name. A null or empty list leaves the combo without even the
        /// blank row, so ClientID is sent as an empty string. Items are appended without clearing.
        /// </summary>
        private void InitializeClients()
        {
            NameGUIDList oClients = m_oAdvancedSearch.Clients;

            if (oClients != null && oClients.Count > 0)
            {
                cboClientName.DisplayMember = "Value";
                cboClientName.ValueMember = "Key";
                // Index 0 is the blank "any client" row, so client entries start at index 1,
                // matching the SelectedIndex > 0 test.
                cboClientName.Items.Add("");

                string strKey = "";
                for (int index = 0; index < oClients.Count; index++)
                {
                    NameGUID curClient = oClients[index];
                    strKey = curClient.Name;
                    cboClientName.Items.Add(new DictionaryEntry(curClient.ID, strKey));
                }
            }
        }

        /// <summary>
        /// Fills the user combo in the same way, with a blank row at index 0 and then entries keyed
        /// by UserID and shown by UserName. A null or empty list leaves the combo empty, and items
        /// are appended without clearing.
        /// </summary>
        private void InitializeUsers()
        {
            UserDataMgtList oUsers = m_oAdvancedSearch.Users;

            if (oUsers != null && oUsers.Count > 0)
            {
                cboUserName.DisplayMember = "Value";
                cboUserName.ValueMember = "Key";
                cboUserName.Items.Add("");

                string strKey = "";
                for (int index = 0; index < oUsers.Count; index++)
                {
                    UserDataMgt curUser = oUsers[index];
                    strKey = curUser.UserName;
                    cboUserName.Items.Add(new DictionaryEntry(curUser.UserID, strKey));
                }
            }
        }


        #endregion

        /// <summary>
        /// When the end picker gets focus, its minimum becomes the current start value, so an end
        /// date before the start cannot be chosen. The bound follows the start only at that moment.
        /// </summary>
        private void dtpEndCreationDate_Enter(object sender, EventArgs e)
        {
            dtpEndCreationDate.MinDate = dtpStartCreationDate.Value;
        }

        /// <summary>
        /// Copies the start picker's Checked state to the end picker on each start ValueChanged,
        /// keeping both checked or both unchecked, as a CreationDate range requires.
        /// </summary>
        private void dtpStartCreationDate_ValueChanged(object sender, EventArgs e)
        {
            dtpEndCreationDate.Checked = dtpStartCreationDate.Checked;
        }

        /// <summary>
        /// The reverse copy, so a change on the end picker sets the start picker's Checked state to
        /// match.
        /// </summary>
        private void dtpEndCreationDate_ValueChanged(object sender, EventArgs e)
        {
            dtpStartCreationDate.Checked = dtpEndCreationDate.Checked;
        }

        /// <summary>
        /// Releases the unmanaged resources used by the System.Windows.Forms.Control and its child controls and optionally releases the managed resources.
        /// </summary>
        /// <param name="disposing">true to release both managed and unmanaged resources; false to release only unmanaged resources.</param>
        protected override void Dispose(bool disposing)
        {
            // components is disposed only on an explicit Dispose and only when it was created; the
            // base call always runs.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code
        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ctlGeneralSearch));
            this.pnlGeneralData = new System.Windows.Forms.Panel();
            this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
            this.lblUserName = new System.Windows.Forms.Label();
            this.lblProjectName = new System.Windows.Forms.Label();
            this.txtQuoteAddress = new System.Windows.Forms.TextBox();
            this.lblClientName = new System.Windows.Forms.Label();
            this.txtProjectName = new System.Windows.Forms.TextBox();
            this.lblQuoteAddress = new System.Windows.Forms.Label();
            this.txtClientIntegrationID2 = new System.Windows.Forms.TextBox();
            this.lblQuoteName = new System.Windows.Forms.Label();
            this.txtClientIntegrationID = new System.Windows.Forms.TextBox();
            this.txtQuoteName = new System.Windows.Forms.TextBox();
            this.lblClientIntegrationID = new System.Windows.Forms.Label();
            this.lblClientIntegrationID2 = new System.Windows.Forms.Label();
            this.lblStatus = new System.Windows.Forms.Label();
            this.lblCreationDate = new System.Windows.Forms.Label();
            this.tableLayoutPanel3 = new System.Windows.Forms.TableLayoutPanel();
            this.dtpStartCreationDate = new System.Windows.Forms.DateTimePicker();
            this.dtpEndCreationDate = new System.Windows.Forms.DateTimePicker();
            this.lblTo = new System.Windows.Forms.Label();
            this.cboStatus = new System.Windows.Forms.ComboBox();
            this.cboClientName = new System.Windows.Forms.ComboBox();
            this.cboUserName = new System.Windows.Forms.ComboBox();
            this.pnlGeneralData.SuspendLayout();
            this.tableLayoutPanel1.SuspendLayout();
            this.tableLayoutPanel3.SuspendLayout();
            this.SuspendLayout();
            this.pnlGeneralData.Controls.Add(this.tableLayoutPanel1);
			resources.ApplyResources(this.pnlGeneralData, "pnlGeneralData");
            this.pnlGeneralData.Name = "pnlGeneralData";
			resources.ApplyResources(this.tableLayoutPanel1, "tableLayoutPanel1");
            this.tableLayoutPanel1.Controls.Add(this.lblUserName, 0, 14);
            this.tableLayoutPanel1.Controls.Add(this.lblProjectName, 0, 2);
            this.tableLayoutPanel1.Controls.Add(this.txtQuoteAddress, 0, 11);
            this.tableLayoutPanel1.Controls.Add(this.lblClientName, 0, 12);
            this.tableLayoutPanel1.Controls.Add(this.txtProjectName, 0, 3);
            this.tableLayoutPanel1.Controls.Add(this.lblQuoteAddress, 0, 10);
            this.tableLayoutPanel1.Controls.Add(this.txtClientIntegrationID2, 0, 9);
            this.tableLayoutPanel1.Controls.Add(this.lblQuoteName, 0, 4);
            this.tableLayoutPanel1.Controls.Add(this.txtClientIntegrationID, 0, 7);
            this.tableLayoutPanel1.Controls.Add(this.txtQuoteName, 0, 5);
            this.tableLayoutPanel1.Controls.Add(this.lblClientIntegrationID, 0, 6);
            this.tableLayoutPanel1.Controls.Add(this.lblClientIntegrationID2, 0, 8);
            this.tableLayoutPanel1.Controls.Add(this.lblStatus, 0, 0);
            this.tableLayoutPanel1.Controls.Add(this.lblCreationDate, 0, 16);
            this.tableLayoutPanel1.Controls.Add(this.tableLayoutPanel3, 0, 17);
            this.tableLayoutPanel1.Controls.Add(this.cboStatus, 0, 1);
            this.tableLayoutPanel1.Controls.Add(this.cboClientName, 0, 13);
            this.tableLayoutPanel1.Controls.Add(this.cboUserName, 0, 15);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
			resources.ApplyResources(this.lblUserName, "lblUserName");
            this.lblUserName.Name = "lblUserName";
			resources.ApplyResources(this.lblProjectName, "lblProjectName");
            this.lblProjectName.Name = "lblProjectName";
			resources.ApplyResources(this.txtQuoteAddress, "txtQuoteAddress");
            this.txtQuoteAddress.Name = "txtQuoteAddress";
			resources.ApplyResources(this.lblClientName, "lblClientName");
            this.lblClientName.Name = "lblClientName";
			resources.ApplyResources(this.txtProjectName, "txtProjectName");
            this.txtProjectName.Name = "txtProjectName";
			resources.ApplyResources(this.lblQuoteAddress, "lblQuoteAddress");
            this.lblQuoteAddress.Name = "lblQuoteAddress";
			resources.ApplyResources(this.txtClientIntegrationID2, "txtClientIntegrationID2");
            this.txtClientIntegrationID2.Name = "txtClientIntegrationID2";
			resources.ApplyResources(this.lblQuoteName, "lblQuoteName");
            this.lblQuoteName.Name = "lblQuoteName";
			resources.ApplyResources(this.txtClientIntegrationID, "txtClientIntegrationID");
            this.txtClientIntegrationID.Name = "txtClientIntegrationID";
			resources.ApplyResources(this.txtQuoteName, "txtQuoteName");
            this.txtQuoteName.Name = "txtQuoteName";
			resources.ApplyResources(this.lblClientIntegrationID, "lblClientIntegrationID");
            this.lblClientIntegrationID.Name = "lblClientIntegrationID";
			resources.ApplyResources(this.lblClientIntegrationID2, "lblClientIntegrationID2");
            this.lblClientIntegrationID2.Name = "lblClientIntegrationID2";
			resources.ApplyResources(this.lblStatus, "lblStatus");
            this.lblStatus.Name = "lblStatus";
			resources.ApplyResources(this.lblCreationDate, "lblCreationDate");
            this.lblCreationDate.Name = "lblCreationDate";
			resources.ApplyResources(this.tableLayoutPanel3, "tableLayoutPanel3");
            this.tableLayoutPanel3.Controls.Add(this.dtpStartCreationDate, 0, 0);
            this.tableLayoutPanel3.Controls.Add(this.dtpEndCreationDate, 2, 0);
            this.tableLayoutPanel3.Controls.Add(this.lblTo, 1, 0);
            this.tableLayoutPanel3.Name = "tableLayoutPanel3";
			resources.ApplyResources(this.dtpStartCreationDate, "dtpStartCreationDate");
            this.dtpStartCreationDate.Checked = false;
            this.dtpStartCreationDate.Format = System.Windows.Forms.DateTimePickerFormat.Custom;
            this.dtpStartCreationDate.Name = "dtpStartCreationDate";
            this.dtpStartCreationDate.ShowCheckBox = true;
            this.dtpStartCreationDate.ValueChanged += new System.EventHandler(this.dtpStartCreationDate_ValueChanged);
			resources.ApplyResources(this.dtpEndCreationDate, "dtpEndCreationDate");
            this.dtpEndCreationDate.Checked = false;
            this.dtpEndCreationDate.Format = System.Windows.Forms.DateTimePickerFormat.Custom;
            this.dtpEndCreationDate.Name = "dtpEndCreationDate";
            this.dtpEndCreationDate.ShowCheckBox = true;
            this.dtpEndCreationDate.ValueChanged += new System.EventHandler(this.dtpEndCreationDate_ValueChanged);
            this.dtpEndCreationDate.Enter += new System.EventHandler(this.dtpEndCreationDate_Enter);
			resources.ApplyResources(this.lblTo, "lblTo");
            this.lblTo.Name = "lblTo";
			resources.ApplyResources(this.cboStatus, "cboStatus");
            this.cboStatus.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboStatus.FormattingEnabled = true;
            this.cboStatus.Name = "cboStatus";
			resources.ApplyResources(this.cboClientName, "cboClientName");
            this.cboClientName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboClientName.FormattingEnabled = true;
            this.cboClientName.Name = "cboClientName";
			resources.ApplyResources(this.cboUserName, "cboUserName");
            this.cboUserName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboUserName.FormattingEnabled = true;
            this.cboUserName.Name = "cboUserName";
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.pnlGeneralData);
            this.Name = "ctlGeneralSearch";
            this.pnlGeneralData.ResumeLayout(false);
            this.tableLayoutPanel1.ResumeLayout(false);
            this.tableLayoutPanel1.PerformLayout();
            this.tableLayoutPanel3.ResumeLayout(false);
            this.ResumeLayout(false);

        }
        #endregion
    }
}
