/*
 * Collects the header data for a new or copied quote: quote name, project, business segment, order
 * type, reference number, any configured new-quote questions, and a client picked in an embedded
 * client search control. The host configures it through setters that fill combo boxes and show or
 * hide panels. Order matters: AppConfig creates the question generator that the Quote setter uses,
 * and AppObject fills the combos that Quote matches against, so both must come before Quote. Every
 * closing path runs ValidateForm and then SetDataToCloseForm, which writes the choices back into
 * the quotation and sets the parent Form's DialogResult: OK to finish, Yes to continue into the
 * workflow, Cancel to abandon.
 */
using DorroTo.NewQuoteQuestions;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.CenterpointUI;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationObject;
using ZALDETIA.ApplicationPrefs;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.INewQuote;
using ZALDETIA.IDataAccess;
using WeltaRia.ProgrammingPoints;
using ZALDETIA.User;

namespace WeltaRia
{
    public class DefaultNewQuoteNoLoading : System.Windows.Forms.UserControl, ZALDETIA.INewQuote.INewQuote
    {
        /// <summary>
        /// Starting values for iDrawHeight and iDrawWidth, so IdealSize never reports less than 768
        /// by 456.
        /// </summary>
        private const int FORM_MIN_HEIGHT = 456;
        private const int FORM_MIN_WIDTH = 768;
        /// <summary>
        /// Backs ValidateNewQuoteQuestions. The constructor sets it to true, so questions are
        /// checked unless the host turns this off.
        /// </summary>
        bool m_bValidateNewQuoteQuestions;
        /// <summary>
        /// Set by the AppConfig setter. When true, both the business segment and the order type
        /// panels are shown, validated and written back, whatever their own flags say.
        /// </summary>
        bool m_bConstructionTypeIsVisible;
        /// <summary>
        /// True only for service order child quotes (set in the Quote setter). SetDataToCloseForm
        /// copies the reference number into the quote only when this is set.
        /// </summary>
        bool m_bReferenceNumberIsVisible;

        private System.Windows.Forms.Panel pnlQuoteInfo;
        private System.Windows.Forms.Panel pnlSearchParameters;
        /// <summary>
        /// Gates three things: SkipUserDialog, the search run by the Clients setter, and whether
        /// the Load handler must run a search itself.
        /// </summary>
        private bool bLoadInitialList = false;
        private System.Guid gUserID;
        private ZALDETIA.CommonLibrary.Quotation.clsQuotation oQuote;
        private ZALDETIA.ApplicationPrefs.ApplicationPrefs oApplicationPreferences;
        private System.Windows.Forms.Panel pnlButtons;
        private System.Windows.Forms.Panel pnlSearchResults;
        private System.Windows.Forms.Button butNotes;
        private bool bCanAddClient;
        private System.Windows.Forms.Button butEditClient;
        private System.Windows.Forms.Button butNewClient;
        private ZALDETIA.IDataAccess.IDataAccess oDataAccess;
        private System.Windows.Forms.Button BtnCancel;
        private System.Windows.Forms.Button BtnOK;
        /// <summary>
        /// Read when CanAddClient is set and when the client list is reloaded after a client is
        /// added or edited. It is not re-read later, so set Manufacturer before CanAddClient.
        /// </summary>
        private bool bManufacturer = false;
        private System.Drawing.Icon AppIcon;
        private System.Collections.ArrayList oALProjects;

        private ZALDETIA.ApplicationConfiguration.clsApplicationConfiguration oAppConfig;
        private ZALDETIA.User.clsUser oUser;
        private System.Windows.Forms.Panel pnlBelowClientList;
        private System.Windows.Forms.Label lblActiveCustomers;
        private System.Windows.Forms.Label lblInactiveCustomers;
        private System.Windows.Forms.CheckBox checkBoxUpdatePK;
        /// <summary>
        /// When set, SetDataToCloseForm copies the order type from ParentQuote if the order type
        /// panel is hidden. It also drives the copy checkboxes through the CopyQuote and AppConfig
        /// setters.
        /// </summary>
        private bool bCopyQuote = false;
        private System.Windows.Forms.CheckBox chkCopyCanceledLines;
        private Button btnCreateFromTemplate;
        /// <summary>
        /// Passed on to the client search control and the client forms, and called by RefreshUI
        /// after a client selection changes.
        /// </summary>
        private AProgrammingPoints m_oProgrammingPoints;
        private ZALDETIA.ApplicationObject.clsApplicationObject m_oAppObject;
        /// <summary>
        /// Templates for the selected client. The template-selection handler fills it, or the
        /// template button refills it after a remote sync. SkipUserDialog keeps the dialog open
        /// when it is non-empty.
        /// </summary>
        private System.Collections.Generic.List<clsTemplate> m_oTemplateList;
		private ClientSearchControl clientSearchControl2;
		private Panel pnlClientButtons;
        private Panel pnlCopyQuote;
        /// <summary>
        /// Besides disabling the name fields, this flag makes the ApplicationPreferences setter
        /// leave the workflow off, so set it before the preferences.
        /// </summary>
        private bool m_bLockProjectAndQuote;
        private Button btnNext;
        private Panel pnlTemplateButton;
        private Panel pnlNextButton;
        /// <summary>
        /// True only after the template button has synced this client from remote data. It is reset
        /// on every template-selection event and passed to the search control when the form closes.
        /// </summary>
        private bool m_bClientDataSynced = false;
        private Panel pnlMainButtons;
        private ComboBox comboBox1;
        /// <summary>
        /// Chooses the close result for client selection, template creation and SkipUserDialog: Yes
        /// when the workflow is on, OK otherwise.
        /// </summary>
        bool m_bQuoteWorkflowEnabled = false;
        private System.Windows.Forms.GroupBox groupBoxQuote;
        private System.Windows.Forms.FlowLayoutPanel flowLayoutPanelQuote;
        private System.Windows.Forms.Panel pnlQuoteName;
        private System.Windows.Forms.TextBox txtQuoteName;
        private System.Windows.Forms.Label lblQuoteName;
        private System.Windows.Forms.Panel pnlProjectName;
        private System.Windows.Forms.ComboBox comboProjectName;
        private System.Windows.Forms.Button btnProjSearch;
        private System.Windows.Forms.Label lblProjectName;
        private System.Windows.Forms.Panel pnlBusinessSegment;
        private System.Windows.Forms.ComboBox comboBusinessSegment;
        private System.Windows.Forms.Label lblBusinessSegment;
        private System.Windows.Forms.Panel pnlOrderType;
        private System.Windows.Forms.ComboBox comboOrderType;
        private System.Windows.Forms.Label lblOrderType;
        private System.Windows.Forms.Panel pnlReferenceNumber;
        private System.Windows.Forms.Label lblReferenceNumber;
        private System.Windows.Forms.TextBox txtReferenceNumber;
        bool m_bBusinessSegmentIsVisible;
        bool m_bOrderTypeIsVisible;
        /// <summary>
        /// Null until AppConfig is set. The Quote setter, ValidateForm and SetDataToCloseForm all
        /// call into it.
        /// </summary>
        private DorroTo.NewQuoteQuestions.NewQuoteQuestionsGenerator m_oQuestionsControlGenerator;
        private System.ComponentModel.Container components;

        /// <summary>
        /// The accessors are empty, so handlers added to this event are discarded and nothing here
        /// raises it.
        /// </summary>
        public event OnOpenQuote OpenQuote
        {
            add { }
            remove { }
        }

        /// <summary>
        /// Can only grow: the AppConfig setter widens it when the template button text gets longer,
        /// and IdealSize raises both values to the saved form size.
        /// </summary>
        private int iDrawHeight = FORM_MIN_HEIGHT;
        private int iDrawWidth = FORM_MIN_WIDTH;

        /// <summary>
        /// The handlers must be attached after InitializeComponent, because clientSearchControl2 is
        /// created there. Dispose detaches the same three handlers.
        /// </summary>
        public DefaultNewQuoteNoLoading()
        {
            InitializeComponent();
            
            this.m_bValidateNewQuoteQuestions = true;
            this.m_oTemplateList = new List<clsTemplate>();
            clientSearchControl2.ClientSelected += new ClientSearchControl.OnClientSelectedHandler(clientSearchControl2_ClientSelected);
            clientSearchControl2.ClientSelectedForTemplates += new ClientSearchControl.OnClientSelectedHandler(clientSearchControl2_ClientSelectedForTemplates);
            clientSearchControl2.EditClientButtonEnabledOrDisabledEvent += EditClientEnabledOrDisabled_Process;
            // The workflow stays off until ApplicationPreferences decides otherwise.
            this.m_bQuoteWorkflowEnabled = false;
        }

        #region [ Properties ]

