/*
 * Runs a modal dialog that creates or edits one client record: billing details, credit settings,
 * markup or discount limits, two-step companies, card details and, when configured, quoting
 * preferences. The constructor hides tabs according to the user's security rights and the
 * configuration. SetAllInfo then copies a ClientData into the controls, restricts editing and asks
 * for the record lock. Submit validates the text fields through EditFields and builds a new
 * ClientData from the controls and the form's held state. It saves only while the lock is still
 * held, then releases it; cancelling releases it through FormClosing.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Collections.Generic;

using ZALDETIA.ApplicationObject;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.CommonLibrary;
using WeltaRia.WebCommon;
using ZALDETIA.QuotePreferences;
using ZALDETIA.CommonLibrary.Preferences;
using ZALDETIA.User;
using ZALDETIA.GeneralUI;
using WeltaRia.ProgrammingPoints;
using ZALDETIA.CommonLibrary.Quotation;

namespace ZALDETIA.UserManagement
{
    /// <summary>
    /// The dialog expects SetAllInfo to run after construction. Submit, Add company and Edit
    /// company all read m_CurrentEditClient, which only SetAllInfo assigns.
    /// </summary>
    public class ClientInfo : System.Windows.Forms.Form
    {
        /// <summary>
        /// The help provider is created in the constructor rather than in InitializeComponent, and
        /// it is set up for this form alone.
        /// </summary>
        private HelpProvider hpHelpProvider;
        /// <summary>
        /// Compiled help file that the help provider opens. HELP_FILE_TOPIC names the page inside
        /// it, which HelpNavigator.Topic jumps to when F1 or the title-bar help button is used.
        /// </summary>
        private const string HELP_FILE_NAME =
            "CenterPoint.chm";
        private const string HELP_FILE_TOPIC =
            "CenterPoint/Client_Management/Client_Form.htm";

        private clsApplicationConfiguration m_ConfigObject;
        private clsApplicationObject m_oAppObject;
        private System.Windows.Forms.Button btn_Submit;
        private System.Windows.Forms.ErrorProvider errorProvider1;
        private System.Windows.Forms.TextBox textBillingName;
        private System.Windows.Forms.TextBox textClientName;
        private System.Windows.Forms.Label label11;
        private System.Windows.Forms.Label label10;
        private System.Windows.Forms.Label label9;
        private System.Windows.Forms.Label lblBillZip;
        private System.Windows.Forms.Label lblBillState;
        private System.Windows.Forms.Label label6;
        private System.Windows.Forms.Label label5;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.Label lblClientName;
        private System.Windows.Forms.Button btn_Cancel;
        private System.Windows.Forms.TextBox textMaxMarkupAmt;
        private System.Windows.Forms.TextBox textMinMarkupAmt;
        private System.Windows.Forms.TextBox textMaxMarkupPct;
        private System.Windows.Forms.TextBox textMinMarkupPct;
        private System.Windows.Forms.TextBox textIntegrationID;
        private System.Windows.Forms.TextBox textBillingFax;
        private System.Windows.Forms.TextBox textBillingPhone;
        private System.Windows.Forms.TextBox textBillingZip;
        private System.Windows.Forms.TextBox textBillingState;
        private System.Windows.Forms.TextBox textBillingCity;
        private System.Windows.Forms.TextBox textBillingAddress3;
        private System.Windows.Forms.TextBox textBillingAddress2;
        private System.Windows.Forms.TextBox textBillingAddress1;
        private System.Windows.Forms.Label label16;
        private System.Windows.Forms.TextBox textClientID;
        private System.Windows.Forms.MainMenu mainMenu;
        private System.Windows.Forms.Splitter splitter1;
        private System.Windows.Forms.Label label17;
        private System.Windows.Forms.Label lblCreditLimit;
        private System.Windows.Forms.Label label19;
        private System.Windows.Forms.ComboBox comboCreditHold;
        private System.Windows.Forms.TextBox textCreditLimit;
        private System.Windows.Forms.TextBox textProductionPriority;
        private System.Windows.Forms.Button butComment;
        private System.Windows.Forms.Button butTerms;
        private System.Windows.Forms.GroupBox grpMarkupDiscountLimits;
        private System.Windows.Forms.RadioButton radioMarkup;
        private System.Windows.Forms.RadioButton radioDiscount;
        private System.Windows.Forms.Label lblMaxMarkupAmt;
        private System.Windows.Forms.Label lblMinMarkupAmt;
        private System.Windows.Forms.Label lblMaxMarkupPct;
        private System.Windows.Forms.Label lblMinMarkupPct;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.Panel panel2;
        private System.Windows.Forms.ListBox listCompanies;
        private System.Windows.Forms.Button butAddCompany;
        private System.Windows.Forms.Button butEdit;
        private System.Windows.Forms.Button butDelete;
        private System.Windows.Forms.GroupBox groupCompany;
        private System.Windows.Forms.TextBox textBillingTo;
        private System.Windows.Forms.Label label12;
        private System.Windows.Forms.TextBox textEmail;
        private System.Windows.Forms.Label label13;
        private CheckBox chkHasCreditLimit;
        private TextBox textBillingCountry;
        private Label lblBillCountry;
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;
        /// <summary>
        /// Copied from the loaded client and written back unchanged on Submit, because no control
        /// on the form edits it.
        /// </summary>
        private List<int> m_lBrandIDs;
        private TabControl tabsClient;
        private TabPage tabGeneral;
        private TabPage tabAddresses;
        private ComboBox comboClientType;
        private Label lblClientType;
        /// <summary>
        /// Parsed from the client's security XML in SetAllInfo and changed in place by the two
        /// name/value buttons. Submit serializes it back. It starts as an empty list, so
        /// serialization still has an object if SetAllInfo never replaced it.
        /// </summary>
        private SecurityAttributeList m_lSecuritySettings = new SecurityAttributeList();
        /// <summary>
        /// Read only in the constructor, where it decides whether the reports button is visible.
        /// </summary>
        private bool isCurrentManufacturer;
        private WeltaRia.WebCommon.UserDataMgt m_CurrentLoggedInUser;
        private Button butReports;
        /// <summary>
        /// When true, the constructor puts a fresh GUID in the ID box. SetAllInfo then skips taking
        /// the lock and CancelForm skips releasing it.
        /// </summary>
        private bool isNewClient;
        private Button butTreeTagNameValues;
        private Button butConfiguratorNameValues;
        private Button butCreditCard;
        /// <summary>
        /// Set true only in SetAllInfo, when the configuration grants full client control and the
        /// user is a manufacturer. It also gates the client type check in EditFields.
        /// </summary>
        private bool m_bFullEdit;
        private TabPage tabPreferences;
        private PreferencesDisplay ctlPreferences;
        /// <summary>
        /// The record handed to SetAllInfo. Its ClientID names the lock to release, and its
        /// AllowTwoStepCompanyDiscounts flag decides whether company discounts are fetched.
        /// </summary>
        private WeltaRia.WebCommon.ClientData m_CurrentEditClient;
        private ZALDETIA.User.clsUser m_User;
        /// <summary>
        /// Holds an empty list until SetAllClients replaces it; only the reports dialog reads it.
        /// </summary>
        private WeltaRia.WebCommon.ClientDataList m_oAllClients;
        private CheckBox chkNeedsAttention;
        /// <summary>
        /// These three values have no text box of their own. The comment and terms are edited
        /// through FormEditText dialogs, and ExtraData is passed from load to save unchanged.
        /// </summary>
        private string sExtraData;
        private string sComment;
        private string sTerms;
        /// <summary>
        /// Cache for the client's discounts. It is fetched at most once per form, on the first Add
        /// or Edit company when the client allows two-step company discounts. Otherwise it stays
        /// null and null is what CompanyInfo receives.
        /// </summary>
        private ZALDETIA.CommonLibrary.DiscountInfoList m_lCurrentClientDiscounts;
        /// <summary>
        /// Working list of the client's companies, saved with the client. Delete only flags an
        /// entry WasDeleted and drops it from the list box, so the entry stays here and is sent
        /// with that flag.
        /// </summary>
        private TwoStepCompanyDataList _companies;
        /// <summary>
        /// Filled from the client in SetAllInfo and replaced by the card dialog's result on OK.
        /// Submit copies it into the saved record.
        /// </summary>
        private ZALDETIA.CommonLibrary.CreditCardInfo m_oCreditCardInfo;
        private Label lblMobilePhone;
        private TextBox txtBillMobile;
        private AProgrammingPoints m_oProgrammingPoints;
        private TabPage tabCustom;
        private Panel pnlAutoGenerateReport;
        private CheckBox chkAutoGenerateReport;
        /// <summary>
        /// Starts true. It becomes false when the lock is refused, when no tab is left, after a
        /// successful save, or when the lock is found lost. While it is false, Submit saves nothing
        /// and CancelForm releases nothing.
        /// </summary>
        private bool _lockObtained = true;
        private Panel pnlButton;

        public ClientInfo(
            bool isNewClient,
            bool isCurrentManufacturer,
            WeltaRia.WebCommon.UserDataMgt LoggedInUser,
            ZALDETIA.ApplicationConfiguration.clsApplicationConfiguration ConfigObject,
            ZALDETIA.User.clsUser User,
            System.Drawing.Icon icon,
            clsApplicationObject AppObject,
            WeltaRia.ProgrammingPoints.AProgrammingPoints programmingPoints)
        {
            // Must come first, since every later step in the constructor touches controls that
            // InitializeComponent creates.
            InitializeComponent();

            this.hpHelpProvider = 
                new System.Windows.Forms.HelpProvider();

            // The title-bar help button can appear only because the designer turns off the
            // minimize and maximize boxes.
            this.HelpButton = true;

			// Initialize the help provider object.
			// 
			this.hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            
			// Set the HelpKeyword and HelpNavigator properties
            // for the ClientInfo form.
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, 
                System.Windows.Forms.HelpNavigator.Topic);

            hpHelpProvider.SetShowHelp(this,true);

			this.Icon = icon;
			
			// Save configuration and application objects.
			m_oAppObject = AppObject;

            this.isCurrentManufacturer = isCurrentManufacturer;
            this.m_CurrentLoggedInUser = LoggedInUser;
            this.m_ConfigObject = ConfigObject;
            this.m_User = User;
            this.m_oProgrammingPoints = programmingPoints;
            _companies = new TwoStepCompanyDataList();

            // Removing a tab only hides it: its controls still exist, so SetAllInfo still fills
            // them and Submit still reads them back into the saved record.
            if (m_User.ValidateSecurity("HideClientAddressesTab"))
            {
                tabsClient.TabPages.Remove(tabAddresses);
            }

            butReports.Visible = isCurrentManufacturer;

            // The client type label and combo appear only when dealer client types are in use;
            // EditFields then also demands a choice.
            lblClientType.Text = m_ConfigObject.SystemNameClientSingular + " type:";
            lblClientType.Visible = m_ConfigObject.UseDealerClientType;
            comboClientType.Visible = m_ConfigObject.UseDealerClientType;

            this.isNewClient = isNewClient;
            if (isNewClient)
            {
                // The text must stay a valid GUID string, since Submit, Add company and Reports
                // all turn it back into a Guid with new Guid.
                this.textClientID.Text = Guid.NewGuid().ToString();
            }

            // Users holding either two-step right never see the companies group; it is shown for
            // everyone else.
            if (User.ValidateSecurity("TwoStepUser")|| User.ValidateSecurity("TwoStep"))
            {
                groupCompany.Visible = false;
            }
            else
            {
                groupCompany.Visible = true;
            }

            m_oAllClients = new ClientDataList();
            // Index 0 means no credit hold and index 1 means hold. SetAllInfo and Submit map
            // CreditHold to and from these positions, so the item order must not change.
            comboCreditHold.Items.Clear();
            comboCreditHold.Items.Add("No");
            comboCreditHold.Items.Add("Yes");
            comboCreditHold.SelectedIndex = 0;

            chkNeedsAttention.Checked = false;

            // Items follow the enum's declaration order as readable strings, so index 0 is the
            // enum's first value. EditFields treats that value as no choice when dealer client
            // types are on. Load and save convert labels back through ConvertFromReadableString,
            // so each label must map back to its own value.
            comboClientType.Items.Clear();
            foreach(DealerClientType DCType in Enum.GetValues(typeof(DealerClientType))){
                comboClientType.Items.Add(DealerClientTypeStatic.ConvertToReadableString(DCType));
            }
            comboClientType.SelectedIndex = 0;

            // A configured singular name replaces the window title and the name label; a null or
            // empty name leaves the designer text in place.
            string sClientName = m_ConfigObject.SystemNameClientSingular;
            if (sClientName != null && sClientName.Length > 0)
            {
                this.Text = sClientName;
                this.lblClientName.Text = sClientName + " name:";
            }

            if (m_User.ValidateSecurity("HideClientGeneralTab"))
            {
                tabsClient.TabPages.Remove(tabGeneral);
            }

            // The preferences tab stays only when client preferences are enabled and not hidden
            // for this user. With ViewClientPreferencesOnly, every other tab is stripped, so only
            // preferences can be reached. That right is read from the application object's user,
            // not from the User argument.
            if (!m_ConfigObject.UseClientPreferences || m_User.ValidateSecurity("HideClientPreferencesTab"))
            {
                tabsClient.TabPages.Remove(tabPreferences);
            }
            else
            {
                if (m_oAppObject.User.ValidateSecurity("ViewClientPreferencesOnly"))
                {
                    tabsClient.TabPages.Clear();
                    tabsClient.TabPages.Add(tabPreferences);
                }
            }

            // The custom tab survives only when auto-generating the sent quote XML file is
            // enabled; a configured label, if any, replaces its checkbox text.
            if(m_ConfigObject.EnableAutoGenerateSentQuoteXMLFile)
            {
                if(!string.IsNullOrEmpty(m_ConfigObject.AutoGenerateSentXMLFileLabel))
                {
                    chkAutoGenerateReport.Text = m_ConfigObject.AutoGenerateSentXMLFileLabel;
                }
            }
            else
            {
                tabsClient.TabPages.Remove(tabCustom);
            }
            // The programming point runs last, so it sees the final tab set and labels. SetAllInfo
            // runs after the constructor and can overwrite any field values the hook sets.
            var afterInitializeClientInfoParameters = new AfterInitializeClientInfoParameters()
            {
                ClientInfo = this
            };
            m_oProgrammingPoints.AfterInitializeClientInfo(afterInitializeClientInfoParameters);
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // components holds only the designer-created items, such as the menu and the error
            // provider.
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Only the reports dialog uses this list.
        /// </summary>
        public void SetAllClients(ClientDataList Clients)
        {
            this.m_oAllClients = Clients;
        }

        /// <summary>
        /// Fills the controls first, then restricts editing by rights, then loads preferences and
        /// finally asks for the lock. Because the lock comes last, a refused lock can turn the
        /// whole filled form read-only.
        /// </summary>
        public void SetAllInfo(ClientData Client)
        {
            m_CurrentEditClient = Client;
            this.textClientID.Text = Client.ClientID.ToString();
            this.textBillingAddress1.Text = Client.BillAddress1;
            this.textBillingAddress2.Text = Client.BillAddress2;
            this.textBillingAddress3.Text = Client.BillAddress3;
            this.textBillingCity.Text = Client.BillCity;
            this.textBillingFax.Text = Client.BillFax;
            this.textBillingName.Text = Client.BillName;
            this.textBillingTo.Text = Client.BillTo;
            this.textBillingPhone.Text = Client.BillPhone;
            this.txtBillMobile.Text = Client.BillMobilePhone;
            this.textBillingState.Text = Client.BillState;
            this.textBillingZip.Text = Client.BillZip;
            this.textBillingCountry.Text = Client.BillCountry;
            this.textClientName.Text = Client.ClientName;
            this.textIntegrationID.Text = Client.IntegrationID;
            this.textProductionPriority.Text = Client.ProductionPriority.ToString();
            this.textEmail.Text = Client.Email;
            this.textCreditLimit.Text = Client.CreditLimit.ToString();
            this.chkHasCreditLimit.Checked = Client.ClientHasCreditLimit;

            if (Client.CreditHold == true)
                this.comboCreditHold.SelectedIndex = 1;
            else
                this.comboCreditHold.SelectedIndex = 0;
            
            this.chkNeedsAttention.Checked = Client.NeedsAttention;

            // Looks for the label whose enum value equals the stored integer. If no label matches,
            // the selection stays at index 0 from the constructor.
            foreach (string label in comboClientType.Items){
                if((int)DealerClientTypeStatic.ConvertFromReadableString(label) == Client.DealerClientType){
                    comboClientType.SelectedItem = label;
                    break;
                }
            }

            this.sExtraData = Client.ExtraData;
            this.sComment = Client.Comment;
            this.sTerms = Client.ClientTerms;

            m_lSecuritySettings = ZALDETIA.User.UserSecurityParser.ParseSecurityXML(Client.clientSecurityXML, true);

            // -1 marks a limit as not set and leaves its box untouched. Percentages are stored as
            // fractions and shown times 100, so 0.15 appears as 15; Submit divides by 100 again.
            if (Client.MaxMarkupAmt != -1)
            {
                this.textMaxMarkupAmt.Text = Client.MaxMarkupAmt.ToString();
            }

            if (Client.MaxMarkupPct != -1)
            {
                this.textMaxMarkupPct.Text = (Client.MaxMarkupPct * 100).ToString();
            }

            if (Client.MinMarkupAmt != -1)
            {
                this.textMinMarkupAmt.Text = Client.MinMarkupAmt.ToString();
            }

            if (Client.MinMarkupPct != -1)
            {
                this.textMinMarkupPct.Text = (Client.MinMarkupPct * 100).ToString();
            }

            // MarkupType 0 means markup and any other value means discount. Checking a radio fires
            // its CheckedChanged handler, which relabels the four limit boxes.
            if (Client.MarkupType == 0)
            {
                this.radioMarkup.Checked = true;
            }
            else
            {
                this.radioDiscount.Checked = true;
            }

            // Replaces both the list box items and _companies with the client's companies.
            LoadCompanies(Client);

            //load any credit card info for the client
            m_oCreditCardInfo.CardType = (ZALDETIA.CommonLibrary.CreditCardTypes)Client.CreditCardType;
            m_oCreditCardInfo.CardNumber = Client.CreditCardNumber;
            m_oCreditCardInfo.ExpirationDate = Client.CreditCardExpirationDate;
            m_oCreditCardInfo.NameOnCard = Client.CreditCardNameOnCard;
            m_oCreditCardInfo.StreetAddress = Client.CreditCardStreetAddress;
            m_oCreditCardInfo.ZipCode = Client.CreditCardZipCode;

            // The name/value buttons are shown only to manufacturer users, whatever the edit mode.
            this.butTreeTagNameValues.Visible = m_User.Manufacturer;
            this.butConfiguratorNameValues.Visible = m_User.Manufacturer;                                                
            // Without full control, every client field is disabled, and only the four limit boxes
            // and the two radios follow the EditMargin right.
            if (m_ConfigObject.FullClientControl && m_User.Manufacturer)
            {
                this.m_bFullEdit = true;
            }
            else
            {
                this.textClientID.Enabled = false;
                this.textBillingAddress1.Enabled = false;
                this.textBillingAddress2.Enabled = false;
                this.textBillingAddress3.Enabled = false;
                this.textBillingCity.Enabled = false;
                this.textBillingFax.Enabled = false;
                this.textBillingName.Enabled = false;
                this.textBillingTo.Enabled = false;
                this.textBillingPhone.Enabled = false;
                this.txtBillMobile.Enabled = false;
                this.textBillingState.Enabled = false;
                this.textBillingZip.Enabled = false;
                this.textBillingCountry.Enabled = false;
                this.textClientName.Enabled = false;
                this.textIntegrationID.Enabled = false;
                this.textCreditLimit.Enabled = false;
                this.chkHasCreditLimit.Enabled = false;
                this.comboCreditHold.Enabled = false;
                this.chkNeedsAttention.Enabled = false;
                this.textProductionPriority.Enabled = false;
                this.butComment.Enabled = false;
                this.butTerms.Enabled = false;
                this.textEmail.Enabled = false;
                this.comboClientType.Enabled = false;

                bool editMargin = m_User.ValidateSecurity("EditMargin");

                this.textMaxMarkupAmt.Enabled = editMargin;
                this.textMaxMarkupPct.Enabled = editMargin;
                this.textMinMarkupAmt.Enabled = editMargin;
                this.textMinMarkupPct.Enabled = editMargin;

                this.radioDiscount.Enabled = editMargin;
                this.radioMarkup.Enabled = editMargin;
            }

            // Runs after the branch above, so the credit limit controls finally follow
            // configuration and the loaded checkbox state. For a manufacturer user with the box
            // checked, it enables the credit limit text even in the restricted branch.
            EnableCreditLimitInformation();

            // Display state name (if defined)
            if (m_ConfigObject.SystemNameStateName != "")
                this.lblBillState.Text = "Bill " + m_ConfigObject.SystemNameStateName + ":";

            // Display zip name (if defined)
            if (m_ConfigObject.SystemNameZipName != "")
                this.lblBillZip.Text = "Bill " + m_ConfigObject.SystemNameZipName + ":";

            m_lBrandIDs = Client.BrandIDs;

            // An empty serialization leaves a default QuotingPreferences. The control is set up
            // with the newest dealer configurator version and with the brands allowed for this
            // user and client under the application's brand filter.
            if (m_ConfigObject.UseClientPreferences)
            {
                QuotingPreferences preferences = new QuotingPreferences();
                if (!String.IsNullOrEmpty(Client.SerializedQuotingPreferences))
                {
                    preferences.LoadSerialization(Client.SerializedQuotingPreferences);
                }

                ZALDETIA.CommonLibrary.ConfiguratorStruct config = this.m_oAppObject.LocalDataAccess.GetNewestVersion(this.m_oAppObject.LocalDataAccess.GetConfiguratorID(ConfiguratorTypes.Dealer));

                Guid clientGuid = Client == null ? Guid.Empty : Client.ClientID;

                bool useCustomerListPriceCodes = Client.UseCustomerListPriceCodes;

                var dicountCodeList = m_oAppObject.DataAccess.GetAllDiscountCodes();

                List<int> brandIDs = m_oAppObject.DataAccess.GetBrandsAllowed(m_oAppObject.AppConfig.BrandFilter , m_oAppObject.User.UserID, clientGuid, true);

                ctlPreferences.Initialize(m_oAppObject, config, PreferenceTypes.Client, null, useCustomerListPriceCodes, preferences, dicountCodeList, clientGuid, brandIDs, m_oProgrammingPoints);

                // The margins and markup type are pushed into the preferences control after the
                // limit boxes and radios were loaded above, so it starts from the same values the
                // form shows.
                UpdateMarginsForPreferences();

                ctlPreferences.SetMarkupType(radioDiscount.Checked ? MarkupTypes.Discount : MarkupTypes.Markup);
            }

            chkAutoGenerateReport.Checked = Client.EnableAutoGenerateSentQuoteXMLFile;

            // Empty user name and minimum time are only starting values, since GetClientLock fills
            // both through out.
            IUserManagementDataAccess oUserManagementDataAccess = ClassLibrary.CreateDataAccess(m_ConfigObject, m_User);
            string LockedByUser = string.Empty;
            System.DateTime LockTime = DateTime.MinValue;

            // TabCount is 0 when every tab was removed. Then no lock is requested and
            // _lockObtained goes false, so Submit saves nothing and closing releases nothing.
            if (tabsClient.TabCount > 0)
            {
                // GetClientLock fills LockedByUser and LockTime through out. A false result means
                // another user holds the record, so this form is made read-only.
                if (!isNewClient
                    && !oUserManagementDataAccess.GetClientLock(Client.ClientID, m_User.UserID, out LockedByUser, out LockTime))
                {
                    _lockObtained = false;
                    MessageBox.Show(string.Format(UserManagementResources.Strings.ThisClientHasBeenLockedByAnotherUserSinceTimeStamp, LockTime.ToString()));

                    MarkFormAsReadOnly();
                }
            }
            else
            {
                _lockObtained = false;
            }
        }

        /// <summary>
        /// The list box and _companies receive the same object references in the same order. A flag
        /// set on the selected list item, as Delete does with WasDeleted, is therefore seen in
        /// _companies at save time.
        /// </summary>
        private void LoadCompanies(ClientData Client)
        {
            listCompanies.Items.Clear();
            _companies.Clear();
            foreach (TwoStepCompanyData company in Client.Company)
            {
                this.listCompanies.Items.Add(company);
                _companies.Add(company);
            }
        }

        /// <summary>
        /// The designer also sets this button's DialogResult to Cancel; either way the modal form
        /// closes and FormClosing releases the lock.
        /// </summary>
        private void btn_Cancel_Click(object sender, System.EventArgs e)
        {
            this.DialogResult = DialogResult.Cancel;
        }

        /// <summary>
        /// Releases only the lock that an existing client's SetAllInfo obtained. After a successful
        /// save _lockObtained is already false, so the lock is not released twice.
        /// </summary>
        private void CancelForm()
        {
            if (!isNewClient && _lockObtained)
            {
                ClassLibrary.CreateDataAccess(m_ConfigObject, m_User).ReleaseClientLock(this.m_CurrentEditClient.ClientID, this.m_User.UserID);
            }
        }

        /// <summary>
        /// Validation failures and invalid preferences return early, leaving the form open and the
        /// lock held. Only a save made under a confirmed lock closes the form with OK.
        /// </summary>
        private void btn_Submit_Click(object sender, System.EventArgs e)
        {
            if (EditFields())
            {
                IUserManagementDataAccess oUserManagementDataAccess = ClassLibrary.CreateDataAccess(m_ConfigObject, m_User);

                ClientData newClient = new ClientData();

                newClient.BrandIDs = m_lBrandIDs;

                if (m_ConfigObject.UseClientPreferences)
                {
                    QuotingPreferences preferences = new QuotingPreferences();

                    bool validPreferences;
                    string validationMsg = string.Empty;

                    PricingProfile pricingProfile = default(PricingProfile);
                    if (ctlPreferences.IsPricingProfile())
                    {
                        // Both overloads fill preferences and validationMsg. On false, the
                        // preferences tab is selected and the message is shown before returning.
                        validPreferences = ctlPreferences.GetUpdatedPreferences(ref preferences, ref validationMsg, out pricingProfile);
                    }
                    else
                    {
                        validPreferences = ctlPreferences.GetUpdatedPreferences(ref preferences, ref validationMsg);
                    }

                    if (!validPreferences)
                    {
                        this.tabsClient.SelectedTab = tabPreferences;

                        ZALDETIABox.Show(validationMsg, UserManagementResources.Strings.InvalidData);
                        return;
                    }

                    newClient.SerializedQuotingPreferences = preferences.GetSerialization();
                }

                // The ID box must hold a GUID string; for a new client it is the one the
                // constructor generated.
                newClient.ClientID = new Guid(textClientID.Text);
                newClient.BillAddress1 = this.textBillingAddress1.Text;
                newClient.BillAddress2 = this.textBillingAddress2.Text;
                newClient.BillAddress3 = this.textBillingAddress3.Text;
                newClient.BillCity = this.textBillingCity.Text;
                newClient.BillFax = this.textBillingFax.Text;
                newClient.BillName = this.textBillingName.Text;
                newClient.BillTo = this.textBillingTo.Text;
                newClient.BillPhone = this.textBillingPhone.Text;
                newClient.BillMobilePhone = this.txtBillMobile.Text;
                newClient.BillState = this.textBillingState.Text;
                newClient.BillZip = this.textBillingZip.Text;
                newClient.BillCountry = this.textBillingCountry.Text;
                newClient.ClientName = this.textClientName.Text;
                newClient.IntegrationID = this.textIntegrationID.Text;
                newClient.clientSecurityXML = ZALDETIA.User.UserSecurityParser.CreateSecurityXML(m_lSecuritySettings);
                newClient.ExtraData = sExtraData;
                newClient.Email = this.textEmail.Text.Trim();
                newClient.Comment = sComment;
                newClient.ClientTerms = sTerms;
                // An empty box leaves the ClientData default. EditFields has already proven that
                // non-empty text parses, so this Parse does not throw.
                if (textProductionPriority.Text.Length > 0)
                {
                    newClient.ProductionPriority = int.Parse(textProductionPriority.Text);
                }
                newClient.ClientHasCreditLimit = chkHasCreditLimit.Checked;

                // An unchecked box saves 0 whatever the text says. For example, limit text 500
                // with the box unchecked is saved as 0.
                if (newClient.ClientHasCreditLimit && textCreditLimit.Text.Length > 0)
                {
                    newClient.CreditLimit = double.Parse(textCreditLimit.Text);
                }
                else
                {
                    newClient.CreditLimit = 0;
                }

                if (this.comboCreditHold.SelectedIndex == 0)
                    newClient.CreditHold = false;
                else
                    newClient.CreditHold = true;
                
                newClient.NeedsAttention = chkNeedsAttention.Checked;

                // The selected readable label is converted back to its enum value and stored as an
                // int, the reverse of the lookup in SetAllInfo.
                newClient.DealerClientType = 
                    (int)DealerClientTypeStatic.ConvertFromReadableString(comboClientType.SelectedItem.ToString());

                if (textMaxMarkupAmt.Text.Length > 0)
                {
                    newClient.MaxMarkupAmt = float.Parse(textMaxMarkupAmt.Text);
                }

                // The user types a whole percent: 15 becomes 15 / 100 = 0.15, the fraction
                // SetAllInfo multiplies back by 100. An empty box leaves the ClientData default.
                if (textMaxMarkupPct.Text.Length > 0)
                {
                    float flPct = float.Parse(textMaxMarkupPct.Text);
                    flPct = flPct / 100;
                    newClient.MaxMarkupPct = flPct;
                }

                if (textMinMarkupAmt.Text.Length > 0)
                {
                    newClient.MinMarkupAmt = float.Parse(textMinMarkupAmt.Text);
                }

                if (textMinMarkupPct.Text.Length > 0)
                {
                    float flPct = float.Parse(textMinMarkupPct.Text);
                    flPct = flPct / 100;
                    newClient.MinMarkupPct = flPct;
                }

                // Markup saves 0 and discount saves 1, matching the test in SetAllInfo.
                if (radioMarkup.Checked == true)
                {
                    newClient.MarkupType = 0;
                }
                else
                {
                    newClient.MarkupType = 1;
                }


                //update any credit card info for the client
                newClient.CreditCardType = (int)m_oCreditCardInfo.CardType;
                newClient.CreditCardNumber = m_oCreditCardInfo.CardNumber;
                newClient.CreditCardExpirationDate = m_oCreditCardInfo.ExpirationDate;
                newClient.CreditCardNameOnCard = m_oCreditCardInfo.NameOnCard;
                newClient.CreditCardStreetAddress = m_oCreditCardInfo.StreetAddress;
                newClient.CreditCardZipCode = m_oCreditCardInfo.ZipCode;

                newClient.EnableAutoGenerateSentQuoteXMLFile = chkAutoGenerateReport.Checked;

                // Entries flagged WasDeleted by the Delete button are included, carrying that
                // flag.
                newClient.Company.AddRange(_companies);

                // CheckClientLock confirms that the lock for this client is still held for this
                // user before saving. After the release, _lockObtained goes false so FormClosing
                // does not release again, and setting OK closes the dialog.
                if (_lockObtained && oUserManagementDataAccess.CheckClientLock(newClient.ClientID, m_User.UserID))
                {
                    oUserManagementDataAccess.UpdateClient(newClient);

                    oUserManagementDataAccess.ReleaseClientLock(this.m_CurrentEditClient.ClientID, this.m_User.UserID);
                    _lockObtained = false;

                    this.DialogResult = DialogResult.OK;
                }
                else if(_lockObtained)
                {
                    MessageBox.Show(UserManagementResources.Strings.TheLockForThisClientHasBeenLost);
                    MarkFormAsReadOnly();
                    _lockObtained = false;
                }
            }
        }

        /// <summary>
        /// Returns true when every non-empty numeric box parses. On the first failure it selects
        /// the General tab, shows that field's message and returns false. Parsing uses the current
        /// culture, and empty boxes always pass. The checks run in this order: client type (full
        /// edit only), min and max percent, min and max amount, credit limit, production priority.
        /// </summary>
        private bool EditFields()
        {
            if (m_bFullEdit)
            {
                string sCustomerLabel = m_ConfigObject.SystemNameClientSingular;
                if (sCustomerLabel == null || sCustomerLabel.Length == 0)
                    sCustomerLabel = UserManagementResources.Strings.Client;

                // Index 0 is the enum's first value, treated here as no type chosen.
                if ((this.m_ConfigObject.UseDealerClientType) && (this.comboClientType.SelectedIndex == 0))
                {
                    this.tabsClient.SelectedTab = this.tabGeneral;
                    MessageBox.Show(sCustomerLabel + UserManagementResources.Strings.NameIsRequiredField);
                    return (false);
                }
            }

            // The parsed value is thrown away: this only proves the text converts, so the matching
            // Parse in Submit cannot throw.
            try
            {
                if (textMinMarkupPct.Text.Length > 0)
                {
                    float.Parse(textMinMarkupPct.Text);
                }
            }
            catch
            {
                this.tabsClient.SelectedTab = this.tabGeneral;
                MessageBox.Show(UserManagementResources.Strings.MinimumMarkupPercentageIsInvalid);
                return (false);
            }

            try
            {
                if (textMaxMarkupPct.Text.Length > 0)
                {
                    float.Parse(textMaxMarkupPct.Text);
                }
            }
            catch
            {
                this.tabsClient.SelectedTab = this.tabGeneral;
                MessageBox.Show(UserManagementResources.Strings.MaximumMarkupPercentageIsInvalid);
                return (false);
            }

            try
            {
                if (textMinMarkupAmt.Text.Length > 0)
                {
                    float.Parse(textMinMarkupAmt.Text);
                }
            }
            catch
            {
                this.tabsClient.SelectedTab = this.tabGeneral;
                MessageBox.Show(UserManagementResources.Strings.MinimumMarkupAmountIsInvalid);
                return (false);
            }

            try
            {
                if (textMaxMarkupAmt.Text.Length > 0)
                {
                    float.Parse(textMaxMarkupAmt.Text);
                }
            }
            catch
            {
                this.tabsClient.SelectedTab = this.tabGeneral;
                MessageBox.Show(UserManagementResources.Strings.MaximumMarkupAmountIsInvalid);
                return (false);
            }

            try
            {
                if (textCreditLimit.Text.Length > 0)
                {
                    double.Parse(textCreditLimit.Text);
                }
            }
            catch
            {
                this.tabsClient.SelectedTab = this.tabGeneral;
                MessageBox.Show(UserManagementResources.Strings.CreditLimitIsInvalid);
                return (false);
            }

            try
            {
                if (textProductionPriority.Text.Length > 0)
                {
                    int.Parse(textProductionPriority.Text);
                }
            }
            catch
            {
                this.tabsClient.SelectedTab = this.tabGeneral;
                MessageBox.Show(UserManagementResources.Strings.ProductionPriorityIsInvalid);
                return (false);
            }           

            return (true);
        }


        /// <summary>
        /// Cancelling the editor keeps the previous comment. The text is held in sComment until
        /// Submit copies it out.
        /// </summary>
        private void butComment_Click(object sender, System.EventArgs e)
        {
            FormEditText frmEditText = new FormEditText(sComment, "Comment", this.Icon);
            if (frmEditText.ShowDialog(this) == DialogResult.OK)
            {
                this.sComment = frmEditText.EditedText;
            }
        }

        /// <summary>
        /// Same pattern as the comment editor, holding the edited text in sTerms until Submit.
        /// </summary>
        private void butTerms_Click(object sender, System.EventArgs e)
        {
            FormEditText frmEditText = new FormEditText(sTerms, "Terms", this.Icon);
            if (frmEditText.ShowDialog(this) == DialogResult.OK)
            {
                this.sTerms = frmEditText.EditedText;
            }
        }

        /// <summary>
        /// Switching radios fires both handlers, one for the box being checked and one for the box
        /// being cleared. Each sets the labels from its own state, so the result is the same
        /// whichever runs last.
        /// </summary>
        private void radioMarkup_CheckedChanged(object sender, System.EventArgs e)
        {
            if (radioMarkup.Checked)
            {
                this.lblMaxMarkupAmt.Text = UserManagementResources.Strings.MaxMarkupAmountLabel;
                this.lblMaxMarkupPct.Text = UserManagementResources.Strings.MaxMarkupPercentLabel;
                this.lblMinMarkupAmt.Text = UserManagementResources.Strings.MinMarkupAmountLabel;
                this.lblMinMarkupPct.Text = UserManagementResources.Strings.MinMarkupPercentLabel;
            }
            else
            {
                lblMaxMarkupAmt.Text = UserManagementResources.Strings.MaxDiscountAmountLabel;
                lblMaxMarkupPct.Text = UserManagementResources.Strings.MaxDiscountPercentLabel;
                lblMinMarkupAmt.Text = UserManagementResources.Strings.MinDiscountAmountLabel;
                lblMinMarkupPct.Text = UserManagementResources.Strings.MinDiscountPercentLabel;
            }

            if (m_ConfigObject.UseClientPreferences)
            {
                ctlPreferences.SetMarkupType(radioMarkup.Checked ? MarkupTypes.Markup : MarkupTypes.Discount);
            }
        }

        /// <summary>
        /// Modify the labels on the fields to properly reflect the Discount type pricing
        /// </summary>
        private void radioDiscount_CheckedChanged(object sender, System.EventArgs e)
        {
            if (radioDiscount.Checked)
            {
                this.lblMaxMarkupAmt.Text = UserManagementResources.Strings.MaxDiscountAmountLabel;
                this.lblMaxMarkupPct.Text = UserManagementResources.Strings.MaxDiscountPercentLabel;
                this.lblMinMarkupAmt.Text = UserManagementResources.Strings.MinDiscountAmountLabel;
                this.lblMinMarkupPct.Text = UserManagementResources.Strings.MinDiscountPercentLabel;
            }
            else
            {
                this.lblMaxMarkupAmt.Text = UserManagementResources.Strings.MaxMarkupAmountLabel;
                this.lblMaxMarkupPct.Text = UserManagementResources.Strings.MaxMarkupPercentLabel;
                this.lblMinMarkupAmt.Text = UserManagementResources.Strings.MinMarkupAmountLabel;
                this.lblMinMarkupPct.Text = UserManagementResources.Strings.MinMarkupPercentLabel;
            }

            if (m_ConfigObject.UseClientPreferences)
            {
                ctlPreferences.SetMarkupType(radioDiscount.Checked ? MarkupTypes.Discount : MarkupTypes.Markup);
            }
        }

        /// <summary>
        /// The new company gets its own GUID and the client's GUID from the ID box. Its default
        /// markup price type is suggested retail when the two-step pricing fields are enabled, and
        /// manufacturer cost otherwise. It is added, marked WasAltered, only if the dialog ends
        /// with OK.
        /// </summary>
        private void butAddCompany_Click(object sender, System.EventArgs e)
        {

  
            //create new company to spawn the display
            TwoStepCompanyData newCompany = new TwoStepCompanyData();
            newCompany.CompanyID = Guid.NewGuid();
            newCompany.ClientID = new Guid(textClientID.Text);
            if (m_ConfigObject.EnableTwoStepCompanyPricingFields)
            {
                newCompany.MarkupPriceType = TwoStepCompanyMarkupPriceTypes.SuggestedRetail;
            }
            else
            {
                newCompany.MarkupPriceType = TwoStepCompanyMarkupPriceTypes.ManufacturerCost;
            }

            //here check to see if we need to get the client discounts and use them,  AND HOLD OR RE USE THEM SO WE DONT HAVE TO KEEP GOING BACK TO THE SERVER EVERYTIME
            if (m_CurrentEditClient.AllowTwoStepCompanyDiscounts && m_lCurrentClientDiscounts == null)
            {
                // Fills the discount cache only on first use; later Add or Edit clicks reuse it.
                IUserManagementDataAccess oUserManagementDataAccess = ClassLibrary.CreateDataAccess(m_ConfigObject, m_User);
                m_lCurrentClientDiscounts = oUserManagementDataAccess.GetDiscountsForClientLimitedInfo(m_CurrentEditClient.ClientID);
            }


            // The dialog gets the new company by ref along with the cached discounts and the
            // current company list.
            CompanyInfo coForm = new CompanyInfo(this.Icon, ref newCompany, m_oAppObject, m_lCurrentClientDiscounts, _companies, m_oProgrammingPoints);
            if (coForm.ShowDialog(this) == DialogResult.OK)
            {
                newCompany.WasAltered = true;
                _companies.Add(newCompany);
                listCompanies.Items.Add(newCompany);
            }
 
        }

        /// <summary>
        /// Does nothing when no company is selected; double-clicking the list also comes here.
        /// </summary>
        private void butEdit_Click(object sender, System.EventArgs e)
        {
            if (listCompanies.SelectedItem != null)
            {
                TwoStepCompanyData oldCompany = (TwoStepCompanyData)listCompanies.SelectedItem;
                //here check to see if we need to get the client discounts and use them
                if (m_CurrentEditClient.AllowTwoStepCompanyDiscounts && m_lCurrentClientDiscounts == null)
                {
                    IUserManagementDataAccess oUserManagementDataAccess = ClassLibrary.CreateDataAccess(m_ConfigObject, m_User);
                    m_lCurrentClientDiscounts = oUserManagementDataAccess.GetDiscountsForClientLimitedInfo(m_CurrentEditClient.ClientID);
                }
                CompanyInfo coForm = new CompanyInfo(this.Icon, ref oldCompany, m_oAppObject, m_lCurrentClientDiscounts, _companies, m_oProgrammingPoints);
                if (coForm.ShowDialog(this) == DialogResult.OK)
                {
                    // Removing the item and reinserting it at the same index makes the list box
                    // show the edited company's text, and restoring SelectedIndex keeps it
                    // selected.
                    int iIndex = listCompanies.SelectedIndex ;
                    listCompanies.Items.Remove(oldCompany);
                    listCompanies.Items.Insert(iIndex, oldCompany);
                    listCompanies.SelectedIndex = iIndex;
                    oldCompany.WasAltered = true;
                }
       
            }
        }

        /// <summary>
        /// Nothing happens unless a company is selected and the user answers Yes.
        /// </summary>
        private void butDelete_Click(object sender, System.EventArgs e)
        {
            if (listCompanies.SelectedItem != null)
            {
                //make sure this cutomer really wants to delete the company
                if (MessageBox.Show(this, UserManagementResources.Strings.DeleteCompany, UserManagementResources.Strings.Delete, MessageBoxButtons.YesNo) ==
                    DialogResult.Yes)
                {
                    //remove the element from the list
                    TwoStepCompanyData oldCompany = (TwoStepCompanyData)listCompanies.SelectedItem;
                    // The company is only flagged here and left in _companies, so Submit sends it
                    // with WasDeleted set.
                    oldCompany.WasDeleted = true;
                    listCompanies.Items.Remove(oldCompany);
                }
            }
        }

        private void chkHasCreditLimit_CheckedChanged(object sender, EventArgs e)
        {
            EnableCreditLimitInformation();
        }

        /// <summary>
        /// When configuration disables the credit fields or the user is not a manufacturer, the
        /// label and checkbox are disabled and the text box is made read-only. Otherwise the label
        /// and text box follow the checkbox, and clearing it resets the text to 0. For example,
        /// unchecking a box that showed 2500 leaves 0.
        /// </summary>
        private void EnableCreditLimitInformation()
        {
            if (m_ConfigObject.DisableCreditLimitFieldsInClientManagement
                || !m_User.Manufacturer)
            {
                lblCreditLimit.Enabled = false;
                textCreditLimit.ReadOnly = true;
                chkHasCreditLimit.Enabled = false;
            }
            else
            {
                lblCreditLimit.Enabled = chkHasCreditLimit.Checked;
                textCreditLimit.Enabled = chkHasCreditLimit.Checked;

                if (!chkHasCreditLimit.Checked)
                {
                    textCreditLimit.Text = "0";
                }
            }
        }

        /// <summary>
        /// Opens reports for the client whose GUID is in the ID box, against the list from
        /// SetAllClients, then disposes the dialog once it closes.
        /// </summary>
        private void butReports_Click(object sender, EventArgs e)
        {
            ClientsReports selectClientsReport = new ClientsReports(m_ConfigObject, m_User);
            selectClientsReport.Initialize(new Guid(textClientID.Text), m_oAllClients);
            selectClientsReport.ShowDialog();
            selectClientsReport.Dispose();
        }

        /// <summary>
        /// Edits the configurator name/value XML held in the security settings. The change is kept
        /// only on OK and reaches the record when Submit serializes the settings.
        /// </summary>
        private void butConfiguratorNameValues_Click(object sender, EventArgs e)
        {
            FormNameValueContainer frmNameValue = new FormNameValueContainer(m_lSecuritySettings.ConfiguratorNameValueXML, true);
            if (frmNameValue.ShowDialog(this) == DialogResult.OK)
            {
                m_lSecuritySettings.ConfiguratorNameValueXML = frmNameValue.GetConfiguratorNameValueXML();
            }
        }

        /// <summary>
        /// Same pattern for the tree tag XML; the false argument and GetTreeTagsXML select the
        /// other section of the security settings.
        /// </summary>
        private void butTreeTagNameValues_Click(object sender, EventArgs e)
        {
            FormNameValueContainer frmNameValue = new FormNameValueContainer(m_lSecuritySettings.ConfiguratorXML, false);
            if (frmNameValue.ShowDialog(this) == DialogResult.OK)
            {
                m_lSecuritySettings.ConfiguratorXML = frmNameValue.GetTreeTagsXML();
            }
        }

        /// <summary>
        /// Whether card numbers are visible depends on the ViewCreditCardNumbers right. The card
        /// held by the form is replaced only when the entry dialog ends with OK.
        /// </summary>
        private void butCreditCard_Click(object sender, EventArgs e)
        {
            //show the credit card info
            bool bViewCreditCardNumbers = m_User.ValidateSecurity("ViewCreditCardNumbers");
            bool bIsCurrUserManuf = m_User.Manufacturer;
            formCreditCardEntry oCCForm = new formCreditCardEntry(true, false, false, bIsCurrUserManuf, bViewCreditCardNumbers, this.m_oAppObject.AppConfig.UseCreditCardNameOnCard, this.m_oAppObject.AppConfig.CreditCardScannerEnabled, this.m_oAppObject.AppConfig.UseCreditCardAddressInfo);
            oCCForm.CardInfo = m_oCreditCardInfo;
            oCCForm.StartPosition = FormStartPosition.CenterParent;
            if (oCCForm.ShowDialog() == DialogResult.OK)
            {
                m_oCreditCardInfo = oCCForm.CardInfo;
            }

        }

        /// <summary>
        /// Shared Leave handler for the four limit boxes, so the preferences control sees each
        /// limit as soon as the user leaves its box.
        /// </summary>
        private void textMarginFields_Leave(object sender, System.EventArgs e)
        {
            UpdateMarginsForPreferences();
        }

        /// <summary>
        /// An empty or unparsable box is sent as float.MinValue. Percentages are sent as typed, not
        /// divided by 100. For example, 12 sends 12, an empty box sends float.MinValue, and abc
        /// fails TryParse and is reset to float.MinValue. Nothing is sent when client preferences
        /// are off.
        /// </summary>
        private void UpdateMarginsForPreferences()
        {
            if (m_ConfigObject.UseClientPreferences)
            {
                float minAmt = float.MinValue;
                float maxAmt = float.MinValue;
                float minPct = float.MinValue;
                float maxPct = float.MinValue;
                if (!string.IsNullOrEmpty(textMinMarkupAmt.Text) && !float.TryParse(textMinMarkupAmt.Text, out minAmt))
                {
                    minAmt = float.MinValue;
                }
                if (!string.IsNullOrEmpty(textMaxMarkupAmt.Text) && !float.TryParse(textMaxMarkupAmt.Text, out maxAmt))
                {
                    maxAmt = float.MinValue;
                }
                if (!string.IsNullOrEmpty(textMinMarkupPct.Text) && !float.TryParse(textMinMarkupPct.Text, out minPct))
                {
                    minPct = float.MinValue;
                }
                if (!string.IsNullOrEmpty(textMaxMarkupPct.Text) && !float.TryParse(textMaxMarkupPct.Text, out maxPct))
                {
                    maxPct = float.MinValue;
                }
                this.ctlPreferences.SetMargins(minAmt, maxAmt, minPct, maxPct);

            }
        }

        private void listCompanies_MouseDoubleClick(object sender, System.Windows.Forms.MouseEventArgs e)
        {
            butEdit_Click(sender, e);
        }

        /// <summary>
        /// A modal form closed any other way also ends with Cancel, so any non-OK close releases
        /// the lock. The OK path has already released it in Submit.
        /// </summary>
        private void ClientInfo_FormClosing(object sender, FormClosingEventArgs e)
        {
            if (this.DialogResult == DialogResult.Cancel)
                CancelForm();
        }

        /// <summary>
        /// Every tab except preferences is disabled outright. Inside the preferences tab,
        /// PreferencesDisplay controls are made read-only instead, and Submit is disabled while
        /// Cancel stays usable.
        /// </summary>
        private void MarkFormAsReadOnly()
        {
            foreach (TabPage tabPage in tabsClient.TabPages)
            {
                if (tabPage == tabPreferences)
                {
                    foreach (Control control in tabPage.Controls)
                    {
                        if (control is PreferencesDisplay)
                        {
                            ((PreferencesDisplay)control).MakeReadOnly();
                        }
                    }
                }
                else
                {
                    tabPage.Enabled = false;
                }
            }

            btn_Submit.Enabled = false;
        }

        #region Windows Form Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ClientInfo));
            this.btn_Submit = new System.Windows.Forms.Button();
            this.textMaxMarkupAmt = new System.Windows.Forms.TextBox();
            this.textMinMarkupAmt = new System.Windows.Forms.TextBox();
            this.textMaxMarkupPct = new System.Windows.Forms.TextBox();
            this.textMinMarkupPct = new System.Windows.Forms.TextBox();
            this.textIntegrationID = new System.Windows.Forms.TextBox();
            this.textBillingFax = new System.Windows.Forms.TextBox();
            this.textBillingPhone = new System.Windows.Forms.TextBox();
            this.textBillingZip = new System.Windows.Forms.TextBox();
            this.textBillingState = new System.Windows.Forms.TextBox();
            this.textBillingCity = new System.Windows.Forms.TextBox();
            this.errorProvider1 = new System.Windows.Forms.ErrorProvider(this.components);
            this.textBillingAddress3 = new System.Windows.Forms.TextBox();
            this.textBillingAddress2 = new System.Windows.Forms.TextBox();
            this.textBillingAddress1 = new System.Windows.Forms.TextBox();
            this.textBillingName = new System.Windows.Forms.TextBox();
            this.textClientName = new System.Windows.Forms.TextBox();
            this.lblMaxMarkupAmt = new System.Windows.Forms.Label();
            this.lblMinMarkupAmt = new System.Windows.Forms.Label();
            this.lblMaxMarkupPct = new System.Windows.Forms.Label();
            this.lblMinMarkupPct = new System.Windows.Forms.Label();
            this.label11 = new System.Windows.Forms.Label();
            this.label10 = new System.Windows.Forms.Label();
            this.label9 = new System.Windows.Forms.Label();
            this.lblBillZip = new System.Windows.Forms.Label();
            this.lblBillState = new System.Windows.Forms.Label();
            this.label6 = new System.Windows.Forms.Label();
            this.label5 = new System.Windows.Forms.Label();
            this.label4 = new System.Windows.Forms.Label();
            this.label3 = new System.Windows.Forms.Label();
            this.label2 = new System.Windows.Forms.Label();
            this.lblClientName = new System.Windows.Forms.Label();
            this.btn_Cancel = new System.Windows.Forms.Button();
            this.label16 = new System.Windows.Forms.Label();
            this.textClientID = new System.Windows.Forms.TextBox();
            this.mainMenu = new System.Windows.Forms.MainMenu(this.components);
            this.splitter1 = new System.Windows.Forms.Splitter();
            this.label17 = new System.Windows.Forms.Label();
            this.lblCreditLimit = new System.Windows.Forms.Label();
            this.label19 = new System.Windows.Forms.Label();
            this.comboCreditHold = new System.Windows.Forms.ComboBox();
            this.textCreditLimit = new System.Windows.Forms.TextBox();
            this.textProductionPriority = new System.Windows.Forms.TextBox();
            this.butComment = new System.Windows.Forms.Button();
            this.butTerms = new System.Windows.Forms.Button();
            this.grpMarkupDiscountLimits = new System.Windows.Forms.GroupBox();
            this.radioDiscount = new System.Windows.Forms.RadioButton();
            this.radioMarkup = new System.Windows.Forms.RadioButton();
            this.groupCompany = new System.Windows.Forms.GroupBox();
            this.panel2 = new System.Windows.Forms.Panel();
            this.listCompanies = new System.Windows.Forms.ListBox();
            this.panel1 = new System.Windows.Forms.Panel();
            this.butDelete = new System.Windows.Forms.Button();
            this.butEdit = new System.Windows.Forms.Button();
            this.butAddCompany = new System.Windows.Forms.Button();
            this.textBillingTo = new System.Windows.Forms.TextBox();
            this.label12 = new System.Windows.Forms.Label();
            this.textEmail = new System.Windows.Forms.TextBox();
            this.label13 = new System.Windows.Forms.Label();
            this.chkHasCreditLimit = new System.Windows.Forms.CheckBox();
            this.textBillingCountry = new System.Windows.Forms.TextBox();
            this.lblBillCountry = new System.Windows.Forms.Label();
            this.tabsClient = new System.Windows.Forms.TabControl();
            this.tabGeneral = new System.Windows.Forms.TabPage();
            this.chkNeedsAttention = new System.Windows.Forms.CheckBox();
            this.butCreditCard = new System.Windows.Forms.Button();
            this.butTreeTagNameValues = new System.Windows.Forms.Button();
            this.butConfiguratorNameValues = new System.Windows.Forms.Button();
            this.butReports = new System.Windows.Forms.Button();
            this.comboClientType = new System.Windows.Forms.ComboBox();
            this.lblClientType = new System.Windows.Forms.Label();
            this.tabAddresses = new System.Windows.Forms.TabPage();
            this.lblMobilePhone = new System.Windows.Forms.Label();
            this.txtBillMobile = new System.Windows.Forms.TextBox();
            this.tabPreferences = new System.Windows.Forms.TabPage();
            this.ctlPreferences = new ZALDETIA.QuotePreferences.PreferencesDisplay();
            this.tabCustom = new System.Windows.Forms.TabPage();
            this.pnlAutoGenerateReport = new System.Windows.Forms.Panel();
            this.chkAutoGenerateReport = new System.Windows.Forms.CheckBox();
            this.pnlButton = new System.Windows.Forms.Panel();
            ((System.ComponentModel.ISupportInitialize)(this.errorProvider1)).BeginInit();
            this.grpMarkupDiscountLimits.SuspendLayout();
            this.groupCompany.SuspendLayout();
            this.panel2.SuspendLayout();
            this.panel1.SuspendLayout();
            this.tabsClient.SuspendLayout();
            this.tabGeneral.SuspendLayout();
            this.tabAddresses.SuspendLayout();
            this.tabPreferences.SuspendLayout();
            this.tabCustom.SuspendLayout();
            this.pnlAutoGenerateReport.SuspendLayout();
            this.pnlButton.SuspendLayout();
            this.SuspendLayout();
            // 
            // btn_Submit
            // 
            resources.ApplyResources(this.btn_Submit, "btn_Submit");
            this.btn_Submit.Name = "btn_Submit";
            this.btn_Submit.Click += new System.EventHandler(this.btn_Submit_Click);
            // 
            // textMaxMarkupAmt
            // 
            resources.ApplyResources(this.textMaxMarkupAmt, "textMaxMarkupAmt");
            this.textMaxMarkupAmt.Name = "textMaxMarkupAmt";
            this.textMaxMarkupAmt.Leave += new System.EventHandler(this.textMarginFields_Leave);
            // 
            // textMinMarkupAmt
            // 
            resources.ApplyResources(this.textMinMarkupAmt, "textMinMarkupAmt");
            this.textMinMarkupAmt.Name = "textMinMarkupAmt";
            this.textMinMarkupAmt.Leave += new System.EventHandler(this.textMarginFields_Leave);
            // 
            // textMaxMarkupPct
            // 
            resources.ApplyResources(this.textMaxMarkupPct, "textMaxMarkupPct");
            this.textMaxMarkupPct.Name = "textMaxMarkupPct";
            this.textMaxMarkupPct.Leave += new System.EventHandler(this.textMarginFields_Leave);
            // 
            // textMinMarkupPct
            // 
            resources.ApplyResources(this.textMinMarkupPct, "textMinMarkupPct");
            this.textMinMarkupPct.Name = "textMinMarkupPct";
            this.textMinMarkupPct.Leave += new System.EventHandler(this.textMarginFields_Leave);
            // 
            // textIntegrationID
            // 
            resources.ApplyResources(this.textIntegrationID, "textIntegrationID");
            this.textIntegrationID.Name = "textIntegrationID";
            // 
            // textBillingFax
            // 
            resources.ApplyResources(this.textBillingFax, "textBillingFax");
            this.textBillingFax.Name = "textBillingFax";
            // 
            // textBillingPhone
            // 
            resources.ApplyResources(this.textBillingPhone, "textBillingPhone");
            this.textBillingPhone.Name = "textBillingPhone";
            // 
            // textBillingZip
            // 
            resources.ApplyResources(this.textBillingZip, "textBillingZip");
            this.textBillingZip.Name = "textBillingZip";
            // 
            // textBillingState
            // 
            resources.ApplyResources(this.textBillingState, "textBillingState");
            this.textBillingState.Name = "textBillingState";
            // 
            // textBillingCity
            // 
            resources.ApplyResources(this.textBillingCity, "textBillingCity");
            this.textBillingCity.Name = "textBillingCity";
            // 
            // errorProvider1
            // 
            this.errorProvider1.ContainerControl = this;
            // 
            // textBillingAddress3
            // 
            resources.ApplyResources(this.textBillingAddress3, "textBillingAddress3");
            this.textBillingAddress3.Name = "textBillingAddress3";
            // 
            // textBillingAddress2
            // 
            resources.ApplyResources(this.textBillingAddress2, "textBillingAddress2");
            this.textBillingAddress2.Name = "textBillingAddress2";
            // 
            // textBillingAddress1
            // 
            resources.ApplyResources(this.textBillingAddress1, "textBillingAddress1");
            this.textBillingAddress1.Name = "textBillingAddress1";
            // 
            // textBillingName
            // 
            resources.ApplyResources(this.textBillingName, "textBillingName");
            this.textBillingName.Name = "textBillingName";
            // 
            // textClientName
            // 
            resources.ApplyResources(this.textClientName, "textClientName");
            this.textClientName.Name = "textClientName";
            // 
            // lblMaxMarkupAmt
            // 
            resources.ApplyResources(this.lblMaxMarkupAmt, "lblMaxMarkupAmt");
            this.lblMaxMarkupAmt.Name = "lblMaxMarkupAmt";
            // 
            // lblMinMarkupAmt
            // 
            resources.ApplyResources(this.lblMinMarkupAmt, "lblMinMarkupAmt");
            this.lblMinMarkupAmt.Name = "lblMinMarkupAmt";
            // 
            // lblMaxMarkupPct
            // 
            resources.ApplyResources(this.lblMaxMarkupPct, "lblMaxMarkupPct");
            this.lblMaxMarkupPct.Name = "lblMaxMarkupPct";
            // 
            // lblMinMarkupPct
            // 
            resources.ApplyResources(this.lblMinMarkupPct, "lblMinMarkupPct");
            this.lblMinMarkupPct.Name = "lblMinMarkupPct";
            // 
            // label11
            // 
            resources.ApplyResources(this.label11, "label11");
            this.label11.Name = "label11";
            // 
            // label10
            // 
            resources.ApplyResources(this.label10, "label10");
            this.label10.Name = "label10";
            // 
            // label9
            // 
            resources.ApplyResources(this.label9, "label9");
            this.label9.Name = "label9";
            // 
            // lblBillZip
            // 
            resources.ApplyResources(this.lblBillZip, "lblBillZip");
            this.lblBillZip.Name = "lblBillZip";
            // 
            // lblBillState
            // 
            resources.ApplyResources(this.lblBillState, "lblBillState");
            this.lblBillState.Name = "lblBillState";
            // 
            // label6
            // 
            resources.ApplyResources(this.label6, "label6");
            this.label6.Name = "label6";
            // 
            // label5
            // 
            resources.ApplyResources(this.label5, "label5");
            this.label5.Name = "label5";
            // 
            // label4
            // 
            resources.ApplyResources(this.label4, "label4");
            this.label4.Name = "label4";
            // 
            // label3
            // 
            resources.ApplyResources(this.label3, "label3");
            this.label3.Name = "label3";
            // 
            // label2
            // 
            resources.ApplyResources(this.label2, "label2");
            this.label2.Name = "label2";
            // 
            // lblClientName
            // 
            resources.ApplyResources(this.lblClientName, "lblClientName");
            this.lblClientName.Name = "lblClientName";
            // 
            // btn_Cancel
            // 
            resources.ApplyResources(this.btn_Cancel, "btn_Cancel");
            this.btn_Cancel.CausesValidation = false;
            this.btn_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btn_Cancel.Name = "btn_Cancel";
            this.btn_Cancel.Click += new System.EventHandler(this.btn_Cancel_Click);
            // 
            // label16
            // 
            resources.ApplyResources(this.label16, "label16");
            this.label16.Name = "label16";
            // 
            // textClientID
            // 
            resources.ApplyResources(this.textClientID, "textClientID");
            this.textClientID.Name = "textClientID";
            // 
            // splitter1
            // 
            this.splitter1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.splitter1.Cursor = System.Windows.Forms.Cursors.Default;
            resources.ApplyResources(this.splitter1, "splitter1");
            this.splitter1.Name = "splitter1";
            this.splitter1.TabStop = false;
            // 
            // label17
            // 
            resources.ApplyResources(this.label17, "label17");
            this.label17.Name = "label17";
            // 
            // lblCreditLimit
            // 
            resources.ApplyResources(this.lblCreditLimit, "lblCreditLimit");
            this.lblCreditLimit.Name = "lblCreditLimit";
            // 
            // label19
            // 
            resources.ApplyResources(this.label19, "label19");
            this.label19.Name = "label19";
            // 
            // comboCreditHold
            // 
            this.comboCreditHold.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources(this.comboCreditHold, "comboCreditHold");
            this.comboCreditHold.Name = "comboCreditHold";
            // 
            // textCreditLimit
            // 
            resources.ApplyResources(this.textCreditLimit, "textCreditLimit");
            this.textCreditLimit.Name = "textCreditLimit";
            // 
            // textProductionPriority
            // 
            resources.ApplyResources(this.textProductionPriority, "textProductionPriority");
            this.textProductionPriority.Name = "textProductionPriority";
            // 
            // butComment
            // 
            resources.ApplyResources(this.butComment, "butComment");
            this.butComment.Name = "butComment";
            this.butComment.Click += new System.EventHandler(this.butComment_Click);
            // 
            // butTerms
            // 
            resources.ApplyResources(this.butTerms, "butTerms");
            this.butTerms.Name = "butTerms";
            this.butTerms.Click += new System.EventHandler(this.butTerms_Click);
            // 
            // grpMarkupDiscountLimits
            // 
            this.grpMarkupDiscountLimits.Controls.Add(this.radioDiscount);
            this.grpMarkupDiscountLimits.Controls.Add(this.radioMarkup);
            this.grpMarkupDiscountLimits.Controls.Add(this.textMinMarkupPct);
            this.grpMarkupDiscountLimits.Controls.Add(this.textMaxMarkupAmt);
            this.grpMarkupDiscountLimits.Controls.Add(this.lblMinMarkupPct);
            this.grpMarkupDiscountLimits.Controls.Add(this.textMinMarkupAmt);
            this.grpMarkupDiscountLimits.Controls.Add(this.lblMaxMarkupPct);
            this.grpMarkupDiscountLimits.Controls.Add(this.textMaxMarkupPct);
            this.grpMarkupDiscountLimits.Controls.Add(this.lblMinMarkupAmt);
            this.grpMarkupDiscountLimits.Controls.Add(this.lblMaxMarkupAmt);
            resources.ApplyResources(this.grpMarkupDiscountLimits, "grpMarkupDiscountLimits");
            this.grpMarkupDiscountLimits.Name = "grpMarkupDiscountLimits";
            this.grpMarkupDiscountLimits.TabStop = false;
            // 
            // radioDiscount
            // 
            resources.ApplyResources(this.radioDiscount, "radioDiscount");
            this.radioDiscount.Name = "radioDiscount";
            this.radioDiscount.CheckedChanged += new System.EventHandler(this.radioDiscount_CheckedChanged);
            // 
            // radioMarkup
            // 
            resources.ApplyResources(this.radioMarkup, "radioMarkup");
            this.radioMarkup.Name = "radioMarkup";
            this.radioMarkup.CheckedChanged += new System.EventHandler(this.radioMarkup_CheckedChanged);
            // 
            // groupCompany
            // 
            this.groupCompany.Controls.Add(this.panel2);
            this.groupCompany.Controls.Add(this.panel1);
            resources.ApplyResources(this.groupCompany, "groupCompany");
            this.groupCompany.Name = "groupCompany";
            this.groupCompany.TabStop = false;
            // 
            // panel2
            // 
            this.panel2.Controls.Add(this.listCompanies);
            resources.ApplyResources(this.panel2, "panel2");
            this.panel2.Name = "panel2";
            // 
            // listCompanies
            // 
            resources.ApplyResources(this.listCompanies, "listCompanies");
            this.listCompanies.Name = "listCompanies";
            this.listCompanies.MouseDoubleClick += new System.Windows.Forms.MouseEventHandler(this.listCompanies_MouseDoubleClick);
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.butDelete);
            this.panel1.Controls.Add(this.butEdit);
            this.panel1.Controls.Add(this.butAddCompany);
            resources.ApplyResources(this.panel1, "panel1");
            this.panel1.Name = "panel1";
            // 
            // butDelete
            // 
            resources.ApplyResources(this.butDelete, "butDelete");
            this.butDelete.Name = "butDelete";
            this.butDelete.Click += new System.EventHandler(this.butDelete_Click);
            // 
            // butEdit
            // 
            resources.ApplyResources(this.butEdit, "butEdit");
            this.butEdit.Name = "butEdit";
            this.butEdit.Click += new System.EventHandler(this.butEdit_Click);
            // 
            // butAddCompany
            // 
            resources.ApplyResources(this.butAddCompany, "butAddCompany");
            this.butAddCompany.Name = "butAddCompany";
            this.butAddCompany.Click += new System.EventHandler(this.butAddCompany_Click);
            // 
            // textBillingTo
            // 
            resources.ApplyResources(this.textBillingTo, "textBillingTo");
            this.textBillingTo.Name = "textBillingTo";
            // 
            // label12
            // 
            resources.ApplyResources(this.label12, "label12");
            this.label12.Name = "label12";
            // 
            // textEmail
            // 
            resources.ApplyResources(this.textEmail, "textEmail");
            this.textEmail.Name = "textEmail";
            // 
            // label13
            // 
            resources.ApplyResources(this.label13, "label13");
            this.label13.Name = "label13";
            // 
            // chkHasCreditLimit
            // 
            resources.ApplyResources(this.chkHasCreditLimit, "chkHasCreditLimit");
            this.chkHasCreditLimit.Name = "chkHasCreditLimit";
            this.chkHasCreditLimit.UseVisualStyleBackColor = true;
            this.chkHasCreditLimit.CheckedChanged += new System.EventHandler(this.chkHasCreditLimit_CheckedChanged);
            // 
            // textBillingCountry
            // 
            resources.ApplyResources(this.textBillingCountry, "textBillingCountry");
            this.textBillingCountry.Name = "textBillingCountry";
            // 
            // lblBillCountry
            // 
            resources.ApplyResources(this.lblBillCountry, "lblBillCountry");
            this.lblBillCountry.Name = "lblBillCountry";
            // 
            // tabsClient
            // 
            resources.ApplyResources(this.tabsClient, "tabsClient");
            this.tabsClient.Controls.Add(this.tabGeneral);
            this.tabsClient.Controls.Add(this.tabAddresses);
            this.tabsClient.Controls.Add(this.tabPreferences);
            this.tabsClient.Controls.Add(this.tabCustom);
            this.tabsClient.Name = "tabsClient";
            this.tabsClient.SelectedIndex = 0;
            // 
            // tabGeneral
            // 
            this.tabGeneral.BackColor = System.Drawing.Color.Transparent;
            this.tabGeneral.Controls.Add(this.chkNeedsAttention);
            this.tabGeneral.Controls.Add(this.butCreditCard);
            this.tabGeneral.Controls.Add(this.butTreeTagNameValues);
            this.tabGeneral.Controls.Add(this.butConfiguratorNameValues);
            this.tabGeneral.Controls.Add(this.chkHasCreditLimit);
            this.tabGeneral.Controls.Add(this.grpMarkupDiscountLimits);
            this.tabGeneral.Controls.Add(this.butReports);
            this.tabGeneral.Controls.Add(this.comboClientType);
            this.tabGeneral.Controls.Add(this.label17);
            this.tabGeneral.Controls.Add(this.lblCreditLimit);
            this.tabGeneral.Controls.Add(this.lblClientName);
            this.tabGeneral.Controls.Add(this.textCreditLimit);
            this.tabGeneral.Controls.Add(this.comboCreditHold);
            this.tabGeneral.Controls.Add(this.textProductionPriority);
            this.tabGeneral.Controls.Add(this.label19);
            this.tabGeneral.Controls.Add(this.lblClientType);
            this.tabGeneral.Controls.Add(this.label11);
            this.tabGeneral.Controls.Add(this.butTerms);
            this.tabGeneral.Controls.Add(this.textClientID);
            this.tabGeneral.Controls.Add(this.textClientName);
            this.tabGeneral.Controls.Add(this.label16);
            this.tabGeneral.Controls.Add(this.textIntegrationID);
            this.tabGeneral.Controls.Add(this.butComment);
            resources.ApplyResources(this.tabGeneral, "tabGeneral");
            this.tabGeneral.Name = "tabGeneral";
            this.tabGeneral.UseVisualStyleBackColor = true;
            // 
            // chkNeedsAttention
            // 
            resources.ApplyResources(this.chkNeedsAttention, "chkNeedsAttention");
            this.chkNeedsAttention.Name = "chkNeedsAttention";
            this.chkNeedsAttention.UseVisualStyleBackColor = true;
            // 
            // butCreditCard
            // 
            resources.ApplyResources(this.butCreditCard, "butCreditCard");
            this.butCreditCard.Name = "butCreditCard";
            this.butCreditCard.UseVisualStyleBackColor = true;
            this.butCreditCard.Click += new System.EventHandler(this.butCreditCard_Click);
            // 
            // butTreeTagNameValues
            // 
            resources.ApplyResources(this.butTreeTagNameValues, "butTreeTagNameValues");
            this.butTreeTagNameValues.Name = "butTreeTagNameValues";
            this.butTreeTagNameValues.UseVisualStyleBackColor = true;
            this.butTreeTagNameValues.Click += new System.EventHandler(this.butTreeTagNameValues_Click);
            // 
            // butConfiguratorNameValues
            // 
            resources.ApplyResources(this.butConfiguratorNameValues, "butConfiguratorNameValues");
            this.butConfiguratorNameValues.Name = "butConfiguratorNameValues";
            this.butConfiguratorNameValues.UseVisualStyleBackColor = true;
            this.butConfiguratorNameValues.Click += new System.EventHandler(this.butConfiguratorNameValues_Click);
            // 
            // butReports
            // 
            resources.ApplyResources(this.butReports, "butReports");
            this.butReports.Name = "butReports";
            this.butReports.Click += new System.EventHandler(this.butReports_Click);
            // 
            // comboClientType
            // 
            this.comboClientType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources(this.comboClientType, "comboClientType");
            this.comboClientType.Name = "comboClientType";
            // 
            // lblClientType
            // 
            resources.ApplyResources(this.lblClientType, "lblClientType");
            this.lblClientType.Name = "lblClientType";
            // 
            // tabAddresses
            // 
            this.tabAddresses.BackColor = System.Drawing.Color.Transparent;
            this.tabAddresses.Controls.Add(this.lblMobilePhone);
            this.tabAddresses.Controls.Add(this.txtBillMobile);
            this.tabAddresses.Controls.Add(this.textBillingTo);
            this.tabAddresses.Controls.Add(this.textBillingCountry);
            this.tabAddresses.Controls.Add(this.label12);
            this.tabAddresses.Controls.Add(this.textEmail);
            this.tabAddresses.Controls.Add(this.lblBillCountry);
            this.tabAddresses.Controls.Add(this.groupCompany);
            this.tabAddresses.Controls.Add(this.label13);
            this.tabAddresses.Controls.Add(this.textBillingName);
            this.tabAddresses.Controls.Add(this.label2);
            this.tabAddresses.Controls.Add(this.label3);
            this.tabAddresses.Controls.Add(this.label4);
            this.tabAddresses.Controls.Add(this.label5);
            this.tabAddresses.Controls.Add(this.label6);
            this.tabAddresses.Controls.Add(this.lblBillState);
            this.tabAddresses.Controls.Add(this.lblBillZip);
            this.tabAddresses.Controls.Add(this.label9);
            this.tabAddresses.Controls.Add(this.label10);
            this.tabAddresses.Controls.Add(this.textBillingAddress1);
            this.tabAddresses.Controls.Add(this.textBillingAddress2);
            this.tabAddresses.Controls.Add(this.textBillingAddress3);
            this.tabAddresses.Controls.Add(this.textBillingCity);
            this.tabAddresses.Controls.Add(this.textBillingState);
            this.tabAddresses.Controls.Add(this.textBillingZip);
            this.tabAddresses.Controls.Add(this.textBillingPhone);
            this.tabAddresses.Controls.Add(this.textBillingFax);
            resources.ApplyResources(this.tabAddresses, "tabAddresses");
            this.tabAddresses.Name = "tabAddresses";
            this.tabAddresses.UseVisualStyleBackColor = true;
            // 
            // lblMobilePhone
            // 
            resources.ApplyResources(this.lblMobilePhone, "lblMobilePhone");
            this.lblMobilePhone.Name = "lblMobilePhone";
            // 
            // txtBillMobile
            // 
            resources.ApplyResources(this.txtBillMobile, "txtBillMobile");
            this.txtBillMobile.Name = "txtBillMobile";
            // 
            // tabPreferences
            // 
            this.tabPreferences.BackColor = System.Drawing.Color.Transparent;
            this.tabPreferences.Controls.Add(this.ctlPreferences);
            resources.ApplyResources(this.tabPreferences, "tabPreferences");
            this.tabPreferences.Name = "tabPreferences";
            this.tabPreferences.UseVisualStyleBackColor = true;
            // 
            // ctlPreferences
            // 
            resources.ApplyResources(this.ctlPreferences, "ctlPreferences");
            this.ctlPreferences.Name = "ctlPreferences";
            // 
            // tabCustom
            // 
            this.tabCustom.Controls.Add(this.pnlAutoGenerateReport);
            resources.ApplyResources(this.tabCustom, "tabCustom");
            this.tabCustom.Name = "tabCustom";
            this.tabCustom.UseVisualStyleBackColor = true;
            // 
            // pnlAutoGenerateReport
            // 
            this.pnlAutoGenerateReport.Controls.Add(this.chkAutoGenerateReport);
            resources.ApplyResources(this.pnlAutoGenerateReport, "pnlAutoGenerateReport");
            this.pnlAutoGenerateReport.Name = "pnlAutoGenerateReport";
            // 
            // chkAutoGenerateReport
            // 
            resources.ApplyResources(this.chkAutoGenerateReport, "chkAutoGenerateReport");
            this.chkAutoGenerateReport.Name = "chkAutoGenerateReport";
            // 
            // pnlButton
            // 
            this.pnlButton.Controls.Add(this.btn_Submit);
            this.pnlButton.Controls.Add(this.btn_Cancel);
            resources.ApplyResources(this.pnlButton, "pnlButton");
            this.pnlButton.Name = "pnlButton";
            // 
            // ClientInfo
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.tabsClient);
            this.Controls.Add(this.pnlButton);
            this.Controls.Add(this.splitter1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.Menu = this.mainMenu;
            this.MinimizeBox = false;
            this.Name = "ClientInfo";
            this.ShowInTaskbar = false;
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.ClientInfo_FormClosing);
            ((System.ComponentModel.ISupportInitialize)(this.errorProvider1)).EndInit();
            this.grpMarkupDiscountLimits.ResumeLayout(false);
            this.grpMarkupDiscountLimits.PerformLayout();
            this.groupCompany.ResumeLayout(false);
            this.panel2.ResumeLayout(false);
            this.panel1.ResumeLayout(false);
            this.tabsClient.ResumeLayout(false);
            this.tabGeneral.ResumeLayout(false);
            this.tabGeneral.PerformLayout();
            this.tabAddresses.ResumeLayout(false);
            this.tabAddresses.PerformLayout();
            this.tabPreferences.ResumeLayout(false);
            this.tabCustom.ResumeLayout(false);
            this.pnlAutoGenerateReport.ResumeLayout(false);
            this.pnlButton.ResumeLayout(false);
            this.ResumeLayout(false);

        }
        #endregion

    }
}
