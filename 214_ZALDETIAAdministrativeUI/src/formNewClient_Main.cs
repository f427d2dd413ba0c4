/*
 * Drives the dialog that creates or edits one client record. The constructor shows, hides or
 * removes tabs and panels according to the user's security rights and the application
 * configuration. It also fills the fixed-choice combo boxes and loads brands, warranties, the
 * client list and integration groups from the remote data access object, then calls the
 * after-initialize programming point. For an existing client, SetAllInfo must be called next. It
 * copies a ClientData into the controls, loads data keyed by the client ID, and tries to take the
 * client's edit lock, switching the form to read-only if another user holds it. The remaining
 * handlers react to focus and selection changes and to Cancel.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Preferences;
using ZALDETIA.CommonLibrary.Properties;
using ZALDETIA.CommonLibrary.HelperClasses;
using ZALDETIA.UserManagement;
using ZALDETIA.ApplicationConfiguration;
using WeltaRia.WebCommon;
using WeltaRia.ProgrammingPoints;
using ZALDETIA.AdministrativeUI.CustomUI;
using ZALDETIA.AdministrativeUI.AdministrativeUIresources;
using ZALDETIA.CustomUIFramework;

namespace ZALDETIA.AdministrativeUI
{
    public partial class formNewClient : Form
    {
        /// <summary>
        /// Holds the client's extra field values in 25 slots; SetAllInfo copies exactly 25 entries
        /// from the loaded client into it.
        /// </summary>
        private String[] m_sExtraFields = new String[25];
        private List<Guid> _deletedCompanyIDs = new List<Guid>();
        /// <summary>
        /// Starts true so a new client, which never requests a lock, counts as holding it;
        /// SetAllInfo sets it false only when an existing client's lock is refused.
        /// </summary>
        private bool _lockObtained = true;

        /// <summary>
        /// Builds the form for both a new and an existing client, and the order of its steps
        /// matters. Designer controls are created first, then security-based tab removals run, then
        /// the combos are filled, then configuration-driven visibility is set. The preferences-only
        /// override comes near the end and the programming point last. For an existing client the
        /// ID stays Guid.Empty here and the field values are filled later by SetAllInfo.
        /// </summary>
        public formNewClient(bool isNewClient, ApplicationConfiguration.clsApplicationConfiguration ConfigObject, User.clsUser User, IDataAccess.ARemoteDataAccessSQL RDA, Icon icon, ApplicationObject.clsApplicationObject AppObject, WeltaRia.ProgrammingPoints.AProgrammingPoints oProgrammingPoints)
        {
            // Must run before anything else here, because every later step reads or changes
            // designer-created controls.
            InitializeComponent();

            // Help Section
            this.hpHelpProvider = new HelpProvider();
            HelpButton = true;

            // Points F1 and the caption help button at the topic HELP_FILE_TOPIC inside
            // HELP_FILE_NAME.
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);

            // These references are kept in fields because SetAllInfo and the event handlers call
            // back into the user, configuration and data access objects after construction.
            m_oAppObject = AppObject;

            m_ConfigObject = ConfigObject;
            m_User = User;

            m_RDA = RDA;

            m_oProgrammingPoints = oProgrammingPoints;

            // A null icon leaves the icon set by the designer in place.
            if (icon != null)
            {
                this.Icon = icon;
            }

            //work order 5959
            m_IsCalnovioEnvironment = RDA.IsCalnovioEnvironment();

            //Fill out companies list
            _companies = new TwoStepCompanyDataList();

            //hide the tabs that the company should hide from its clients
            if (m_User.ValidateSecurity("HideClientGeneralTab"))
                this.tabsClient.TabPages.Remove(this.tabGeneral);
            // Each of these security rights removes a whole tab page rather than hiding it, so
            // later code that re-adds tabs, such as the preferences-only case, starts from the
            // reduced set.
            if (m_User.ValidateSecurity("HideClientAddressesTab"))
                this.tabsClient.TabPages.Remove(this.tabAddresses);
            if (m_User.ValidateSecurity("HideClientPricingTab"))
                this.tabsClient.TabPages.Remove(this.tabPricing);
            if (m_User.ValidateSecurity("HideClientCustomTab"))
                this.tabsClient.TabPages.Remove(this.tabCustom);

            //24782
            if (m_User.ValidateSecurity("ClientFormDisallowEditingIntegrationID"))
            {
                // The integration ID can also be disabled further down when IDs are generated
                // automatically, so either condition alone makes it read-only.
                this.textIntegrationID.Enabled = false;
            }

            // Subscribed before the combo is filled, so setting SelectedIndex to 0 further down
            // already raises the event and runs EnableDisableHoldDuration once during
            // construction.
            comboAutoOrderHold.SelectedIndexChanged += new System.EventHandler(comboAutoOrderHold_SelectedIndexChanged);

            // Starts from the configurator's security XML; SetAllInfo replaces this list with the
            // loaded client's own security XML.
            alSecurity = ParseSecurityXML(sConfiguratorNameValueXML, true);

            // Loaded once and kept in a field so SetAllInfo can initialize the brand control again
            // with the client's selected brand IDs without another fetch.
            m_lBrands = m_RDA.GetCPBrands(true);

            //19343
            if (m_lBrands == null || m_lBrands.Count == 0)
                ctlBrandAssociations.Visible = false;

            // Kept for the same reason as the brands: SetAllInfo reinitializes the warranty
            // control with this list and the client's warranty IDs.
            m_lWarranties = m_RDA.GetAllWarranties();
          
            //27296
              if (m_lWarranties == null || m_lWarranties.Count == 0)
                  ctlWarrantyAssociation.Visible = false;

            // SetAllInfo reads this flag to decide whether to request an edit lock, so it must be
            // set before SetAllInfo is called.
            m_IsNewClient = isNewClient;

            //setup controls
            if (isNewClient)
            {
                // (Generate a new SGUID for the client)
                m_gClientID = System.Guid.NewGuid();
                //Enabling/Disabling credit limit controls

                EnableCreditLimitInformation();

                // New clients default to markup pricing; an existing client's MarkupType overrides
                // this in SetAllInfo.
                this.radioMarkup.Checked = true;

                //19343
                ctlBrandAssociations.Initialize(m_oAppObject, null, m_lBrands, false, true);
                // Passing null IDs means no associations are preselected; an existing client's
                // controls are initialized only in SetAllInfo, once its IDs are known.
                ctlWarrantyAssociation.Initialize(m_oAppObject, null, m_lWarranties);
            }
            else
            {
                // Stays empty until SetAllInfo assigns the loaded client's ID, so anything keyed
                // by ClientID before that call sees Guid.Empty.
                m_gClientID = System.Guid.Empty;
            }

            // Called again in SetAllInfo after the address is loaded, and whenever the bill county
            // loses focus while county-limited tax codes are configured.
            LoadClientTaxCodes();

            LoadSalesTerritories();

            // No is index 0 and Yes is index 1; SetAllInfo selects by these indexes, so the order
            // must not change. The auto order hold and prepay combos below follow the same layout.
            comboCreditHold.Items.Clear();
            comboCreditHold.Items.Add(Strings.NoComoboxAnswer);
            comboCreditHold.Items.Add(Strings.YesComoboxAnswer);
            comboCreditHold.SelectedIndex = 0;

            // The label uses the configured singular client name, for example a name of "Dealer"
            // gives "Dealer type:".
            lblClientType.Text = m_ConfigObject.SystemNameClientSingular + " type:";
            comboClientType.Items.Clear();
            foreach (DealerClientType clientType in Enum.GetValues(typeof(DealerClientType)))
            {
                // Items are stored as readable strings, not enum values, so SetAllInfo converts
                // each one back with ConvertFromReadableString to find the client's type.
                comboClientType.Items.Add(DealerClientTypeStatic.ConvertToReadableString(clientType));
            }

            comboAutoOrderHold.Items.Clear();
            comboAutoOrderHold.Items.Add(Strings.NoComoboxAnswer);
            comboAutoOrderHold.Items.Add(Strings.YesComoboxAnswer);
            comboAutoOrderHold.SelectedIndex = 0;

            comboPrepay.Items.Clear();
            comboPrepay.Items.Add(Strings.NoComoboxAnswer);
            comboPrepay.Items.Add(Strings.YesComoboxAnswer);
            comboPrepay.SelectedIndex = 0;
            chkNeedsAttention.Checked = false;
            chkUsedForTesting.Checked = false;
            // Index 0 is the first value of DealerClientType; it stays selected if SetAllInfo
            // finds no matching type.
            comboClientType.SelectedIndex = 0;

            //17973 - If they're not a manufacturer, or they say they we don't have security, recursion can go away...
            if (!AppObject.User.Manufacturer || !AppObject.User.ValidateSecurity("ManageClientGroupings"))
                btnManageGroupings.Visible = false;

            //15363
            foreach (StatusTypes s in Enum.GetValues(typeof(StatusTypes)))
                comboStatus.Items.Add(s);

            // SetAllInfo selects the status by casting the stored integer to StatusTypes, so the
            // stored values must be members of that enum.
            comboStatus.SelectedIndex = 0;

            foreach (ZALDETIA.CommonLibrary.Quotation.OrderAcknowledgementTypes type in Enum.GetValues(typeof(ZALDETIA.CommonLibrary.Quotation.OrderAcknowledgementTypes)))
            {
                comboOrderAck.Items.Add(type);
            }

            // Existing clients get no order acknowledgement preselected here; SetAllInfo selects
            // it from the loaded record.
            if (isNewClient)
                comboOrderAck.SelectedIndex = 0;

            //20729
            foreach (FaxEmailMethods method in Enum.GetValues(typeof(FaxEmailMethods)))
                cbbInvoiceMethod.Items.Add(method);
            // Only new clients default to Email; existing clients get their stored invoice method
            // in SetAllInfo.
            if (isNewClient)
                cbbInvoiceMethod.SelectedItem = FaxEmailMethods.Email;

            //17973 [enable/disable report menu]
            butReports.Enabled = m_User.Manufacturer;

            // The same list is handed to the relationships control further down, so it must be
            // loaded before that call.
            m_ClientList = m_RDA.GetClientListForUser(m_User.UserID, m_User.Manufacturer);

            // Leave events to calculate/totalize taxes
            this.textTax1.LostFocus += new EventHandler(this.TaxLostFocus);
            // Both tax boxes share one LostFocus handler.
            this.textTax2.LostFocus += new EventHandler(this.TaxLostFocus);

            string sTempName = m_ConfigObject.SystemNameClientSingular;
            // A null or empty configured name leaves the designer's caption and label text
            // unchanged.
            if (sTempName != null && sTempName.Length > 0)
            {
                this.Text = sTempName;
                lblClientName.Text = sTempName + " name:";
            }
            // Remains empty unless SetAllInfo finds a non-empty default ship address on the loaded
            // client.
            m_gDefaultShipAddress = System.Guid.Empty;

            cmbContractAdjustments.Items.Clear();
            // SetAllInfo only ever moves this combo to Yes, so No here is the value for any client
            // without contract adjustments.
            cmbContractAdjustments.Items.Add("No");
            cmbContractAdjustments.Items.Add("Yes");
            cmbContractAdjustments.SelectedIndex = 0;

            SetContractAdjusmentVisible(m_ConfigObject.ContractAdjustmentsEnabled);
            
            cmbPORequired.Items.Clear();
            cmbPORequired.Items.Add("No");
            cmbPORequired.Items.Add("Yes");
            cmbPORequired.SelectedIndex = 0;

            // The PO field is shown when either contract adjustments or client PO validation is
            // enabled.
            SetPORequiredVisible(m_ConfigObject.ContractAdjustmentsEnabled || m_ConfigObject.UseClientPOValidation);

            cmbInstallation.Items.Clear();

            // Only the captions differ between the two modes; in both, index 0 means off and index
            // 1 means on, which is the index SetAllInfo sets from GetClientInstallation.
            if (AppObject.AppConfig.QuoteLevelInstallationUseYesNo)
            {
                cmbInstallation.Items.Add("No");
                cmbInstallation.Items.Add("Yes");
            }
            else
            {
                cmbInstallation.Items.Add("False");
                cmbInstallation.Items.Add("True");
            }

            cmbInstallation.SelectedIndex = 0;

            SetInstallationVisible(m_ConfigObject.InstallationLinesEnabled);

            // The panel appears only when both the environment check and the separate-release
            // setting are true; the index is still reset so SetAllInfo always starts from 0.
            cmbReleaseScreensOption.SelectedIndex = 0;
            pnlReleaseScreensOption.Visible = m_IsCalnovioEnvironment && m_ConfigObject.ReleaseScreensSeparatelyEnabled;

            //26906
            if (m_ConfigObject.ServiceOrderEnabled && m_User.ValidateSecurity("EditServiceOrderPrice"))
                btnLockup.Visible = true;

            //16087
            butPriceBooks.Visible = m_ConfigObject.EnablePriceBooks;

            //17917
            if (m_ConfigObject.SystemNameStateName != "")
                lblBillState.Text = "Bill " + m_ConfigObject.SystemNameStateName + ":";

            // These configured state and zip captions are overwritten further down when billing
            // replace text is configured.
            if (m_ConfigObject.SystemNameZipName != "")
                lblBillZip.Text = "Bill " + m_ConfigObject.SystemNameZipName + ":";

            //23573
            this.textBillCounty.LostFocus += new EventHandler(this.textBillCounty_LostFocus);

            // 28834
            if (m_ConfigObject.DisplayCustomUpcharge == true)
            {
                pnlCustomUpcharge.Visible = true;
                // An empty custom text keeps the designer's caption while still showing the panel.
                if (m_ConfigObject.CustomUpchargeText.Length > 0)
                {
                    lblCustomUpcharge.Text = m_ConfigObject.CustomUpchargeText;
                }
            }

            // 31114
            pnlQuoteVerificationRequired.Visible = m_ConfigObject.EnableQuoteVerificationQueue;

            //33477
            pnlClientType.Visible = m_ConfigObject.UseDealerClientType; 

            //33001 - Integration Groups
            List<string> integrationGroups = m_RDA.GetIntegrationGroups();
            // When no groups exist the combo stays empty, and SetAllInfo checks the item count
            // before selecting the client's group.
            if (integrationGroups != null && integrationGroups.Count > 0)
            {
                pnlIntegrationGroup.Visible = true;
                cboIntegrationGroup.Items.AddRange(integrationGroups.ToArray());
            }
            else
            {
                pnlIntegrationGroup.Visible = false;
            }

            // The retention combos are only filled when this setting is on, and SetAllInfo reads
            // them under the same setting. No at index 0 and Yes at index 1 match the 0 or 1 that
            // SetAllInfo derives from the client's boolean.
            if (m_ConfigObject.EnableRetentionAndHeldItems)
            {
                pnlRetention.Visible = true;

                cmbRequiresRetention.Items.Clear();
                cmbRequiresRetention.Items.Add("No");
                cmbRequiresRetention.Items.Add("Yes");
                cmbRequiresRetention.SelectedIndex = 0;

                txtDefaultRetentionPct.Text = "0";

                cmbDefaultDeliveryMethod.Items.Clear();
                cmbDefaultDeliveryMethod.Items.Add(HeldItemDeliveryMethods.Ship);
                // Direct shipment to the end user is offered only when the resource schedule
                // module is enabled.
                if (AppObject.AppConfig.ResourceScheduleModule)
                {
                    cmbDefaultDeliveryMethod.Items.Add(HeldItemDeliveryMethods.ShipDirectlyToEndUser);
                }
                cmbDefaultDeliveryMethod.SelectedIndex = 0;
            }
            else
            {
                pnlRetention.Visible = false;
            }

            //34205
            if (m_ConfigObject.UseAutomatedClientIntegrationID)
            {
                textIntegrationID.Enabled = false;
                // A new ID is requested only when the box is still empty, so an existing text is
                // not replaced; SetAllInfo later writes the stored ID over it for existing
                // clients.
                if (textIntegrationID.Text == "")
                {
                    textIntegrationID.Text = m_RDA.GetNewClientIntegrationID();
                }
            }

            //Extra Data fields
            if (m_ConfigObject.ClientsExtraDataFields.Count <= 0)
            {
                // With no extra data fields configured, the button is hidden, but its label is
                // still set on the next line.
                btnExtraFields.Visible = false;
            }

            //Extra Data label
            btnExtraFields.Text = m_ConfigObject.ClientExtraFieldsButtonLabel;

            //Invoice Report controls
            if (m_User.ValidateSecurity("MPInvoiceReportsByClient") && m_IsCalnovioEnvironment)
            {
                //Enable assignment of clients to invoice report controls
                pnlInvoiceReport.Visible = true;
                // At this point the ID is a new Guid for new clients and Guid.Empty for existing
                // ones; SetAllInfo reloads the report with the real ID.
                LoadClientInvoiceReport(m_gClientID);
            }

            if (m_ConfigObject.EnableShipmentCompletionReportSetup)
            {
                // Loaded here for every client and loaded again in SetAllInfo under the same
                // setting.
                LoadShippingCompletionReports();
                this.pnlCompletionReport.Visible = true;
            }

            //Currency controls
            if (m_User.ValidateSecurity("SetCurrencyByClient") && m_IsCalnovioEnvironment && m_ConfigObject.UseMultipleCurrencies)
            {
                this.pnlCurrency.Visible = true;
                // Currencies are loaded here so SetAllInfo can later select the client's
                // CurrencyID in this combo.
                this.LoadCurrencies();
            }

            //11727
            if (!m_ConfigObject.UseClientPreferences || m_User.ValidateSecurity("HideClientPreferencesTab"))
            {
                // This removal can be undone further down, where the preferences-only right
                // rebuilds the tab set with just this page.
                this.tabsClient.TabPages.Remove(this.tabPreferences);
            }

            //Quote Client Markup Setup Fee
            lblQuoteClientMarkupSC.Text = AppObject.AppConfig.QuoteClientMarkupSetupChargeName + "(%)";
            // The label and text box share one visibility flag, so both appear or neither does.
            lblQuoteClientMarkupSC.Visible = AppObject.AppConfig.UseQuoteClientMarkupSetupCharge;
            textQuoteClientMarkupSC.Visible = AppObject.AppConfig.UseQuoteClientMarkupSetupCharge;

            // In a dealer system the line and quote tax fields and the discounts group are hidden
            // whatever the user's rights.
            if (AppObject.AppConfig.DealerSystem)
            {
                //Hide the line/quote tax fields from Dealer.net clients...
                lblTax1.Visible = false;
                textTax1.Visible = false;

                lblTax2.Visible = false;
                textTax2.Visible = false;

                //26877
                gbxDiscounts.Visible = false;
            }

            // Starts empty; SetAllInfo matches the loaded client's SalesRepID against the combo
            // items.
            m_gSalesRepID = System.Guid.Empty;

            //Default Sales Rep changes
            if (!AppObject.AppConfig.ShowDefaultSalesRepForClient)
            {
                // When hidden, SetAllInfo also skips loading and selecting the default sales rep.
                lblDefaultSalesRep.Visible = false;
                cboDefaultSalesRep.Visible = false;
            }

            //33478
            ctlClientRelationships.Initialize(m_ClientList, User);

            // The tab is removed when sub-accounts are disabled or the user's rights hide it;
            // SetAllInfo may also remove it for two-step parents.
            if (!m_ConfigObject.ClientsCanHaveSubAccounts || m_User.ValidateSecurity("HideClientRelationshipsTab"))
            {
                tabsClient.TabPages.Remove(tabRelationships);
            }

            //22187
            m_bShowPKVendors = ConfigObject.VendorPKUsesVendorClients && m_RDA.ActivePKVendorsExist(true) && !m_User.ValidateSecurity("HideClientPKVendorsTab");

            // The tab needs all three: vendor clients enabled, active vendors present, and no
            // hiding right.
            if (m_bShowPKVendors)
            {
                ctlPKVendors.Initialize(m_ConfigObject, m_RDA, this.Icon);

                if (isNewClient)
                {
                    // A new client loads vendor data keyed by its freshly generated ID; existing
                    // clients load theirs in SetAllInfo.
                    ctlPKVendors.LoadClientData(m_gClientID);
                }
            }
            else if ( tabsClient.TabPages.Contains( tabPKVendors ) )
            {
                // Guarded by Contains so removal only happens while the page is still in the tab
                // control.
                tabsClient.TabPages.Remove(tabPKVendors);
            }

            //27878
            if (!m_RDA.HasActiveClientGroupings() || m_User.ValidateSecurity("HideClientGroupingsTab"))
            {
                // Removed when no active groupings exist, even for users allowed to see the tab.
                tabsClient.TabPages.Remove(tabGroupings);
            }

            // Configured defaults for auto invoicing and credit hold apply only to new clients;
            // SetAllInfo sets these from the record for existing ones.
            if (isNewClient)
            {
                //31695
                chkAutoInvoice.Checked = m_ConfigObject.DefaultNewClientAutoInvoiceOn;
                chkAutoSendInvoice.Checked = m_ConfigObject.DefaultNewClientAutoSendInvoice;
                if (m_ConfigObject.DefaultNewClientCreditHoldOn)
                {
                    // Setting Text selects the combo item whose text matches the Yes or No answer
                    // string.
                    comboCreditHold.Text = Strings.YesComoboxAnswer;
                }
                else
                {
                    comboCreditHold.Text = Strings.NoComoboxAnswer;
                }
            }

            // Replaces every billing label caption, including the state and zip captions set
            // above, using the configured word in each format string.
            if (m_ConfigObject.AddressReplaceTextForBilling != null && m_ConfigObject.AddressReplaceTextForBilling.Length > 0)
            {
                string replaceWord = m_ConfigObject.AddressReplaceTextForBilling;
                this.lblBillTo.Text = string.Format(Strings.BillToReplaceLabel, replaceWord);
                this.lblBillName.Text = string.Format(Strings.BillNameReplaceLabel, replaceWord);
                this.lblBillAddr1.Text = string.Format(Strings.BillAddrReplaceLabel, replaceWord, "1");
                this.lblBillAddr2.Text = string.Format(Strings.BillAddrReplaceLabel, replaceWord, "2");
                this.lblBillAddr3.Text = string.Format(Strings.BillAddrReplaceLabel, replaceWord, "3");
                this.lblBillCity.Text = string.Format(Strings.BillCityReplaceLabel, replaceWord);
                this.lblBillCounty.Text = string.Format(Strings.BillCountyReplaceLabel, replaceWord);
                this.lblBillState.Text = string.Format(Strings.BillStateReplaceLabel, replaceWord);
                this.lblBillZip.Text = string.Format(Strings.BillZipReplaceLabel, replaceWord);
                this.lblBillCountry.Text = string.Format(Strings.BillCountryReplaceLabel, replaceWord);
                this.lblBillPhone.Text = string.Format(Strings.BillPhoneReplaceLabel, replaceWord);
                this.lblBillFax.Text = string.Format(Strings.BillFaxReplaceLabel, replaceWord);
                this.lblBillEmail.Text = string.Format(Strings.BillEmailReplaceLabel, replaceWord);
                this.lblBillMobilePhone.Text = string.Format(Strings.BillMobilePhoneReplaceLabel, replaceWord);
            }

            //Added to show us preferences only when a client is editing their own customer record
            if (m_oAppObject.User.ValidateSecurity("ViewClientPreferencesOnly") 
                && m_ConfigObject.UseClientPreferences)
            {
                // Runs after all earlier removals: it drops every tab and keeps only preferences,
                // even when the preferences tab was removed above for a hiding right.
                tabsClient.TabPages.Clear();
                tabsClient.TabPages.Add(tabPreferences);
            }

            //ManageBrandsFiltering
            if (m_ConfigObject.UseBrandFilteringByClient)
            {
                // Applies to the control as initialized above; SetAllInfo initializes it again for
                // existing clients.
                ctlBrandAssociations.SetBrandChecklistToReadOnly();
            }

            // The custom tab is loaded before the programming point, so the hook sees it.
            LoadCustomTab();

            WeltaRia.ProgrammingPoints.AfterInitializeClientInfoParameters AfterInitializeClientInfoParam
                                        = new WeltaRia.ProgrammingPoints.AfterInitializeClientInfoParameters();

            AfterInitializeClientInfoParam.ClientInfo = this;

            // Called last so the hook receives this fully set-up form through ClientInfo.
            m_oProgrammingPoints.AfterInitializeClientInfo(AfterInitializeClientInfoParam);
        }

        /// <summary>
        /// Copies an existing client into the form and must run after the constructor. It depends
        /// on combos the constructor filled in a fixed order, and it replaces the security list. It
        /// assigns m_gClientID before the shipping, discount, installation, invoice report and lock
        /// calls that use it. The lock request comes last, so even a locked client is fully
        /// displayed before the form turns read-only.
        /// </summary>
        public void SetAllInfo(WeltaRia.WebCommon.ClientData Client)
        {
            // Kept for later steps in this method, such as the release screens option, currency
            // and preferences, which read it instead of the parameter.
            m_CurrentEditClient = Client;

            if (m_bShowPKVendors)
            {
                ctlPKVendors.LoadClientData(Client.ClientID);
            }


            // The address is filled before the tax codes are reloaded further down.
            SetAddressInfo(Client);
            LoadCompanies(Client);

            // Replaces the list parsed from the configurator XML in the constructor with this
            // client's own security settings.
            alSecurity = ParseSecurityXML(Client.clientSecurityXML, true);

            textClientName.Text = Client.ClientName;
            textIntegrationID.Text = Client.IntegrationID;

            // The stored integer is cast to the enum, so a value with no matching StatusTypes
            // member selects nothing.
            comboStatus.SelectedItem = (StatusTypes)Client.Status;

            comboOrderAck.SelectedItem = (ZALDETIA.CommonLibrary.Quotation.OrderAcknowledgementTypes)Client.OrderAckType;

            txtCustomUpcharge.Text = Client.CustomUpcharge.ToString();
            txtOrderIntegrationAssembly.Text = Client.OrderIntegrationAssembly;
            txtOrderIntegrationCaption.Text = Client.OrderIntegrationCaption;
            txtOrderIntegrationClass.Text = Client.OrderIntegrationClass;

            //Extra Fields
            for (int index = 0; index < 25; index++)
            {
                m_sExtraFields[index] = Client.ExtraFields[index];
            }

            //Credit Card
            m_oCreditCardInfo.CardNumber = Client.CreditCardNumber;
            m_oCreditCardInfo.ExpirationDate = Client.CreditCardExpirationDate;
            m_oCreditCardInfo.CardType = ((CreditCardTypes)Client.CreditCardType);
            m_oCreditCardInfo.NameOnCard  = Client.CreditCardNameOnCard;
            m_oCreditCardInfo.StreetAddress = Client.CreditCardStreetAddress;
            m_oCreditCardInfo.ZipCode = Client.CreditCardZipCode;

            if (m_ConfigObject.EnableQuoteVerificationQueue)
            {
                if (Client.RequireQuoteVerification)
                {
                    // The mapping is inverted compared with the other yes/no combos: true selects
                    // index 0 and false selects index 1.
                    cmbReqQuoteVerification.SelectedIndex = 0;
                }
                else
                {
                    cmbReqQuoteVerification.SelectedIndex = 1;
                }
            }

            // Rebuilds the tax code list after SetAddressInfo has filled the address and before
            // the client's tax code is selected further down.
            LoadClientTaxCodes();

            chkShipToFax.Checked = Client.UseShipToFax;
            cbbInvoiceMethod.SelectedItem = (FaxEmailMethods)Client.InvoiceMethod;
            // -1 marks an unset priority; the text box is then left unchanged.
            if (Client.ProductionPriority != -1)
                textProductionPriority.Text = Client.ProductionPriority.ToString();

            textCreditLimit.Text = Client.CreditLimit.ToString();
            chkHasCreditLimit.Checked = Client.ClientHasCreditLimit;
            // Must run after the checkbox is set, so the credit limit controls match the loaded
            // ClientHasCreditLimit value.
            EnableCreditLimitInformation();

            if (Client.CreditHold == true)
            {
                comboCreditHold.SelectedIndex = 1;
            }
            else
            {
                comboCreditHold.SelectedIndex = 0;
            }

            if (Client.PrepayStatus == true)
            {
                this.comboPrepay.SelectedIndex = 1;
            }
            else
            {
                this.comboPrepay.SelectedIndex = 0;
            }

            chkUseCustomerListPriceCodes.Checked = Client.UseCustomerListPriceCodes;
            chkNeedsAttention.Checked = Client.NeedsAttention;
            chkUsedForTesting.Checked = Client.UsedForTesting;
            // Converts each readable item back to the enum; if none matches, the constructor's
            // index 0 stays selected.
            foreach (string item in comboClientType.Items)
            {
                if (DealerClientTypeStatic.ConvertFromReadableString(item) == (DealerClientType)Client.DealerClientType)
                {
                    comboClientType.SelectedItem = item;
                    break;
                }
            }

            if (Client.AutomaticOrderHold == true)
            {
                comboAutoOrderHold.SelectedIndex = 1;
                // And set the duration to whatever it is
                if (Client.AutomaticOrderHoldDuration < 0)
                {
                    textHoldDuration.Text = string.Empty;
                }
                else
                {
                    textHoldDuration.Text = Client.AutomaticOrderHoldDuration.ToString();
                }
            }
            else
            {
                textHoldDuration.Text = string.Empty;
                comboAutoOrderHold.SelectedIndex = 0;
            }
            // Extra data, comment and terms are held in fields rather than written into controls
            // here.
            m_sExtraData = Client.ExtraData;
            m_sComment = Client.Comment;
            m_sTerms = Client.ClientTerms;

            //Added for taxes... 12/6/02
            if (Client.Tax1 != -1)
                textTax1.Text = Client.Tax1.ToString();
            if (Client.Tax2 != -1)
                textTax2.Text = Client.Tax2.ToString();
            if (Client.MaxMarkupAmt != -1)
                textMaxMarkupAmt.Text = Client.MaxMarkupAmt.ToString();
            if (Client.MaxMarkupPct != -1)
                textMaxMarkupPct.Text = (Client.MaxMarkupPct * 100).ToString();
            if (Client.MinMarkupAmt != -1)
                textMinMarkupAmt.Text = Client.MinMarkupAmt.ToString();
            if (Client.MinMarkupPct != -1)
                textMinMarkupPct.Text = (Client.MinMarkupPct * 100).ToString();
            // MarkupType 0 selects markup; any other value selects discount.
            if (Client.MarkupType == 0)
                radioMarkup.Checked = true;
            else
                radioDiscount.Checked = true;

            //select the tax code from the list
            foreach (ClientTaxCode clientTaxCode in this.comboTaxCode.Items)
            {
                if (clientTaxCode.ID == Client.ClientTaxCodeID)
                {
                    this.comboTaxCode.SelectedItem = clientTaxCode;
                    break;
                }
            }

            // Runs after the tax code is selected, so the tax fields are enabled or disabled for
            // the client's code.
            EnableDisableTaxes();

            //select the correct sales territory
            foreach (SalesTerritory salesTerritory in this.cboSalesTerritory.Items)
            {
                if (salesTerritory.ID == Client.SalesTerritoryID)
                {
                    this.cboSalesTerritory.SelectedItem = salesTerritory;
                    break;
                }
            }

            //Load client shipping defaults
            m_gClientID = Client.ClientID;
            // The shipping and discount loads, and the installation, invoice report and lock calls
            // below, all rely on m_gClientID having just been set to this client.
            LoadClientShipping(Client.ClientID);
            LoadClientDiscounts(Client.ClientID);

            // Only Yes is set here; the constructor already left No selected.
            if (Client.ContractAdjustments)
            {
                cmbContractAdjustments.SelectedIndex = 1;
            }

            if (Client.PORequired) 
            {
                cmbPORequired.SelectedIndex = 1;
            }

            // The returned value is used directly as the index, so it must be 0 or 1 to match the
            // two items added in the constructor.
            cmbInstallation.SelectedIndex = m_RDA.GetClientInstallation(m_gClientID);

            // Maps the stored option to a fixed index: ReleaseAndStageOnProductionCompletion gives
            // 2, ReleaseOnOrderCompletion gives 1, and any other value, including unknown ones,
            // gives 0.
            switch (m_CurrentEditClient.ReleaseScreensOption)
            {
                case (int)ReleaseScreensOptions.ReleaseAndStageOnProductionCompletion:
                    cmbReleaseScreensOption.SelectedIndex = 2;
                    break;
                case (int)ReleaseScreensOptions.ReleaseOnOrderCompletion:
                    cmbReleaseScreensOption.SelectedIndex = 1;
                    break;
                default:
                    cmbReleaseScreensOption.SelectedIndex = 0;
                    break;
            }

            if (m_User.ValidateSecurity("MPInvoiceReportsByClient") && m_IsCalnovioEnvironment)
            {
                // Reloads the invoice report with the real client ID, replacing the constructor's
                // Guid.Empty load.
                LoadClientInvoiceReport(m_gClientID);
            }

            if (m_ConfigObject.UseMultipleCurrencies)
            {
                // Selects by CurrencyID value rather than by index.
                cmbCurrency.SelectedValue = m_CurrentEditClient.CurrencyID;
            }

            // Set before LoadClientPreferences runs, so it is already true during that call.
            m_bPreferencesLoaded = true;

            //11727
            if (m_ConfigObject.UseClientPreferences)
            {
                QuotingPreferences qPreferences = new QuotingPreferences();
                
                // An empty or null serialization leaves the default QuotingPreferences in place.
                if (!String.IsNullOrEmpty(Client.SerializedQuotingPreferences))
                {
                    qPreferences.LoadSerialization(Client.SerializedQuotingPreferences);
                }

                LoadClientPreferences(qPreferences, m_CurrentEditClient);
            }

            textQuoteClientMarkupSC.Text = Client.QuoteClientMarkupSetupCharge.ToString();

            //19343
            ctlBrandAssociations.Initialize(m_oAppObject, Client.BrandIDs, m_lBrands, Client.AutoAddNewBrands, true);
           
            ctlWarrantyAssociation.Initialize(m_oAppObject, Client.WarrantyIDs, m_lWarranties);

            // Skipped when the constructor found no integration groups and left the combo empty.
            if (cboIntegrationGroup.Items.Count > 0)
            {
                this.cboIntegrationGroup.SelectedItem = Client.IntegrationGroup;
            }

            LoadClientContacts();

            if (m_ConfigObject.EnableRetentionAndHeldItems)
            {
                // Convert.ToInt32 turns false into 0 and true into 1, which match the No and Yes
                // positions added in the constructor.
                cmbRequiresRetention.SelectedIndex = Convert.ToInt32(Client.RequiresRetention);

                // The fraction is rounded to six places and then multiplied by 100, so a stored
                // 0.0525 is shown as about 5.25.
                txtDefaultRetentionPct.Text = ((float)(Math.Round(Client.DefaultRetentionPct, 6))*100f).ToString();

                cmbDefaultDeliveryMethod.SelectedItem = ((HeldItemDeliveryMethods)Client.DefaultHeldItemDeliveryMethod);

                // A NumericUpDown throws if the value falls outside its Minimum and Maximum range.
                nudRetentionBillDate.Value = (decimal)(Client.RetentionBillDateTimespan);
            }

            if (m_oAppObject.AppConfig.ShowDefaultSalesRepForClient)
            {
                LoadDefaultSalesReps();
                // Matches by SalesRepID; if none matches, nothing new is selected.
                foreach (SalesRep salesRep in this.cboDefaultSalesRep.Items)
                {
                    if (salesRep.SalesRepID == Client.SalesRepID)
                    {
                        this.cboDefaultSalesRep.SelectedItem = salesRep;
                        break;
                    }
                }
            }

            // A null EDI value leaves the matching text box as it was; the same holds for each
            // setting below.
            if (Client.InvoiceEDIAssembly != null)
                txtInvoiceEDIAssembly.Text = Client.InvoiceEDIAssembly;
            if (Client.InvoiceEDIClass != null)
                txtInvoiceEDIClass.Text = Client.InvoiceEDIClass;
            if (Client.InvoiceEDIPath != null)
                txtInvoiceEDIPath.Text = Client.InvoiceEDIPath;

            if (Client.OrderAckEDIAssembly != null)
                txtOrderAckEDIAssembly.Text = Client.OrderAckEDIAssembly;
            if (Client.OrderAckEDIClass != null)
                txtOrderAckEDIClass.Text = Client.OrderAckEDIClass;
            if (Client.OrderAckEDIDirectory != null)
                txtOrderAckEDIPath.Text = Client.OrderAckEDIDirectory;

            chkAutoInvoice.Checked = Client.AutoInvoice;
            chkAutoSendInvoice.Checked = Client.AutoSendInvoice;

            chkAllowTwoStepCompanyDiscounts.Checked = Client.AllowTwoStepCompanyDiscounts;

            //Show the sub account settings if they're not a two step parent...
            if (!m_RDA.ClientRelationshipExists(Client.ClientID, false, true))
            {
                ctlClientRelationships.TwoStep = Client.TwoStep;
                ctlClientRelationships.ParentID = Client.ParentID;

                //33527 - Copy Address appears when client belongs to a parent
                btnCopyAddress.Visible = (Client.ParentID != Guid.Empty);
            }
            else if (tabsClient.TabPages.Contains(tabRelationships) || m_User.ValidateSecurity("HideClientRelationshipsTab"))
            {
                tabsClient.TabPages.Remove(tabRelationships);
            }

            if (m_bShowPKVendors)
            {
                this.ctlPKVendors.LoadClientData(m_CurrentEditClient.ClientID);
            }

            // The two-step company discount checkbox is shown only when the client has a user with
            // two-step security.
            chkAllowTwoStepCompanyDiscounts.Visible = m_RDA.ClientHasUserWithTwoStepSecurity(m_CurrentEditClient.ClientID);

            if (m_ConfigObject.EnableShipmentCompletionReportSetup)
            {
                LoadShippingCompletionReports();
            }

            //Program Point
            if (m_oCustomRegion != null && m_oCustomRegion.RegionEventAggregator != null &&
                    m_oCustomRegion.RegionEventAggregator.GetEvent<InitialClientCustomRegionEvent>().HasSubscribers)
            {
                InitialClientCustomRegionEventArgs eOrderActions = new InitialClientCustomRegionEventArgs();
                eOrderActions.ClientID = Client.ClientID;
                m_oCustomRegion.RegionEventAggregator.GetEvent<InitialClientCustomRegionEvent>().Publish(eOrderActions);
            }

            // An empty ID keeps the Guid.Empty set in the constructor.
            if (Client.DefaultShipAddressID != System.Guid.Empty)
            {
                m_gDefaultShipAddress = Client.DefaultShipAddressID;
            }

            //29360
            string sLockingUserName = string.Empty;
            DateTime dtLockTimestamp = DateTime.MinValue;
            // New clients skip locking entirely. For an existing client, a refused lock reports
            // who holds it and since when, then disables Submit and makes the whole form
            // read-only.
            if (!m_IsNewClient && !m_RDA.GetClientLock(Client.ClientID, m_User.UserID, out sLockingUserName, out dtLockTimestamp))
            {
                _lockObtained = false;
                btn_Submit.Enabled = false;
                MessageBox.Show(String.Format(Strings.ThisClientIsLockedByUserSinceTimeStamp, sLockingUserName, dtLockTimestamp.ToString()));
                this.MakeFormReadOnly();
            }

        }

        /// <summary>
        /// Returns a new Guid for a new client. For an existing client it returns Guid.Empty until
        /// SetAllInfo assigns the loaded client's ID.
        /// </summary>
        public System.Guid ClientID
        {
            get
            {
                return (m_gClientID);
            }
        }


        /// <summary>
        /// Recalculates the preference margins whenever a margin field loses focus.
        /// </summary>
        private void textMarginFields_Leave(object sender, System.EventArgs e)
        {
            UpdateMarginsForPreferences();
        }

        /// <summary>
        /// Subscribed in the constructor; reloads tax codes only when tax codes are limited by
        /// county, so a changed county can change the available codes.
        /// </summary>
        private void textBillCounty_LostFocus(object sender, EventArgs e)
        {
            if (m_ConfigObject.LimitTaxCodesByCountyForManagement)
            {
                LoadClientTaxCodes();
            }
        }

        /// <summary>
        /// Also fires during construction when the combo's index is first set to 0.
        /// </summary>
        private void comboAutoOrderHold_SelectedIndexChanged(object sender, EventArgs e)
        {
            EnableDisableHoldDuration();
        }

        /// <summary>
        /// Setting DialogResult to Cancel before closing lets a caller that used ShowDialog detect
        /// that nothing was submitted.
        /// </summary>
        private void btn_Cancel_Click(object sender, System.EventArgs e)
        {
            this.DialogResult = DialogResult.Cancel;
            this.Close();
        }
    }
}