        /// <summary>
        /// When True, the New Quote Questions, if any are configured,
        /// will be validated to make sure all required Questions are answered.
        /// When False, the questions will not be validated.
        /// </summary>
        public bool ValidateNewQuoteQuestions
        {
            get
            {
                return this.m_bValidateNewQuoteQuestions;
            }
            set
            {
                this.m_bValidateNewQuoteQuestions = value;
            }
        }

        /// <summary>
        /// The new and edit client buttons appear only when all three conditions hold: adding
        /// clients is allowed, the user is a manufacturer, and the user has ModifyClientRecord. The
        /// notes button is also hidden by HideViewClientNotesButton. oUser is touched only when the
        /// first two conditions are true. The result is fixed at set time.
        /// </summary>
        public bool CanAddClient
        {
            set
            {
                bCanAddClient = value;

                if (bCanAddClient && bManufacturer && oUser.ValidateSecurity("ModifyClientRecord"))
                {
                    butNewClient.Visible = true;
                    butEditClient.Visible = true;
                    butNotes.Visible = !oUser.ValidateSecurity("HideViewClientNotesButton");
                }
                else
                {
                    butEditClient.Visible = false;
                    butNewClient.Visible = false;
                    butNotes.Visible = false;
                }
            }
        }

        public ZALDETIA.CommonLibrary.Quotation.clsQuotation Quote
        {
            get
            {
                return this.oQuote;
            }
            set
            {
                // The search control gets the same quotation object, so the client data it writes
                // on close lands in this quote.
                this.oQuote = value;
                this.clientSearchControl2.Quote = value;

                // A positive stored ID first clears the default picked by the AppObject setter, so
                // a failed match leaves no selection instead of a wrong default. An ID of 0 keeps
                // the default.
                if (this.oQuote.OrderType > 0)
                    this.comboOrderType.SelectedItem = null;

                if (this.oQuote.BusinessSegment > 0)
                    this.comboBusinessSegment.SelectedItem = null;

                // Business segments have no fallback. If the stored ID is not among the allowed
                // items, the combo stays empty and ValidateForm blocks closing while that panel is
                // visible.
                foreach (ZALDETIA.CommonLibrary.BusinessSegment oBusinessSegment in this.comboBusinessSegment.Items)
                {
                    if (oBusinessSegment.ID == this.oQuote.BusinessSegment)
                    {
                        this.comboBusinessSegment.SelectedItem = oBusinessSegment;
                        break;
                    }
                }

                foreach (ZALDETIA.CommonLibrary.OrderType oOrderType in this.comboOrderType.Items)
                {
                    if (oOrderType.ID == this.oQuote.OrderType)
                    {
                        this.comboOrderType.SelectedItem = oOrderType;
                        break;
                    }
                }

                // if the order type is not found in the combobox, then manually insert it by checking the data access layer
                // and confirming the user has the appropriate permissions.
                if (this.comboOrderType.SelectedItem == null && this.oQuote.OrderType > 0)
                {
                    foreach (ZALDETIA.CommonLibrary.OrderType oOrderType in this.m_oAppObject.DataAccess.GetOrderTypes())
                    {
                        if (oOrderType.ID == this.oQuote.OrderType)
                        {
                            if (oOrderType.SecuritySetting == null ||
                                m_oAppObject.User.ValidateSecurity(oOrderType.SecuritySetting))
                            {
                                comboOrderType.Items.Add(oOrderType);
                                comboOrderType.SelectedItem = oOrderType;
                                // allow the user to modify this order type only with the override permission.
                                comboOrderType.Enabled = m_oAppObject.User.ValidateSecurity("CanOverrideHardcodedOrderTypes");
                                break;
                            }
                        }
                    }
                }

                // This will look at the string of values, deserialize it, and set all questions accordingly
                if (this.oQuote.NewQuoteQuestionValues != null && this.oQuote.NewQuoteQuestionValues != string.Empty)
                {
                    this.m_oQuestionsControlGenerator.LoadNewQuoteQuestionAnswers(this.oQuote.NewQuoteQuestionValues);
                }

                // Reference number input is shown only for service order child quotes. Other
                // quotes keep their IntegrationID on close.
                this.m_bReferenceNumberIsVisible = oQuote.ChildType == ChildQuoteTypes.ServiceOrder;
                pnlReferenceNumber.Visible = this.m_bReferenceNumberIsVisible;
            }
        }

        public bool LockProjectAndQuote
        {
            set
            {
                // Locking disables only editing of the name, project and project search. The
                // values shown can still be set through QuoteName and ProjectName.
                this.m_bLockProjectAndQuote = value;
                this.txtQuoteName.Enabled = !value;
                this.comboProjectName.Enabled = !value;
                this.btnProjSearch.Enabled = !value;
                
            }
        }

        public bool LoadInitialList
        {
            set
            {
                bLoadInitialList = value;
            }
        }

        public System.Drawing.Icon icon
        {
            set
            {
                AppIcon = value;
            }
        }

        public ZALDETIA.IDataAccess.IDataAccess DataAccess
        {
            set
            {
                oDataAccess = value;
            }
        }

        public string QuoteName
        {
            get
            {
                return txtQuoteName.Text;
            }
            set
            {
                txtQuoteName.Text = value;
            }
        }

        public string ProjectName
        {
            get
            {
                return comboProjectName.Text;
            }
            set
            {
                comboProjectName.Text = value;
            }
        }

        /// <summary>
        /// The CopyQuote setter shows this box and checks it in the same step, so a copy uses the
        /// latest PK unless the user unchecks it.
        /// </summary>
        public bool UseLatestPK
        {
            get
            {
                return checkBoxUpdatePK.Checked;
            }
        }

        public ZALDETIA.ApplicationPrefs.ApplicationPrefs ApplicationPreferences
        {
            get
            {
                return oApplicationPreferences;
            }
            set
            {
                // The workflow turns on only when the preference is enabled and the quote is not
                // locked. The OK button then reads Finish and Next stays visible, unless quote
                // preferences are excluded on a dealer system. In that last case oAppConfig is
                // read, so AppConfig must already be set.
                oApplicationPreferences = value;
                
                if (oApplicationPreferences.EnableNewQuoteWorkflow && !m_bLockProjectAndQuote)
                {
                    this.m_bQuoteWorkflowEnabled = true;
                    BtnOK.Text = "&Finish";
                    if (oApplicationPreferences.NoQuotePrefsInWorkflow && oAppConfig.DealerSystem)
                    {
                        pnlNextButton.Visible = false;
                    }
                }
                else
                {
                    // With the workflow off, Next is hidden and every closing path other than Next
                    // returns OK.
                    this.m_bQuoteWorkflowEnabled = false;
                    pnlNextButton.Visible = false;
                }
            }
        }

        public ZALDETIA.ApplicationConfiguration.clsApplicationConfiguration AppConfig
        {
            set
            {
                this.oAppConfig = value;

                // Button captions take the configured singular client name only when one is set;
                // otherwise the designer text stays.
                if (oAppConfig.SystemNameClientSingular != null && oAppConfig.SystemNameClientSingular != "")
                {
                    butNewClient.Text = string.Format(CenterpointQuoteControlsResources.Strings.NewClientButtonText, oAppConfig.SystemNameClientSingular);
                    butEditClient.Text = string.Format(CenterpointQuoteControlsResources.Strings.EditClientButtonText,oAppConfig.SystemNameClientSingular);
                    butNotes.Text = string.Format(CenterpointQuoteControlsResources.Strings.ViewClientNotesButtonText,oAppConfig.SystemNameClientSingular);
                }

                if (oAppConfig.SystemNameQuoteName.Length > 0)
                {
                    // Label overrides apply only when text is configured, with a colon appended.
                    // The Load handler later uses whatever lblQuoteName holds as a format string,
                    // with the retail quote name as argument {0}.
                    lblQuoteName.Text = oAppConfig.SystemNameQuoteName + ":";
                }

                if (oAppConfig.SystemNameProjectName.Length > 0)
                {
                    lblProjectName.Text = oAppConfig.SystemNameProjectName + ":";
                }

                if (oAppConfig.SystemNameClientPlural.Length > 0)
                {
                    lblActiveCustomers.Text = String.Format(CenterpointQuoteControlsResources.Strings.ActiveClientLabel, oAppConfig.SystemNameClientPlural); 
                    lblInactiveCustomers.Text = String.Format(CenterpointQuoteControlsResources.Strings.InactiveClientLabel, oAppConfig.SystemNameClientPlural);
                }

                if (this.oAppConfig.DisplayCopyLinesCheckBox)
                {
                    this.chkCopyCanceledLines.Text = this.oAppConfig.CopyLinesCheckBoxText;
                }

                // initialize the new quote questions here:
                this.LoadNewQuoteQuestions(this.oAppConfig);

                this.m_bConstructionTypeIsVisible = oAppConfig.ShowConstructionTypeInNewQuoteForm;
                this.m_bBusinessSegmentIsVisible = oAppConfig.ShowBusinessSegmentInNewQuoteForm;
                this.m_bOrderTypeIsVisible = oAppConfig.ShowOrderTypeInNewQuoteForm;
                // Example: ShowConstructionTypeInNewQuoteForm true and the other two false shows
                // both panels, and ValidateForm then requires both selections.
                pnlBusinessSegment.Visible = this.m_bConstructionTypeIsVisible || this.m_bBusinessSegmentIsVisible;
                pnlOrderType.Visible = this.m_bConstructionTypeIsVisible || this.m_bOrderTypeIsVisible;
                
                lblBusinessSegment.Text = oAppConfig.BusinessSegmentText + ":";
                lblOrderType.Text = oAppConfig.OrderTypeText + ":";

                // Recomputed here for the case where CopyQuote was set before AppConfig, since the
                // CopyQuote setter does nothing while oAppConfig is null. The update-PK box is not
                // recomputed here.
                bool checkVisible = oAppConfig.DisplayCopyLinesCheckBox && this.bCopyQuote;
                this.chkCopyCanceledLines.Visible = checkVisible;

                this.pnlTemplateButton.Visible = oAppConfig.UseQuoteTemplates;
                // Measures the template button before and after its caption changes. Example: 120
                // growing to 150 adds 30 to iDrawWidth, taking 768 to 798. Shrinking is ignored.
                int iStartingWidth = this.btnCreateFromTemplate.Size.Width;
                this.btnCreateFromTemplate.Text = string.Format(CenterpointQuoteControlsResources.Strings.CreateFromClientButtonText, oAppConfig.SystemNameTemplateSingular);
                // Stays disabled until the template-selection handler finds templates for a
                // client.
                this.btnCreateFromTemplate.Enabled = false;
                this.btnCreateFromTemplate.Anchor = ((AnchorStyles.Top | AnchorStyles.Right));
                
                if (this.btnCreateFromTemplate.Size.Width > iStartingWidth)
                {
                    this.iDrawWidth = this.iDrawWidth + (int)(this.btnCreateFromTemplate.Size.Width - iStartingWidth);
                }

                // A limit of 0 or less keeps the designer's MaxLength.
                if (oAppConfig.QuoteNameMaxLength > 0)
                    this.txtQuoteName.MaxLength = oAppConfig.QuoteNameMaxLength;

                if (oAppConfig.ProjectNameMaxLength > 0)
                    this.comboProjectName.MaxLength = oAppConfig.ProjectNameMaxLength;
            }
        }

        public ZALDETIA.User.clsUser User
        {
            set
            {
                oUser = value;
            }
        }

        public bool CopyQuote
        {
            set
            {
                bCopyQuote = value;
                // With no AppConfig yet, only bCopyQuote is stored.
                if (this.oAppConfig != null)
                {
                    bool checkVisible = oAppConfig.DisplayUpdatePKOnCopy && bCopyQuote;
                    checkBoxUpdatePK.Visible = checkVisible;
                    checkBoxUpdatePK.Checked = checkVisible;

                    bool checkCanceledVisible = oAppConfig.DisplayCopyLinesCheckBox && bCopyQuote;
                    this.chkCopyCanceledLines.Visible = checkCanceledVisible;

                    // When only the canceled-lines box is shown, it moves to the update-PK box's
                    // left position, so it does not sit after an empty gap.
                    if (!checkVisible && checkCanceledVisible)
                    {
                        this.chkCopyCanceledLines.Left = this.checkBoxUpdatePK.Left;
                    }

                    // With neither box shown, the whole copy panel is hidden. This setter never
                    // shows it again.
                    if (!checkVisible && !checkCanceledVisible)
                    {
                        this.pnlCopyQuote.Visible = false;
                    }
                }
            }
        }

        public System.Guid ClientID
        {
            get
            {
                // Returns the first selected client, or Guid.Empty when there is none.
                // ValidateForm's license check uses this value.
                if (this.clientSearchControl2.ClientIDs != null && this.clientSearchControl2.ClientIDs.Count > 0)
                    return this.clientSearchControl2.ClientIDs[0];
                else
                    return System.Guid.Empty;
            }
            set
            {
                // Replaces any current selection with this single ID. This relies on ClientIDs
                // being non-null, which the designer code loads from resources.
                this.clientSearchControl2.ClientIDs.Clear();
                this.clientSearchControl2.ClientIDs.Add(value);
            }
        }

        public System.Guid UserID
        {
            set
            {
                gUserID = value;
            }
        }

        public System.Drawing.Size IdealSize
        {
            // Writes the larger values back into iDrawWidth and iDrawHeight, so the size never
            // shrinks between calls. Example: a saved form of 1000x400 yields 1000x456.
            // ApplicationPreferences must be set first.
            get
            {
                if (oApplicationPreferences.RectFormNewQuote != System.Drawing.Rectangle.Empty)
                {
                    if (oApplicationPreferences.RectFormNewQuote.Width > iDrawWidth)
                        iDrawWidth = oApplicationPreferences.RectFormNewQuote.Width;
                    if (oApplicationPreferences.RectFormNewQuote.Height > iDrawHeight)
                        iDrawHeight = oApplicationPreferences.RectFormNewQuote.Height;
                }

                return new System.Drawing.Size(iDrawWidth, iDrawHeight);
            }
        }

        public string QuoteHeaderDataXML
        {
            get
            {
                // The getter always returns an empty string and the setter ignores its value.
                return "";
            }
            set
            {
            }
        }

        public System.Windows.Forms.Button DefaultButton
        {
            get
            {
                return BtnOK;
            }
        }

        public ZALDETIA.ApplicationObject.clsApplicationObject AppObject
        {
            set
            {
                // Fills both combos with the entries the user may see. This must happen before
                // Quote is set, because the Quote setter matches against these items. Each call
                // appends more items.
                m_oAppObject = value;
                this.clientSearchControl2.AppObject = value;
                int iIndexForDefaultBusinessSegment = -1;
                int iIndexForDefaultOrderType = -1;
                foreach (BusinessSegment segment in m_oAppObject.DataAccess.GetBusinessSegments(""))
                {
                    if (segment.SecuritySetting == null || m_oAppObject.User.ValidateSecurity(segment.SecuritySetting))
                    {
                        comboBusinessSegment.Items.Add(segment);
                        // The first allowed default wins; later defaults are ignored. The index is
                        // the position of the item just added.
                        if (segment.IsDefault && iIndexForDefaultBusinessSegment < 0)
                            iIndexForDefaultBusinessSegment = comboBusinessSegment.Items.Count - 1;
                    }
                }
                
                foreach (OrderType type in m_oAppObject.DataAccess.GetOrderTypes())
                {
                    if (type.SecuritySetting == null || m_oAppObject.User.ValidateSecurity(type.SecuritySetting))
                    {
                        // Hardcoded order types need the override permission to be listed. The
                        // default check runs after this test, recording Count - 1, the position of
                        // the last item in the list at that moment.
                        if (type.HardcodedType == OrderTypeHardcodedType.None || m_oAppObject.User.ValidateSecurity("CanOverrideHardcodedOrderTypes"))
                        {
                            comboOrderType.Items.Add(type);
                        }
                        if (type.IsDefault && iIndexForDefaultOrderType < 0)
                            iIndexForDefaultOrderType = comboOrderType.Items.Count - 1;
                    }
                }
                
                // With no default found the index is -1, which leaves nothing selected, so the
                // user must pick before ValidateForm passes.
                if (comboBusinessSegment.Items.Count > 0)
                    comboBusinessSegment.SelectedIndex = iIndexForDefaultBusinessSegment;
                if (comboOrderType.Items.Count > 0)
                    comboOrderType.SelectedIndex = iIndexForDefaultOrderType;
            }
        }

        public ProgrammingPoints.AProgrammingPoints ProgrammingPoints
        {
            set
            {
                m_oProgrammingPoints = value;
                clientSearchControl2.ProgrammingPoints = value;
            }
        }

        public ArrayList Projects
        {
            set
            {
                oALProjects = value;
                // A null or empty list leaves the combo untouched. Otherwise it becomes editable
                // and gains each non-null name not already present.
                if (oALProjects != null && oALProjects.Count > 0)
                {
                    comboProjectName.DropDownStyle = ComboBoxStyle.DropDown;
                    foreach (string n in oALProjects)
                    {
                        if (n != null && !comboProjectName.Items.Contains(n))
                        {
                            comboProjectName.Items.Add(n);
                        }
                    }
                }
            }
        }

        public NameGUIDList Clients
        {
            set
            {
                // The value passed in is ignored. Setting this property only reruns the client
                // search, and only when bLoadInitialList is set. The add and edit client handlers
                // rely on this to refresh the list.
                if (bLoadInitialList)
                {
                    this.clientSearchControl2.DoSearch(false);
                }
            }
        }

        public string RemoteDBConnection
        {
            // The value is ignored.
            set { }
        }

        public bool Manufacturer
        {
            set
            {
                bManufacturer = value;
            }
        }

        public System.Windows.Forms.CheckBox chkDeletedCanceled
        {
            get { return chkCopyCanceledLines; }
        }

        #endregion

        #region ISkipUserDialog Members

        public bool SkipUserDialog
        {
            get 
            {
                // Returns true only after closing the dialog itself. It needs an initial list
                // load, AppObject and Quote, exactly one client, and retail or vendor mode. That
                // client is selected as a side effect.
                if (!bLoadInitialList || this.m_oAppObject == null || this.oQuote == null)
                {
                    return false;
                }

                if (clientSearchControl2.ClientCount == 1)
                {
                    if (m_oAppObject.AppConfig.RunInRetailMode || m_oAppObject.VendorMode)
                    {
                        clientSearchControl2.SelectFirstClient();
                        clientSearchControl2.ListviewHandle();

                        // go ahead and decide to or not to skip the user dialog by
                        // checking to see if there are any templates based on this client
                        if (this.m_oAppObject.AppConfig.UseQuoteTemplates && this.m_oTemplateList.Count > 0)
                        {
                            return false;
                        }

                        // Validation runs silently. On failure it still sets the parent form's
                        // DialogResult to None and moves focus, so ParentForm must exist.
                        if (ValidateForm(false))
                        {
                            DialogResult eResult = DialogResult.OK;
                            if (m_bQuoteWorkflowEnabled)
                            {
                                eResult = DialogResult.Yes;
                            }
                            SetDataToCloseForm(eResult);
                            return true;
                        }
                    }
                }

                return false;
            }
        }

        #endregion

        /// <summary>
        /// Read only in SetDataToCloseForm when copying with the order type hidden, so it must be
        /// set in that case.
        /// </summary>
        public ZALDETIA.CommonLibrary.Quotation.clsQuotation ParentQuote { get; set; }

        #region Dispose
        /// <summary>
        /// Clean up any resources being used.
        /// </summary>

        protected override void Dispose(bool disposing)
        {
            // Detaches the three handlers added in the constructor before the base class disposes
            // the child controls.
            if (disposing)
            {
                this.clientSearchControl2.ClientSelected -= new ClientSearchControl.OnClientSelectedHandler(this.clientSearchControl2_ClientSelected);
                this.clientSearchControl2.ClientSelectedForTemplates -= new ClientSearchControl.OnClientSelectedHandler(this.clientSearchControl2_ClientSelectedForTemplates);
                this.clientSearchControl2.EditClientButtonEnabledOrDisabledEvent -= this.EditClientEnabledOrDisabled_Process;

                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }
        #endregion

        #region Component Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(DefaultNewQuoteNoLoading));
            this.pnlQuoteInfo = new System.Windows.Forms.Panel();
            this.groupBoxQuote = new System.Windows.Forms.GroupBox();
            this.flowLayoutPanelQuote = new System.Windows.Forms.FlowLayoutPanel();
            this.pnlQuoteName = new System.Windows.Forms.Panel();
            this.txtQuoteName = new System.Windows.Forms.TextBox();
            this.lblQuoteName = new System.Windows.Forms.Label();
            this.pnlProjectName = new System.Windows.Forms.Panel();
            this.comboProjectName = new System.Windows.Forms.ComboBox();
            this.btnProjSearch = new System.Windows.Forms.Button();
            this.lblProjectName = new System.Windows.Forms.Label();
            this.pnlBusinessSegment = new System.Windows.Forms.Panel();
            this.comboBusinessSegment = new System.Windows.Forms.ComboBox();
            this.lblBusinessSegment = new System.Windows.Forms.Label();
            this.pnlOrderType = new System.Windows.Forms.Panel();
            this.comboOrderType = new System.Windows.Forms.ComboBox();
            this.lblOrderType = new System.Windows.Forms.Label();
            this.pnlReferenceNumber = new System.Windows.Forms.Panel();
            this.lblReferenceNumber = new System.Windows.Forms.Label();
            this.txtReferenceNumber = new System.Windows.Forms.TextBox();
            this.pnlCopyQuote = new System.Windows.Forms.Panel();
            this.chkCopyCanceledLines = new System.Windows.Forms.CheckBox();
            this.checkBoxUpdatePK = new System.Windows.Forms.CheckBox();
            this.comboBox1 = new System.Windows.Forms.ComboBox();
            this.pnlSearchParameters = new System.Windows.Forms.Panel();
            this.pnlButtons = new System.Windows.Forms.Panel();
            this.pnlTemplateButton = new System.Windows.Forms.Panel();
            this.btnCreateFromTemplate = new System.Windows.Forms.Button();
            this.pnlNextButton = new System.Windows.Forms.Panel();
            this.btnNext = new System.Windows.Forms.Button();
            this.pnlMainButtons = new System.Windows.Forms.Panel();
            this.BtnCancel = new System.Windows.Forms.Button();
            this.BtnOK = new System.Windows.Forms.Button();
            this.pnlClientButtons = new System.Windows.Forms.Panel();
            this.butNewClient = new System.Windows.Forms.Button();
            this.butNotes = new System.Windows.Forms.Button();
            this.butEditClient = new System.Windows.Forms.Button();
            this.pnlSearchResults = new System.Windows.Forms.Panel();
            this.clientSearchControl2 = new ZALDETIA.CenterpointUI.ClientSearchControl();
            this.pnlBelowClientList = new System.Windows.Forms.Panel();
            this.lblActiveCustomers = new System.Windows.Forms.Label();
            this.lblInactiveCustomers = new System.Windows.Forms.Label();
            this.pnlQuoteInfo.SuspendLayout();
            this.groupBoxQuote.SuspendLayout();
            this.flowLayoutPanelQuote.SuspendLayout();
            this.pnlQuoteName.SuspendLayout();
            this.pnlProjectName.SuspendLayout();
            this.pnlBusinessSegment.SuspendLayout();
            this.pnlOrderType.SuspendLayout();
            this.pnlReferenceNumber.SuspendLayout();
            this.pnlCopyQuote.SuspendLayout();
            this.pnlButtons.SuspendLayout();
            this.pnlTemplateButton.SuspendLayout();
            this.pnlNextButton.SuspendLayout();
            this.pnlMainButtons.SuspendLayout();
            this.pnlClientButtons.SuspendLayout();
            this.pnlSearchResults.SuspendLayout();
            this.pnlBelowClientList.SuspendLayout();
            this.SuspendLayout();
            // 
            // pnlQuoteInfo
            // 
            resources.ApplyResources(this.pnlQuoteInfo, "pnlQuoteInfo");
            this.pnlQuoteInfo.Controls.Add(this.groupBoxQuote);
            this.pnlQuoteInfo.Controls.Add(this.comboBox1);
            this.pnlQuoteInfo.Name = "pnlQuoteInfo";
            // 
            // groupBoxQuote
            // 
            resources.ApplyResources(this.groupBoxQuote, "groupBoxQuote");
            this.groupBoxQuote.Controls.Add(this.flowLayoutPanelQuote);
            this.groupBoxQuote.Controls.Add(this.pnlCopyQuote);
            this.groupBoxQuote.Name = "groupBoxQuote";
            this.groupBoxQuote.TabStop = false;
            // 
            // flowLayoutPanelQuote
            // 
            resources.ApplyResources(this.flowLayoutPanelQuote, "flowLayoutPanelQuote");
            this.flowLayoutPanelQuote.Controls.Add(this.pnlQuoteName);
            this.flowLayoutPanelQuote.Controls.Add(this.pnlProjectName);
            this.flowLayoutPanelQuote.Controls.Add(this.pnlBusinessSegment);
            this.flowLayoutPanelQuote.Controls.Add(this.pnlOrderType);
            this.flowLayoutPanelQuote.Controls.Add(this.pnlReferenceNumber);
            this.flowLayoutPanelQuote.Name = "flowLayoutPanelQuote";
            // 
            // pnlQuoteName
            // 
            resources.ApplyResources(this.pnlQuoteName, "pnlQuoteName");
            this.pnlQuoteName.Controls.Add(this.txtQuoteName);
            this.pnlQuoteName.Controls.Add(this.lblQuoteName);
            this.pnlQuoteName.Name = "pnlQuoteName";
            // 
            // txtQuoteName
            // 
            resources.ApplyResources(this.txtQuoteName, "txtQuoteName");
            this.txtQuoteName.Name = "txtQuoteName";
            // 
            // lblQuoteName
            // 
            resources.ApplyResources(this.lblQuoteName, "lblQuoteName");
            this.lblQuoteName.Name = "lblQuoteName";
            // 
            // pnlProjectName
            // 
            resources.ApplyResources(this.pnlProjectName, "pnlProjectName");
            this.pnlProjectName.Controls.Add(this.comboProjectName);
            this.pnlProjectName.Controls.Add(this.btnProjSearch);
            this.pnlProjectName.Controls.Add(this.lblProjectName);
            this.pnlProjectName.Name = "pnlProjectName";
            // 
            // comboProjectName
            // 
            resources.ApplyResources(this.comboProjectName, "comboProjectName");
            this.comboProjectName.Name = "comboProjectName";
            // 
            // btnProjSearch
            // 
            resources.ApplyResources(this.btnProjSearch, "btnProjSearch");
            this.btnProjSearch.Name = "btnProjSearch";
            this.btnProjSearch.Click += new System.EventHandler(this.btnProjSearch_Click);
            // 
            // lblProjectName
            // 
            resources.ApplyResources(this.lblProjectName, "lblProjectName");
            this.lblProjectName.Name = "lblProjectName";
            // 
            // pnlBusinessSegment
            // 
            resources.ApplyResources(this.pnlBusinessSegment, "pnlBusinessSegment");
            this.pnlBusinessSegment.Controls.Add(this.comboBusinessSegment);
            this.pnlBusinessSegment.Controls.Add(this.lblBusinessSegment);
            this.pnlBusinessSegment.Name = "pnlBusinessSegment";
            // 
            // comboBusinessSegment
            // 
            this.comboBusinessSegment.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources(this.comboBusinessSegment, "comboBusinessSegment");
            this.comboBusinessSegment.Name = "comboBusinessSegment";
            // 
            // lblBusinessSegment
            // 
            resources.ApplyResources(this.lblBusinessSegment, "lblBusinessSegment");
            this.lblBusinessSegment.Name = "lblBusinessSegment";
            // 
            // pnlOrderType
            // 
            resources.ApplyResources(this.pnlOrderType, "pnlOrderType");
            this.pnlOrderType.Controls.Add(this.comboOrderType);
            this.pnlOrderType.Controls.Add(this.lblOrderType);
            this.pnlOrderType.Name = "pnlOrderType";
            // 
            // comboOrderType
            // 
            this.comboOrderType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources(this.comboOrderType, "comboOrderType");
            this.comboOrderType.Name = "comboOrderType";
            // 
            // lblOrderType
            // 
            resources.ApplyResources(this.lblOrderType, "lblOrderType");
            this.lblOrderType.Name = "lblOrderType";
            // 
            // pnlReferenceNumber
            // 
            resources.ApplyResources(this.pnlReferenceNumber, "pnlReferenceNumber");
            this.pnlReferenceNumber.Controls.Add(this.lblReferenceNumber);
            this.pnlReferenceNumber.Controls.Add(this.txtReferenceNumber);
            this.pnlReferenceNumber.Name = "pnlReferenceNumber";
            // 
            // lblReferenceNumber
            // 
            resources.ApplyResources(this.lblReferenceNumber, "lblReferenceNumber");
            this.lblReferenceNumber.Name = "lblReferenceNumber";
            // 
            // txtReferenceNumber
            // 
            resources.ApplyResources(this.txtReferenceNumber, "txtReferenceNumber");
            this.txtReferenceNumber.Name = "txtReferenceNumber";
            // 
            // pnlCopyQuote
            // 
            this.pnlCopyQuote.Controls.Add(this.chkCopyCanceledLines);
            this.pnlCopyQuote.Controls.Add(this.checkBoxUpdatePK);
            resources.ApplyResources(this.pnlCopyQuote, "pnlCopyQuote");
            this.pnlCopyQuote.Name = "pnlCopyQuote";
            // 
            // chkCopyCanceledLines
            // 
            resources.ApplyResources(this.chkCopyCanceledLines, "chkCopyCanceledLines");
            this.chkCopyCanceledLines.Name = "chkCopyCanceledLines";
            this.chkCopyCanceledLines.UseVisualStyleBackColor = true;
            // 
            // checkBoxUpdatePK
            // 
            resources.ApplyResources(this.checkBoxUpdatePK, "checkBoxUpdatePK");
            this.checkBoxUpdatePK.Name = "checkBoxUpdatePK";
            this.checkBoxUpdatePK.UseVisualStyleBackColor = true;
            // 
            // comboBox1
            // 
            resources.ApplyResources(this.comboBox1, "comboBox1");
            this.comboBox1.Name = "comboBox1";
            // 
            // pnlSearchParameters
            // 
            resources.ApplyResources(this.pnlSearchParameters, "pnlSearchParameters");
            this.pnlSearchParameters.Name = "pnlSearchParameters";
            // 
            // pnlButtons
            // 
            resources.ApplyResources(this.pnlButtons, "pnlButtons");
            this.pnlButtons.Controls.Add(this.pnlTemplateButton);
            this.pnlButtons.Controls.Add(this.pnlNextButton);
            this.pnlButtons.Controls.Add(this.pnlMainButtons);
            this.pnlButtons.Controls.Add(this.pnlClientButtons);
            this.pnlButtons.Name = "pnlButtons";
            // 
            // pnlTemplateButton
            // 
            resources.ApplyResources(this.pnlTemplateButton, "pnlTemplateButton");
            this.pnlTemplateButton.Controls.Add(this.btnCreateFromTemplate);
            this.pnlTemplateButton.Name = "pnlTemplateButton";
            // 
            // btnCreateFromTemplate
            // 
            resources.ApplyResources(this.btnCreateFromTemplate, "btnCreateFromTemplate");
            this.btnCreateFromTemplate.Name = "btnCreateFromTemplate";
            this.btnCreateFromTemplate.UseVisualStyleBackColor = true;
            this.btnCreateFromTemplate.Click += new System.EventHandler(this.btnCreateFromTemplate_Click);
            // 
            // pnlNextButton
            // 
            this.pnlNextButton.Controls.Add(this.btnNext);
            resources.ApplyResources(this.pnlNextButton, "pnlNextButton");
            this.pnlNextButton.Name = "pnlNextButton";
            // 
            // btnNext
            // 
            resources.ApplyResources(this.btnNext, "btnNext");
            this.btnNext.Name = "btnNext";
            this.btnNext.Click += new System.EventHandler(this.btnNext_Click);
            // 
            // pnlMainButtons
            // 
            this.pnlMainButtons.Controls.Add(this.BtnCancel);
            this.pnlMainButtons.Controls.Add(this.BtnOK);
            resources.ApplyResources(this.pnlMainButtons, "pnlMainButtons");
            this.pnlMainButtons.Name = "pnlMainButtons";
            // 
            // BtnCancel
            // 
            resources.ApplyResources(this.BtnCancel, "BtnCancel");
            this.BtnCancel.Name = "BtnCancel";
            this.BtnCancel.Click += new System.EventHandler(this.BtnCancel_Click);
            // 
            // BtnOK
            // 
            resources.ApplyResources(this.BtnOK, "BtnOK");
            this.BtnOK.Name = "BtnOK";
            this.BtnOK.Click += new System.EventHandler(this.BtnOK_Click);
            // 
            // pnlClientButtons
            // 
            this.pnlClientButtons.Controls.Add(this.butNewClient);
            this.pnlClientButtons.Controls.Add(this.butNotes);
            this.pnlClientButtons.Controls.Add(this.butEditClient);
            resources.ApplyResources(this.pnlClientButtons, "pnlClientButtons");
            this.pnlClientButtons.Name = "pnlClientButtons";
            // 
            // butNewClient
            // 
            resources.ApplyResources(this.butNewClient, "butNewClient");
            this.butNewClient.Name = "butNewClient";
            this.butNewClient.Click += new System.EventHandler(this.butNewClient_Click);
            // 
            // butNotes
            // 
            resources.ApplyResources(this.butNotes, "butNotes");
            this.butNotes.Name = "butNotes";
            this.butNotes.Click += new System.EventHandler(this.butNotes_Click);
            // 
            // butEditClient
            // 
            resources.ApplyResources(this.butEditClient, "butEditClient");
            this.butEditClient.Name = "butEditClient";
            this.butEditClient.Click += new System.EventHandler(this.butEditClient_Click);
            // 
            // pnlSearchResults
            // 
            this.pnlSearchResults.Controls.Add(this.clientSearchControl2);
            this.pnlSearchResults.Controls.Add(this.pnlBelowClientList);
            resources.ApplyResources(this.pnlSearchResults, "pnlSearchResults");
            this.pnlSearchResults.Name = "pnlSearchResults";
            // 
            // clientSearchControl2
            // 
            this.clientSearchControl2.ClientIDs = ((System.Collections.Generic.List<System.Guid>)(resources.GetObject("clientSearchControl2.ClientIDs")));
            resources.ApplyResources(this.clientSearchControl2, "clientSearchControl2");
            this.clientSearchControl2.Name = "clientSearchControl2";
            this.clientSearchControl2.Quote = null;
            // 
            // pnlBelowClientList
            // 
            this.pnlBelowClientList.Controls.Add(this.lblActiveCustomers);
            this.pnlBelowClientList.Controls.Add(this.lblInactiveCustomers);
            resources.ApplyResources(this.pnlBelowClientList, "pnlBelowClientList");
            this.pnlBelowClientList.Name = "pnlBelowClientList";
            // 
            // lblActiveCustomers
            // 
            this.lblActiveCustomers.BackColor = System.Drawing.Color.White;
            resources.ApplyResources(this.lblActiveCustomers, "lblActiveCustomers");
            this.lblActiveCustomers.Name = "lblActiveCustomers";
            // 
            // lblInactiveCustomers
            // 
            this.lblInactiveCustomers.BackColor = System.Drawing.Color.LightYellow;
            resources.ApplyResources(this.lblInactiveCustomers, "lblInactiveCustomers");
            this.lblInactiveCustomers.Name = "lblInactiveCustomers";
            // 
            // DefaultNewQuoteNoLoading
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.pnlSearchResults);
            this.Controls.Add(this.pnlButtons);
            this.Controls.Add(this.pnlSearchParameters);
            this.Controls.Add(this.pnlQuoteInfo);
            this.Name = "DefaultNewQuoteNoLoading";
            this.Load += new System.EventHandler(this.DefaultNewQuoteNoLoading_Load);
            this.Resize += new System.EventHandler(this.DefaultNewQuoteNoLoading_Resize);
            this.pnlQuoteInfo.ResumeLayout(false);
            this.pnlQuoteInfo.PerformLayout();
            this.groupBoxQuote.ResumeLayout(false);
            this.groupBoxQuote.PerformLayout();
            this.flowLayoutPanelQuote.ResumeLayout(false);
            this.pnlQuoteName.ResumeLayout(false);
            this.pnlQuoteName.PerformLayout();
            this.pnlProjectName.ResumeLayout(false);
            this.pnlProjectName.PerformLayout();
            this.pnlBusinessSegment.ResumeLayout(false);
            this.pnlBusinessSegment.PerformLayout();
            this.pnlOrderType.ResumeLayout(false);
            this.pnlOrderType.PerformLayout();
            this.pnlReferenceNumber.ResumeLayout(false);
            this.pnlReferenceNumber.PerformLayout();
            this.pnlCopyQuote.ResumeLayout(false);
            this.pnlCopyQuote.PerformLayout();
            this.pnlButtons.ResumeLayout(false);
            this.pnlButtons.PerformLayout();
            this.pnlTemplateButton.ResumeLayout(false);
            this.pnlTemplateButton.PerformLayout();
            this.pnlNextButton.ResumeLayout(false);
            this.pnlMainButtons.ResumeLayout(false);
            this.pnlClientButtons.ResumeLayout(false);
            this.pnlSearchResults.ResumeLayout(false);
            this.pnlBelowClientList.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        #endregion

        #region Event Handlers
        /// <summary>
        /// Keeps the edit button's enabled state in step with the search control's notification.
        /// </summary>
        private void EditClientEnabledOrDisabled_Process(bool isEnabled) { butEditClient.Enabled = isEnabled; }

        private void BtnOK_Click(object sender, System.EventArgs e)
        {
            // Only this path calls SetProjectInfo. Next, template creation and client selection
            // close without rebuilding the project data. OK is always returned here, even when the
            // button reads Finish.
            if (!ValidateForm(true))
                return;
            SetProjectInfo();
            SetDataToCloseForm(DialogResult.OK);
        }

        /// <summary>
        /// Keeps the current project info when its name matches the combo text, for example after
        /// btnProjSearch_Click. Otherwise it builds new project data from the typed name.
        /// </summary>
        private void SetProjectInfo()
        {
            //Figure info, set it, then exit.
            if (this.oQuote.ProjectInfo == null || string.IsNullOrEmpty(this.oQuote.ProjectInfo.ProjectName) || this.oQuote.ProjectInfo.ProjectName != this.comboProjectName.Text)
            {
                // Example: the quote holds project "A" with ID 5 and the user types "B". The ID
                // for "B" is looked up by name; if it is not positive, the quote keeps only the
                // name and that ID.
                var projectID = ZALDETIA.CenterpointUI.ProjectsDataControlBusinessLogic.GetProjectID(this.m_oAppObject, this.comboProjectName.Text, string.Empty);
                this.oQuote.ProjectInfo = new ProjectData(this.comboProjectName.Text);
                this.oQuote.ProjectInfo.ProjectID = projectID;
                this.oQuote.ProjectID = projectID;
                if (this.oQuote.ProjectID > 0)
                {
                    // A property cannot be passed by ref, so the project goes through a local
                    // variable and is assigned back after loading.
                    var tmpProject = this.oQuote.ProjectInfo;
                    ZALDETIA.CenterpointUI.ProjectsDataControlBusinessLogic.LoadProject(this.m_oAppObject, ref tmpProject);
                    this.oQuote.ProjectInfo = tmpProject;
                }
            }
        }

        private void btnNext_Click(object sender, System.EventArgs e)
        {
            if (!ValidateForm(true))
            {
                return;
            }
            // Yes tells the host to continue into the workflow after this form.
            SetDataToCloseForm(DialogResult.Yes);
        }

        private void BtnCancel_Click(object sender, System.EventArgs e)
        {
            // Cancel skips validation and leaves the quote unchanged; only the form size is saved.
            // The parent must be a Form for the cast.
            SavePrefs();
            ((Form)this.Parent).DialogResult = DialogResult.Cancel;
        }

        private void butNotes_Click(object sender, System.EventArgs e)
        {
			// The resource word for client is the fallback when no singular client name is
			// configured.
			var clientSingular = CenterpointQuoteControlsResources.Strings.Client;
            if (this.oAppConfig.SystemNameClientSingular != null && this.oAppConfig.SystemNameClientSingular != string.Empty)
				clientSingular = this.oAppConfig.SystemNameClientSingular;

            if (this.clientSearchControl2.ClientIDs.Count > 0)
            {
                // The object set through DataAccess must be an ARemoteDataAccessSQL, or this cast
                // throws. Notes are shown only for the first selected client.
                var remoteDataAccess = (ARemoteDataAccessSQL)this.oDataAccess;
                // Counting first means a client with no notes gets a message instead of an empty
                // notes window.
                if (remoteDataAccess.ClientNoteCount(this.clientSearchControl2.ClientIDs[0]) > 0)
                {
                    var frm = new FormDisplayClientNotes(AppIcon, remoteDataAccess.GetClientNotes(this.clientSearchControl2.ClientIDs[0]));
                    frm.ShowDialog(this);
                }
                else
                {
                    ZALDETIA.CommonLibrary.ZALDETIABox.Show(CenterpointQuoteControlsResources.Strings.NoNotesFor + clientSingular + ".", CenterpointQuoteControlsResources.Strings.Info);
                }
            }
            else
            {
                ZALDETIA.CommonLibrary.ZALDETIABox.Show(CenterpointQuoteControlsResources.Strings.No + clientSingular + CenterpointQuoteControlsResources.Strings.Selected, CenterpointQuoteControlsResources.Strings.Info);
            }
        }

        private void butEditClient_Click(object sender, System.EventArgs e)
        {
            if (this.clientSearchControl2.ClientIDs.Count > 0)
            {
                var remoteDataAccess = (ARemoteDataAccessSQL)this.oDataAccess;
                // Opens the client form in edit mode, prefilled with the first selected client's
                // data.
                var frm = new ZALDETIA.AdministrativeUI.formNewClient(false, oAppConfig, oUser, remoteDataAccess, AppIcon, m_oAppObject, m_oProgrammingPoints);
                frm.SetAllInfo(remoteDataAccess.GetClientData(this.clientSearchControl2.ClientIDs[0]));
                if (frm.ShowDialog(this) == DialogResult.OK)
                {
                    //Load name list
                    this.Clients = remoteDataAccess.GetClientsForUser(oUser.UserID, bManufacturer, false);
                    //Select client
                    this.clientSearchControl2.SelectClient(frm.ClientID);
                }
            }
            else
            {
                // Unlike the notes handler, this message has no fallback word when the singular
                // client name is empty.
                string sClientSingular = oAppConfig.SystemNameClientSingular;
                ZALDETIA.CommonLibrary.ZALDETIABox.Show(CenterpointQuoteControlsResources.Strings.No + sClientSingular + CenterpointQuoteControlsResources.Strings.Selected, CenterpointQuoteControlsResources.Strings.Edit + sClientSingular);
            }
        }

        private void butNewClient_Click(object sender, System.EventArgs e)
        {
            var remoteDataAccess = (ARemoteDataAccessSQL)this.oDataAccess;
            // Opens the same client form in new mode. On OK the list refresh and selection follow
            // the same path as editing.
            var frm = new ZALDETIA.AdministrativeUI.formNewClient(true, oAppConfig, oUser, remoteDataAccess, AppIcon, m_oAppObject, m_oProgrammingPoints);
            if (frm.ShowDialog(this) == DialogResult.OK)
            {
                //Load name list
                this.Clients = remoteDataAccess.GetClientsForUser(oUser.UserID, bManufacturer, false);
                //Select client
                this.clientSearchControl2.SelectClient(frm.ClientID);
            }
        }

        private void btnCreateFromTemplate_Click(object sender, System.EventArgs e)
        {
            // ensure that we have data from the client loaded from the repos if not retail
            // because when someone is searching for a client, that may not be the first one
            // clicked on at this level which means that we don't really have all of the client
            // data ready to go in the client aspects.
            if (!this.m_oAppObject.User.Manufacturer && this.m_oAppObject.NetworkIsAvailable &&
                this.m_oAppObject.User.ValidateSecurity("UseClientSearchForExternalUsers"))
            {
                this.m_oAppObject.SyncClientData(this.clientSearchControl2.ClientIDs[0], true);
                this.m_bClientDataSynced = true;
                this.m_oTemplateList = this.oDataAccess.GetAllTemplatesForClientID(this.clientSearchControl2.ClientIDs[0]);
            }

            // An empty template list returns silently, without validating or closing.
            if (this.m_oTemplateList.Count == 0)
            {
                return;
            }

            if (!this.ValidateForm(true))
            {
                return;
            }
            // The shared creator may change oQuote through the ref argument. The dialog closes
            // only when it reports success.
            if (CreateFromTemplateShared.CreateQuoteFromTemplate(this.m_oTemplateList, ref this.oQuote, this.m_oAppObject, this.m_oProgrammingPoints, this))
            {
                DialogResult eResult = DialogResult.OK;
                if (m_bQuoteWorkflowEnabled)
                {
                    eResult = DialogResult.Yes;
                }
                SetDataToCloseForm(eResult);
            }
        }
        #endregion

        #region [ Form Events ]

        private void DefaultNewQuoteNoLoading_Load(object sender, System.EventArgs e)
        {
            if (this.oUser != null && this.oDataAccess != null)
            {
                // The single-client shortcut applies to non-manufacturer users. It also applies to
                // manufacturers with restricted clients when internal client associations are
                // allowed; oAppConfig is read only for manufacturers.
                if (!oUser.Manufacturer || ((oUser.Manufacturer == true && oUser.ManufacturerRestrictedClients == true) && oAppConfig.AllowInternalUserClientAssociations))
                {
                    if (oDataAccess.GetClientsForUserCount(oUser.UserID, false) == 1)
                    {
                        // With bLoadInitialList set, the Clients setter has already run the
                        // search, so it is not repeated.
                        if (!bLoadInitialList)
                        {
                            this.clientSearchControl2.DoSearch(false);
                        }

                        this.clientSearchControl2.SelectFirstClient();
                        this.clientSearchControl2.ListviewHandle();

                        // With exactly one client selected, the list and client buttons are
                        // hidden, leaving only the quote fields. The handler afterwards reads
                        // m_oAppObject.AppConfig, so AppObject must be set before the control
                        // loads.
                        pnlSearchResults.Visible = false;
                        pnlClientButtons.Visible = false;
                        pnlBelowClientList.Visible = false;
                    }
                }
            }

            // replace TOKENS with app config values
            lblQuoteName.Text = string.Format(lblQuoteName.Text, this.m_oAppObject.AppConfig.SystemNameRetailQuoteSingularCaps);
        }

        private void DefaultNewQuoteNoLoading_Resize(object sender, EventArgs e)
        {
            // adjust panels to stop scroll bar
            this.flowLayoutPanelQuote.MaximumSize = new Size(this.Width, 0);
            this.flowLayoutPanelQuote.MinimumSize = new Size(0, 0);

            foreach (Control ctrl in this.flowLayoutPanelQuote.Controls)
            {
                if (ctrl is Panel)
                {
                    // Each panel child gets half the usable width, giving two columns. Example:
                    // width 700, padding 3 per side, margins 3 per side gives (700-3-3-6-6)/2 =
                    // 341. Children that are not panels keep their width.
                    ctrl.Width = (this.flowLayoutPanelQuote.Width
                        - this.flowLayoutPanelQuote.Padding.Left
                        - this.flowLayoutPanelQuote.Padding.Right
                        - 2 * ctrl.Margin.Left
                        - 2 * ctrl.Margin.Right) / 2;
                }
            }
        }

        private void btnProjSearch_Click(object sender, EventArgs e)
        {
            #region Code logic
            int projID = -1;
            string projName = string.Empty;
            string oppID = string.Empty;
            ProjectData projData = new ProjectData();

            // Nothing happens without a quote or when the search is abandoned. The ref arguments
            // return the chosen project.
            if (oQuote != null && ZALDETIA.CenterpointUI.ProjectsDataControlBusinessLogic.DoProjectSearch(this.m_oAppObject, ref projID, ref projName, ref oppID))
            {
                projData.ProjectName = projName;
                projData.ProjectID = projID;
                projData.OpportunityID = oppID;
                // Project data is written straight into the quote, including the opportunity ID.
                // Because the combo then shows the same name, SetProjectInfo keeps this data on
                // OK.
                this.oQuote.ProjectID = projID;
                this.oQuote.ProjectInfo = projData;
                if (!comboProjectName.Items.Contains(projName))
                {
                    comboProjectName.Items.Add(projName);
                }
                comboProjectName.SelectedItem = projName;
            }
            #endregion
        }

        #endregion

        #region [ Private Methods ]

        private void SavePrefs()
        {
            //Save size and position
            System.Drawing.Rectangle rect = new System.Drawing.Rectangle(this.Left, this.Top, this.Width, this.Height);
            // Stores the control's bounds relative to its parent. IdealSize later reads the width
            // and height back. ApplicationPreferences must be set.
            ApplicationPreferences.RectFormNewQuote = rect;
        }

        private bool ValidateForm(bool ShowErrors)
        {
            // Receives the question generator's message when a question fails.
            string sQuestion = string.Empty;

            //Validate quote name
            if (this.txtQuoteName.Text.Trim().Length == 0)
            {
                // Each failure sets the hosting form's DialogResult to None so the dialog stays
                // open. Focus still moves when no message is shown.
                this.ParentForm.DialogResult = DialogResult.None;
                if (ShowErrors)
                {
                    ZALDETIA.CommonLibrary.ZALDETIABox.Show(CenterpointQuoteControlsResources.Strings.PleaseInputQuoteNameToContinue, CenterpointQuoteControlsResources.Strings.Warning);
                }
                this.txtQuoteName.Focus();
                return false;
            }

            //Validate Project name
            if (this.comboProjectName.Text.Length == 0)
            {
                this.ParentForm.DialogResult = DialogResult.None;
                if (ShowErrors)
                {
                    ZALDETIA.CommonLibrary.ZALDETIABox.Show(CenterpointQuoteControlsResources.Strings.PleaseInputProjectNameToContinue, CenterpointQuoteControlsResources.Strings.Warning);
                }
                this.comboProjectName.Focus();
                return false;
            }

            // Questions are checked only when ValidateNewQuoteQuestions is on. The generator fills
            // sQuestion with the text to show.
            if (this.m_bValidateNewQuoteQuestions && !this.m_oQuestionsControlGenerator.ValidateNewQuoteQuestions(ref sQuestion))
            {
                this.ParentForm.DialogResult = DialogResult.None;
                if (ShowErrors)
                {
                    ZALDETIA.CommonLibrary.ZALDETIABox.Show(sQuestion, 
                        CenterpointQuoteControlsResources.Strings.Warning);
                }
                return false;
            }

            //Validate business segment selected
            if (this.m_bConstructionTypeIsVisible || this.m_bBusinessSegmentIsVisible)
            {
                // An item whose text is empty counts as no selection.
                if (this.comboBusinessSegment.SelectedItem == null || this.comboBusinessSegment.SelectedItem.ToString() == "")
                {
                    this.ParentForm.DialogResult = DialogResult.None;
                    if (ShowErrors)
                    {
                        ZALDETIA.CommonLibrary.ZALDETIABox.Show(CenterpointQuoteControlsResources.Strings.PleaseSelectThe
                            + this.oAppConfig.BusinessSegmentText +
                            CenterpointQuoteControlsResources.Strings.ToContinue, CenterpointQuoteControlsResources.Strings.Warning);
                    }
                    return false;
                }
            }

            //Validate order type selected
            if (this.m_bConstructionTypeIsVisible || this.m_bOrderTypeIsVisible)
            {
                if (this.comboOrderType.SelectedItem == null || this.comboOrderType.SelectedItem.ToString() == "")
                {
                    this.ParentForm.DialogResult = DialogResult.None;
                    if (ShowErrors)
                    {
                        ZALDETIA.CommonLibrary.ZALDETIABox.Show(CenterpointQuoteControlsResources.Strings.PleaseSelectThe
                            + this.oAppConfig.OrderTypeText +
                            CenterpointQuoteControlsResources.Strings.ToContinue, CenterpointQuoteControlsResources.Strings.Warning);
                    }
                    return false;
                }
            }

            // The search control applies its own client checks and error display.
            if (!this.clientSearchControl2.ValidateForm(ShowErrors, false))
            {
                return false;
            }
			// When client selection is part of the form, having no selected client fails here with
			// no message and no DialogResult reset.
			if (!this.oAppConfig.RemoveClientSelectionFromNewQuoteForm && this.clientSearchControl2.SelectedItemCount == 0)
			{
				return false;
			}

            // Retail users may create a service order only for a client with a positive license ID
            // for that module. The first selected client, or Guid.Empty, is checked.
            if (this.oQuote != null && this.oQuote.ChildType == ZALDETIA.CommonLibrary.Quotation.ChildQuoteTypes.ServiceOrder // SO
                   && this.oUser.UserContext == ZALDETIA.CommonLibrary.UserContexts.Retail)
            {
                if (m_oAppObject.DataAccess.GetLicenseIDForClient(this.ClientID, CommonLibrary.LicensedModules.ServiceOrder.ToString()) <= 0)
                {
                    this.ParentForm.DialogResult = DialogResult.None;
                    if (ShowErrors)
                    {
                        ZALDETIA.CommonLibrary.ZALDETIABox.Show(CenterpointQuoteControlsResources.Strings.YouAreNotLicensedToCreateA
                            + this.m_oAppObject.AppConfig.ServiceOrderButtonCaption 
                            + CenterpointQuoteControlsResources.Strings.ForThis 
                            + m_oAppObject.AppConfig.SystemNameClientSingular 
                            + ".", 
                            CenterpointQuoteControlsResources.Strings.InvalidSelection);
                    }
                    return false;
                }
            }

            return true;
        }

        private void clientSearchControl2_ClientSelectedForTemplates(System.Guid clientID, bool isClientSelectedIndexChanged)
        {
            // Cleared on every selection, so a sync done for an earlier client does not carry
            // over.
            this.m_bClientDataSynced = false;
            if (clientID != Guid.Empty)
            {
                // Local templates are tried first. For external users with network access, the
                // remote store is asked only whether templates exist; the list itself is fetched
                // later by the template button.
                this.m_oTemplateList = this.m_oAppObject.DataAccess.GetAllTemplatesForClientID(clientID);

                bool bHasTemplates = false;
                if (this.m_oTemplateList.Count > 0)
                {
                    bHasTemplates = true;
                }
                else
                {
                    // for external users, check the remote data for templates of this client
                    if (!this.m_oAppObject.User.Manufacturer && this.m_oAppObject.NetworkIsAvailable &&
                        this.m_oAppObject.User.ValidateSecurity("UseClientSearchForExternalUsers"))
                    {
                        if (this.m_oAppObject.RemoteDataAccess.HasTemplates(clientID))
                        {
                            bHasTemplates = true;
                        }
                    }
                }

                // The button also needs the local template sync to have finished.
                this.btnCreateFromTemplate.Enabled = bHasTemplates
                    && this.m_oAppObject.GetLocalSyncCompletedStatus(
                       WeltaRia.WebCommon.LoginSynchronizationCategories.Templates);
            }
            else
            {
                // An empty ID clears the list, which also stops SkipUserDialog from treating
                // templates as present.
                this.m_oTemplateList.Clear();
                this.btnCreateFromTemplate.Enabled = false;
            }
        }

        private void clientSearchControl2_ClientSelected(Guid clientID, bool isClientSelectedIndexChanged)
        {
            // A change of selection only refreshes dependent controls through the programming
            // point. Any other notification is treated as a request to finish, so it validates and
            // closes.
            if (isClientSelectedIndexChanged)
            {
                this.RefreshUI(this.clientSearchControl2, clientID);
                return;
            }

            if (!this.ValidateForm(true))
            {
                return;
            }

            DialogResult eResult = DialogResult.OK;
            if (m_bQuoteWorkflowEnabled)
            {
                eResult = DialogResult.Yes;
            }
            SetDataToCloseForm(eResult);
        }

        /// <summary>
        /// Refreshes the controls contained in this UI based on programming logic
        /// </summary>
        /// <param name="changedControl">The control that instigated the refresh of the UI</param>
        /// <param name="ID">The ID related to the control that instigated the refresh.</param>
        private void RefreshUI(System.Windows.Forms.Control changedControl, System.Guid ID)
        {
            // Only the business segment combo is offered to the programming point as a control it
            // may change after the selection.
            Dictionary<string, System.Windows.Forms.Control> dctSelectionChangeableControls = new Dictionary<string, System.Windows.Forms.Control>();
            dctSelectionChangeableControls.Add(
                this.comboBusinessSegment.Name, this.comboBusinessSegment);

            AfterAChangeInNewQuoteControlRefreshUIParam paramsToPP = new AfterAChangeInNewQuoteControlRefreshUIParam(
                changedControl, dctSelectionChangeableControls, this.m_oAppObject, 
                ID, this.oQuote);
            this.m_oProgrammingPoints.AfterAChangeInNewQuoteControlRefreshUI(paramsToPP);
            return;
        }
        /// <summary>
        /// Time to close the form, call this method to get the data to them
        /// </summary>
        private void SetDataToCloseForm(System.Windows.Forms.DialogResult eResult)
        {
            // The search control writes its client data into the quote first. The casts below
            // assume that ValidateForm has passed, which ensures a selection in every visible
            // combo; every caller validates first.
            this.clientSearchControl2.SetDataToCloseForm(false, this.m_bClientDataSynced, this.oQuote);

            //Save size and position
            if (((Form)this.Parent).Modal)
                SavePrefs();

            //Quote Data

            if (this.m_bReferenceNumberIsVisible)
            {
                this.oQuote.IntegrationID = this.txtReferenceNumber.Text;
            }

            // Retail fields
            if (this.m_bConstructionTypeIsVisible || this.m_bBusinessSegmentIsVisible)
            {
                this.oQuote.BusinessSegment = ((BusinessSegment)this.comboBusinessSegment.SelectedItem).ID;
            }
            else
            {
                this.oQuote.BusinessSegment = 0;
            }

            if (this.m_bConstructionTypeIsVisible || this.m_bOrderTypeIsVisible)
            {
                this.oQuote.OrderType = ((OrderType)this.comboOrderType.SelectedItem).ID;
            }
            else
            {
                // When copying with the order type hidden, the parent quote's order type is kept;
                // otherwise it is reset to 0.
                if (bCopyQuote)
                {
                    this.oQuote.OrderType = this.ParentQuote.OrderType;
                }
                else
                {
                    this.oQuote.OrderType = 0;
                }
            }

            // Serializes the answers into the same string the Quote setter loads back.
            // DialogResult is set last, after the quote holds all the data.
            this.oQuote.NewQuoteQuestionValues = this.m_oQuestionsControlGenerator.GetNewQuoteQuestionAnswers();
            
            ((System.Windows.Forms.Form)(this.Parent)).DialogResult = eResult;
        }

        /// <summary>
        /// Constructs a new Quote questions panel.
        /// In addition to this class and the class constructing the object, this panel requires information
        /// from the Attributes class to determine what panels are added.
        /// </summary>
        /// <param name="appConfig">An instance of the application configuration object from which to look up values.</param>
        public void LoadNewQuoteQuestions(ZALDETIA.ApplicationConfiguration.clsApplicationConfiguration appConfig)
        {
            // A new generator replaces any earlier one. If loading reports no questions, no
            // controls are added, but validation and answer serialization still go through this
            // generator. Question controls follow the five fixed panels in the flow layout.
            this.m_oQuestionsControlGenerator = new DorroTo.NewQuoteQuestions.NewQuoteQuestionsGenerator();
            if (this.m_oQuestionsControlGenerator.LoadNewQuoteQuestions(appConfig))
            {
                // add the controls
                foreach (System.Windows.Forms.Control currentControl in this.m_oQuestionsControlGenerator.QuestionsToControls)
                {
                    this.flowLayoutPanelQuote.Controls.Add(currentControl);
                }
            }
        }
        #endregion
    }
}
