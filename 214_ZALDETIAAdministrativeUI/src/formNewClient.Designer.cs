using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace ZALDETIA.AdministrativeUI
{
    public partial class formNewClient : System.Windows.Forms.Form
    {
        /// <summary>
        /// Designer-generated layout; control text, sizes and positions come from resources, and
        /// handlers are wired here.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ZALDETIA.AdministrativeUI.formNewClient));
            this.btn_Cancel = new System.Windows.Forms.Button();
            this.btn_Submit = new System.Windows.Forms.Button();
            this.errorProvider1 = new System.Windows.Forms.ErrorProvider(this.components);
            this.columnHeader3 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader2 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader1 = new System.Windows.Forms.ColumnHeader();
            this.folderBrowserDialog1 = new System.Windows.Forms.FolderBrowserDialog();
            this.tabCustom = new System.Windows.Forms.TabPage();
            this.pnlCustomFunctionalityFields = new System.Windows.Forms.Panel();
            this.pnlCompletionReport = new System.Windows.Forms.Panel();
            this.lblSendCompRptBy = new System.Windows.Forms.Label();
            this.cbCompReportType = new System.Windows.Forms.ComboBox();
            this.lblSelectCompReport = new System.Windows.Forms.Label();
            this.cbCompletionReport = new System.Windows.Forms.ComboBox();
            this.pnlRetention = new System.Windows.Forms.Panel();
            this.gbxRetention = new System.Windows.Forms.GroupBox();
            this.cmbDefaultDeliveryMethod = new System.Windows.Forms.ComboBox();
            this.lblDefaultDeliveryMethod = new System.Windows.Forms.Label();
            this.lblRetentionDays = new System.Windows.Forms.Label();
            this.lblRequiresRetention = new System.Windows.Forms.Label();
            this.txtDefaultRetentionPct = new System.Windows.Forms.TextBox();
            this.nudRetentionBillDate = new System.Windows.Forms.NumericUpDown();
            this.lblRetentionTimespan = new System.Windows.Forms.Label();
            this.cmbRequiresRetention = new System.Windows.Forms.ComboBox();
            this.lblDefaultRetentionPct = new System.Windows.Forms.Label();
            this.pnlIntegrationGroup = new System.Windows.Forms.Panel();
            this.cboIntegrationGroup = new System.Windows.Forms.ComboBox();
            this.lblIntegrationGroup = new System.Windows.Forms.Label();
            this.pnlCurrency = new System.Windows.Forms.Panel();
            this.lblCurrency = new System.Windows.Forms.Label();
            this.cmbCurrency = new System.Windows.Forms.ComboBox();
            this.pnlInvoiceReport = new System.Windows.Forms.Panel();
            this.lblInvoiceReport = new System.Windows.Forms.Label();
            this.cmbInvoiceReport = new System.Windows.Forms.ComboBox();
            this.pnlReleaseScreensOption = new System.Windows.Forms.Panel();
            this.cmbReleaseScreensOption = new System.Windows.Forms.ComboBox();
            this.lblReleaseScreensOption = new System.Windows.Forms.Label();
            this.pnlCustomUpcharge = new System.Windows.Forms.Panel();
            this.txtCustomUpcharge = new System.Windows.Forms.TextBox();
            this.lblCustomUpcharge = new System.Windows.Forms.Label();
            this.pnlInstallationDefault = new System.Windows.Forms.Panel();
            this.cmbInstallation = new System.Windows.Forms.ComboBox();
            this.lblInstallation = new System.Windows.Forms.Label();
            this.pnlContractAdjustments = new System.Windows.Forms.Panel();
            this.lblContractAdjustments = new System.Windows.Forms.Label();
            this.cmbContractAdjustments = new System.Windows.Forms.ComboBox();
            this.pnlPORequired = new System.Windows.Forms.Panel();
            this.lblPORequired = new System.Windows.Forms.Label();
            this.cmbPORequired = new System.Windows.Forms.ComboBox();
            this.btnExtraFields = new System.Windows.Forms.Button();
            this.btnLockup = new System.Windows.Forms.Button();
            this.tabPreferences = new System.Windows.Forms.TabPage();
            this.ctlPreferences = new ZALDETIA.QuotePreferences.PreferencesDisplay();
            this.tabPricing = new System.Windows.Forms.TabPage();
            this.chkAllowTwoStepCompanyDiscounts = new System.Windows.Forms.CheckBox();
            this.chkAutoSendInvoice = new System.Windows.Forms.CheckBox();
            this.chkAutoInvoice = new System.Windows.Forms.CheckBox();
            this.btnChooseInvoiceEDIPath = new System.Windows.Forms.Button();
            this.lblInvoiceEDIPath = new System.Windows.Forms.Label();
            this.txtInvoiceEDIPath = new System.Windows.Forms.TextBox();
            this.txtInvoiceEDIClass = new System.Windows.Forms.TextBox();
            this.txtInvoiceEDIAssembly = new System.Windows.Forms.TextBox();
            this.textQuoteClientMarkupSC = new System.Windows.Forms.TextBox();
            this.textCreditLimit = new System.Windows.Forms.TextBox();
            this.lblInvoiceEDIClass = new System.Windows.Forms.Label();
            this.lblInvoiceEDIAssembly = new System.Windows.Forms.Label();
            this.butPriceBooks = new System.Windows.Forms.Button();
            this.lblQuoteClientMarkupSC = new System.Windows.Forms.Label();
            this.chkUseCustomerListPriceCodes = new System.Windows.Forms.CheckBox();
            this.butCreditCard = new System.Windows.Forms.Button();
            this.gbClientTaxes = new System.Windows.Forms.GroupBox();
            this.comboTaxCode = new System.Windows.Forms.ComboBox();
            this.label24 = new System.Windows.Forms.Label();
            this.lblTax1 = new System.Windows.Forms.Label();
            this.textTax1 = new System.Windows.Forms.TextBox();
            this.lblTax2 = new System.Windows.Forms.Label();
            this.textTax2 = new System.Windows.Forms.TextBox();
            this.gbxDiscounts = new System.Windows.Forms.GroupBox();
            this.listDiscounts = new System.Windows.Forms.ListView();
            this.columnHeader4 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader5 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader6 = new System.Windows.Forms.ColumnHeader();
            this.butDeleteDiscount = new System.Windows.Forms.Button();
            this.butEditDiscount = new System.Windows.Forms.Button();
            this.butAddDiscount = new System.Windows.Forms.Button();
            this.gbMarkupType = new System.Windows.Forms.GroupBox();
            this.lblMaxMarkupAmt = new System.Windows.Forms.Label();
            this.radioDiscount = new System.Windows.Forms.RadioButton();
            this.lblMinMarkupPct = new System.Windows.Forms.Label();
            this.lblMaxMarkupPct = new System.Windows.Forms.Label();
            this.radioMarkup = new System.Windows.Forms.RadioButton();
            this.lblMinMarkupAmt = new System.Windows.Forms.Label();
            this.textMaxMarkupAmt = new System.Windows.Forms.TextBox();
            this.textMinMarkupPct = new System.Windows.Forms.TextBox();
            this.textMinMarkupAmt = new System.Windows.Forms.TextBox();
            this.textMaxMarkupPct = new System.Windows.Forms.TextBox();
            this.comboCreditHold = new System.Windows.Forms.ComboBox();
            this.lblInvoiceMethod = new System.Windows.Forms.Label();
            this.comboPrepay = new System.Windows.Forms.ComboBox();
            this.label23 = new System.Windows.Forms.Label();
            this.lblCreditLimit = new System.Windows.Forms.Label();
            this.butPayTerms = new System.Windows.Forms.Button();
            this.chkHasCreditLimit = new System.Windows.Forms.CheckBox();
            this.label20 = new System.Windows.Forms.Label();
            this.cbbInvoiceMethod = new System.Windows.Forms.ComboBox();
            this.tabAddresses = new System.Windows.Forms.TabPage();
            this.textBillingMobilePhone = new System.Windows.Forms.TextBox();
            this.lblBillMobilePhone = new System.Windows.Forms.Label();
            this.txtEmail = new System.Windows.Forms.TextBox();
            this.textBillingCountry = new System.Windows.Forms.TextBox();
            this.textBillingName = new System.Windows.Forms.TextBox();
            this.textBillingAddress1 = new System.Windows.Forms.TextBox();
            this.textBillingAddress2 = new System.Windows.Forms.TextBox();
            this.textBillingAddress3 = new System.Windows.Forms.TextBox();
            this.textBillingCity = new System.Windows.Forms.TextBox();
            this.textBillingState = new System.Windows.Forms.TextBox();
            this.textBillingZip = new System.Windows.Forms.TextBox();
            this.textBillingPhone = new System.Windows.Forms.TextBox();
            this.textBillCounty = new System.Windows.Forms.TextBox();
            this.textBillingFax = new System.Windows.Forms.TextBox();
            this.textBillingTo = new System.Windows.Forms.TextBox();
            this.groupCompany = new System.Windows.Forms.GroupBox();
            this.panel2 = new System.Windows.Forms.Panel();
            this.listCompanies = new System.Windows.Forms.ListBox();
            this.panel1 = new System.Windows.Forms.Panel();
            this.butDelCompany = new System.Windows.Forms.Button();
            this.butEditCompanies = new System.Windows.Forms.Button();
            this.butAddCompany = new System.Windows.Forms.Button();
            this.btnCopyAddress = new System.Windows.Forms.Button();
            this.gbxContacts = new System.Windows.Forms.GroupBox();
            this.btnDeleteContact = new System.Windows.Forms.Button();
            this.listViewContacts = new System.Windows.Forms.ListView();
            this.colHeadContactName = new System.Windows.Forms.ColumnHeader();
            this.colHeadContactRole = new System.Windows.Forms.ColumnHeader();
            this.colSendOrderAck = new System.Windows.Forms.ColumnHeader();
            this.btnEditContact = new System.Windows.Forms.Button();
            this.btnAddContact = new System.Windows.Forms.Button();
            this.gbxShipping = new System.Windows.Forms.GroupBox();
            this.listViewShipping = new System.Windows.Forms.ListView();
            this.columnHeader7 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader8 = new System.Windows.Forms.ColumnHeader();
            this.butDefault = new System.Windows.Forms.Button();
            this.butDelete = new System.Windows.Forms.Button();
            this.butEdit = new System.Windows.Forms.Button();
            this.butAdd = new System.Windows.Forms.Button();
            this.lblBillAddr1 = new System.Windows.Forms.Label();
            this.lblBillName = new System.Windows.Forms.Label();
            this.lblBillAddr2 = new System.Windows.Forms.Label();
            this.lblBillEmail = new System.Windows.Forms.Label();
            this.lblBillAddr3 = new System.Windows.Forms.Label();
            this.lblBillCity = new System.Windows.Forms.Label();
            this.lblBillState = new System.Windows.Forms.Label();
            this.lblBillCountry = new System.Windows.Forms.Label();
            this.lblBillZip = new System.Windows.Forms.Label();
            this.lblBillPhone = new System.Windows.Forms.Label();
            this.lblBillFax = new System.Windows.Forms.Label();
            this.lblBillTo = new System.Windows.Forms.Label();
            this.lblBillCounty = new System.Windows.Forms.Label();
            this.tabGeneral = new System.Windows.Forms.TabPage();
            this.butTreeTagNameValues = new System.Windows.Forms.Button();
            this.butConfiguratorNameValues = new System.Windows.Forms.Button();
            this.lblOrderIntegrationCaption = new System.Windows.Forms.Label();
            this.txtOrderIntegrationCaption = new System.Windows.Forms.TextBox();
            this.txtOrderIntegrationClass = new System.Windows.Forms.TextBox();
            this.txtOrderIntegrationAssembly = new System.Windows.Forms.TextBox();
            this.lblOrderIntegrationClass = new System.Windows.Forms.Label();
            this.lblOrderIntegrationAssembly = new System.Windows.Forms.Label();
            this.btnOrderAckEDIPath = new System.Windows.Forms.Button();
            this.lblOrderAckEDIPath = new System.Windows.Forms.Label();
            this.txtOrderAckEDIPath = new System.Windows.Forms.TextBox();
            this.txtOrderAckEDIClass = new System.Windows.Forms.TextBox();
            this.txtOrderAckEDIAssembly = new System.Windows.Forms.TextBox();
            this.textClientName = new System.Windows.Forms.TextBox();
            this.textIntegrationID = new System.Windows.Forms.TextBox();
            this.textHoldDuration = new System.Windows.Forms.TextBox();
            this.textProductionPriority = new System.Windows.Forms.TextBox();
            this.lblOrderAckEDIClass = new System.Windows.Forms.Label();
            this.lblOrderAckEDIAssembly = new System.Windows.Forms.Label();
            this.cboDefaultSalesRep = new System.Windows.Forms.ComboBox();
            this.lblDefaultSalesRep = new System.Windows.Forms.Label();
            this.chkNeedsAttention = new System.Windows.Forms.CheckBox();
            this.chkUsedForTesting = new System.Windows.Forms.CheckBox();
            this.ctlWarrantyAssociation = new ZALDETIA.GeneralUI.WarrantyAssociations();
            this.cboSalesTerritory = new System.Windows.Forms.ComboBox();
            this.lblSalesTerritory = new System.Windows.Forms.Label();
            this.ctlBrandAssociations = new ZALDETIA.GeneralUI.BrandAssociations();
            this.pnlOptionallyVisibleFields = new System.Windows.Forms.Panel();
            this.pnlClientType = new System.Windows.Forms.Panel();
            this.comboClientType = new System.Windows.Forms.ComboBox();
            this.lblClientType = new System.Windows.Forms.Label();
            this.pnlQuoteVerificationRequired = new System.Windows.Forms.Panel();
            this.cmbReqQuoteVerification = new System.Windows.Forms.ComboBox();
            this.lblReqQuoteVerification = new System.Windows.Forms.Label();
            this.butReports = new System.Windows.Forms.Button();
            this.label11 = new System.Windows.Forms.Label();
            this.chkShipToFax = new System.Windows.Forms.CheckBox();
            this.comboOrderAck = new System.Windows.Forms.ComboBox();
            this.label13 = new System.Windows.Forms.Label();
            this.lblClientName = new System.Windows.Forms.Label();
            this.comboStatus = new System.Windows.Forms.ComboBox();
            this.label12 = new System.Windows.Forms.Label();
            this.butComment = new System.Windows.Forms.Button();
            this.butTerms = new System.Windows.Forms.Button();
            this.butNotes = new System.Windows.Forms.Button();
            this.labelAutoOrderHoldTimeUnit = new System.Windows.Forms.Label();
            this.labelHoldDuration = new System.Windows.Forms.Label();
            this.butSalesPeople = new System.Windows.Forms.Button();
            this.label19 = new System.Windows.Forms.Label();
            this.comboAutoOrderHold = new System.Windows.Forms.ComboBox();
            this.label22 = new System.Windows.Forms.Label();
            this.tabsClient = new System.Windows.Forms.TabControl();
            this.tabRelationships = new System.Windows.Forms.TabPage();
            this.ctlClientRelationships = new ZALDETIA.AdministrativeUI.ClientRelationships();
            this.tabPKVendors = new System.Windows.Forms.TabPage();
            this.ctlPKVendors = new ZALDETIA.AdministrativeUI.ClientPKVendors();
            this.tabGroupings = new System.Windows.Forms.TabPage();
            this.btnManageGroupings = new System.Windows.Forms.Button();
            this.listViewGroupings = new System.Windows.Forms.ListView();
            this.columnHeaderGroupingType = new System.Windows.Forms.ColumnHeader();
            this.columnHeaderGroupingName = new System.Windows.Forms.ColumnHeader();
            this.columnHeaderGroupingIntegrationID = new System.Windows.Forms.ColumnHeader();
            this.columnHeaderGroupingIntegrationID2 = new System.Windows.Forms.ColumnHeader();
            this.ttTooltip = new System.Windows.Forms.ToolTip(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.errorProvider1)).BeginInit();
            this.tabCustom.SuspendLayout();
            this.pnlCustomFunctionalityFields.SuspendLayout();
            this.pnlCompletionReport.SuspendLayout();
            this.pnlRetention.SuspendLayout();
            this.gbxRetention.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.nudRetentionBillDate)).BeginInit();
            this.pnlIntegrationGroup.SuspendLayout();
            this.pnlCurrency.SuspendLayout();
            this.pnlInvoiceReport.SuspendLayout();
            this.pnlReleaseScreensOption.SuspendLayout();
            this.pnlCustomUpcharge.SuspendLayout();
            this.pnlInstallationDefault.SuspendLayout();
            this.pnlContractAdjustments.SuspendLayout();
            this.pnlPORequired.SuspendLayout();
            this.tabPreferences.SuspendLayout();
            this.tabPricing.SuspendLayout();
            this.gbClientTaxes.SuspendLayout();
            this.gbxDiscounts.SuspendLayout();
            this.gbMarkupType.SuspendLayout();
            this.tabAddresses.SuspendLayout();
            this.groupCompany.SuspendLayout();
            this.panel2.SuspendLayout();
            this.panel1.SuspendLayout();
            this.gbxContacts.SuspendLayout();
            this.gbxShipping.SuspendLayout();
            this.tabGeneral.SuspendLayout();
            this.pnlOptionallyVisibleFields.SuspendLayout();
            this.pnlClientType.SuspendLayout();
            this.pnlQuoteVerificationRequired.SuspendLayout();
            this.tabsClient.SuspendLayout();
            this.tabRelationships.SuspendLayout();
            this.tabPKVendors.SuspendLayout();
            this.tabGroupings.SuspendLayout();
            this.SuspendLayout();
            // 
            // btn_Cancel
            // 
            resources.ApplyResources(this.btn_Cancel, "btn_Cancel");
            this.btn_Cancel.CausesValidation = false;
            this.btn_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btn_Cancel.Name = "btn_Cancel";
            this.btn_Cancel.Click += new System.EventHandler(this.btn_Cancel_Click);
            // 
            // btn_Submit
            // 
            resources.ApplyResources(this.btn_Submit, "btn_Submit");
            this.btn_Submit.Name = "btn_Submit";
            this.btn_Submit.Click += new System.EventHandler(this.btn_Submit_Click);
            // 
            // errorProvider1
            // 
            this.errorProvider1.ContainerControl = this;
            // 
            // columnHeader3
            // 
            resources.ApplyResources(this.columnHeader3, "columnHeader3");
            // 
            // columnHeader2
            // 
            resources.ApplyResources(this.columnHeader2, "columnHeader2");
            // 
            // columnHeader1
            // 
            resources.ApplyResources(this.columnHeader1, "columnHeader1");
            // 
            // tabCustom
            // 
            this.tabCustom.BackColor = System.Drawing.Color.Transparent;
            this.tabCustom.Controls.Add(this.pnlCustomFunctionalityFields);
            this.tabCustom.Controls.Add(this.btnExtraFields);
            this.tabCustom.Controls.Add(this.btnLockup);
            resources.ApplyResources(this.tabCustom, "tabCustom");
            this.tabCustom.Name = "tabCustom";
            this.tabCustom.UseVisualStyleBackColor = true;
            // 
            // pnlCustomFunctionalityFields
            // 
            this.pnlCustomFunctionalityFields.Controls.Add(this.pnlCompletionReport);
            this.pnlCustomFunctionalityFields.Controls.Add(this.pnlRetention);
            this.pnlCustomFunctionalityFields.Controls.Add(this.pnlIntegrationGroup);
            this.pnlCustomFunctionalityFields.Controls.Add(this.pnlCurrency);
            this.pnlCustomFunctionalityFields.Controls.Add(this.pnlInvoiceReport);
            this.pnlCustomFunctionalityFields.Controls.Add(this.pnlReleaseScreensOption);
            this.pnlCustomFunctionalityFields.Controls.Add(this.pnlCustomUpcharge);
            this.pnlCustomFunctionalityFields.Controls.Add(this.pnlInstallationDefault);
            this.pnlCustomFunctionalityFields.Controls.Add(this.pnlContractAdjustments);
            this.pnlCustomFunctionalityFields.Controls.Add(this.pnlPORequired);
            resources.ApplyResources(this.pnlCustomFunctionalityFields, "pnlCustomFunctionalityFields");
            this.pnlCustomFunctionalityFields.Name = "pnlCustomFunctionalityFields";
            // 
            // pnlCompletionReport
            // 
            this.pnlCompletionReport.Controls.Add(this.lblSendCompRptBy);
            this.pnlCompletionReport.Controls.Add(this.cbCompReportType);
            this.pnlCompletionReport.Controls.Add(this.lblSelectCompReport);
            this.pnlCompletionReport.Controls.Add(this.cbCompletionReport);
            resources.ApplyResources(this.pnlCompletionReport, "pnlCompletionReport");
            this.pnlCompletionReport.Name = "pnlCompletionReport";
            // 
            // lblSendCompRptBy
            // 
            resources.ApplyResources(this.lblSendCompRptBy, "lblSendCompRptBy");
            this.lblSendCompRptBy.Name = "lblSendCompRptBy";
            // 
            // cbCompReportType
            // 
            this.cbCompReportType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbCompReportType.FormattingEnabled = true;
            this.cbCompReportType.Items.AddRange(new object[] {
            resources.GetString("cbCompReportType.Items"),
            resources.GetString("cbCompReportType.Items1")});
            resources.ApplyResources(this.cbCompReportType, "cbCompReportType");
            this.cbCompReportType.Name = "cbCompReportType";
            // 
            // lblSelectCompReport
            // 
            resources.ApplyResources(this.lblSelectCompReport, "lblSelectCompReport");
            this.lblSelectCompReport.Name = "lblSelectCompReport";
            // 
            // cbCompletionReport
            // 
            this.cbCompletionReport.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbCompletionReport.FormattingEnabled = true;
            resources.ApplyResources(this.cbCompletionReport, "cbCompletionReport");
            this.cbCompletionReport.Name = "cbCompletionReport";
            this.cbCompletionReport.SelectedIndexChanged += new System.EventHandler(this.cbCompletionReport_SelectedIndexChanged);
            // 
            // pnlRetention
            // 
            this.pnlRetention.Controls.Add(this.gbxRetention);
            resources.ApplyResources(this.pnlRetention, "pnlRetention");
            this.pnlRetention.Name = "pnlRetention";
            // 
            // gbxRetention
            // 
            this.gbxRetention.Controls.Add(this.cmbDefaultDeliveryMethod);
            this.gbxRetention.Controls.Add(this.lblDefaultDeliveryMethod);
            this.gbxRetention.Controls.Add(this.lblRetentionDays);
            this.gbxRetention.Controls.Add(this.lblRequiresRetention);
            this.gbxRetention.Controls.Add(this.txtDefaultRetentionPct);
            this.gbxRetention.Controls.Add(this.nudRetentionBillDate);
            this.gbxRetention.Controls.Add(this.lblRetentionTimespan);
            this.gbxRetention.Controls.Add(this.cmbRequiresRetention);
            this.gbxRetention.Controls.Add(this.lblDefaultRetentionPct);
            resources.ApplyResources(this.gbxRetention, "gbxRetention");
            this.gbxRetention.Name = "gbxRetention";
            this.gbxRetention.TabStop = false;
            // 
            // cmbDefaultDeliveryMethod
            // 
            this.cmbDefaultDeliveryMethod.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbDefaultDeliveryMethod.FormattingEnabled = true;
            resources.ApplyResources(this.cmbDefaultDeliveryMethod, "cmbDefaultDeliveryMethod");
            this.cmbDefaultDeliveryMethod.Name = "cmbDefaultDeliveryMethod";
            // 
            // lblDefaultDeliveryMethod
            // 
            resources.ApplyResources(this.lblDefaultDeliveryMethod, "lblDefaultDeliveryMethod");
            this.lblDefaultDeliveryMethod.Name = "lblDefaultDeliveryMethod";
            // 
            // lblRetentionDays
            // 
            resources.ApplyResources(this.lblRetentionDays, "lblRetentionDays");
            this.lblRetentionDays.Name = "lblRetentionDays";
            // 
            // lblRequiresRetention
            // 
            resources.ApplyResources(this.lblRequiresRetention, "lblRequiresRetention");
            this.lblRequiresRetention.Name = "lblRequiresRetention";
            // 
            // txtDefaultRetentionPct
            // 
            resources.ApplyResources(this.txtDefaultRetentionPct, "txtDefaultRetentionPct");
            this.txtDefaultRetentionPct.Name = "txtDefaultRetentionPct";
            // 
            // nudRetentionBillDate
            // 
            resources.ApplyResources(this.nudRetentionBillDate, "nudRetentionBillDate");
            this.nudRetentionBillDate.Maximum = new decimal(new int[] {
            366,
            0,
            0,
            0});
            this.nudRetentionBillDate.Name = "nudRetentionBillDate";
            // 
            // lblRetentionTimespan
            // 
            resources.ApplyResources(this.lblRetentionTimespan, "lblRetentionTimespan");
            this.lblRetentionTimespan.Name = "lblRetentionTimespan";
            // 
            // cmbRequiresRetention
            // 
            this.cmbRequiresRetention.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbRequiresRetention.FormattingEnabled = true;
            resources.ApplyResources(this.cmbRequiresRetention, "cmbRequiresRetention");
            this.cmbRequiresRetention.Name = "cmbRequiresRetention";
            // 
            // lblDefaultRetentionPct
            // 
            resources.ApplyResources(this.lblDefaultRetentionPct, "lblDefaultRetentionPct");
            this.lblDefaultRetentionPct.Name = "lblDefaultRetentionPct";
            // 
            // pnlIntegrationGroup
            // 
            this.pnlIntegrationGroup.Controls.Add(this.cboIntegrationGroup);
            this.pnlIntegrationGroup.Controls.Add(this.lblIntegrationGroup);
            resources.ApplyResources(this.pnlIntegrationGroup, "pnlIntegrationGroup");
            this.pnlIntegrationGroup.Name = "pnlIntegrationGroup";
            // 
            // cboIntegrationGroup
            // 
            this.cboIntegrationGroup.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboIntegrationGroup.FormattingEnabled = true;
            resources.ApplyResources(this.cboIntegrationGroup, "cboIntegrationGroup");
            this.cboIntegrationGroup.Name = "cboIntegrationGroup";
            // 
            // lblIntegrationGroup
            // 
            resources.ApplyResources(this.lblIntegrationGroup, "lblIntegrationGroup");
            this.lblIntegrationGroup.Name = "lblIntegrationGroup";
            // 
            // pnlCurrency
            // 
            this.pnlCurrency.Controls.Add(this.lblCurrency);
            this.pnlCurrency.Controls.Add(this.cmbCurrency);
            resources.ApplyResources(this.pnlCurrency, "pnlCurrency");
            this.pnlCurrency.Name = "pnlCurrency";
            // 
            // lblCurrency
            // 
            resources.ApplyResources(this.lblCurrency, "lblCurrency");
            this.lblCurrency.Name = "lblCurrency";
            // 
            // cmbCurrency
            // 
            this.cmbCurrency.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbCurrency.FormattingEnabled = true;
            resources.ApplyResources(this.cmbCurrency, "cmbCurrency");
            this.cmbCurrency.Name = "cmbCurrency";
            // 
            // pnlInvoiceReport
            // 
            this.pnlInvoiceReport.Controls.Add(this.lblInvoiceReport);
            this.pnlInvoiceReport.Controls.Add(this.cmbInvoiceReport);
            resources.ApplyResources(this.pnlInvoiceReport, "pnlInvoiceReport");
            this.pnlInvoiceReport.Name = "pnlInvoiceReport";
            // 
            // lblInvoiceReport
            // 
            resources.ApplyResources(this.lblInvoiceReport, "lblInvoiceReport");
            this.lblInvoiceReport.Name = "lblInvoiceReport";
            // 
            // cmbInvoiceReport
            // 
            this.cmbInvoiceReport.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbInvoiceReport.FormattingEnabled = true;
            resources.ApplyResources(this.cmbInvoiceReport, "cmbInvoiceReport");
            this.cmbInvoiceReport.Name = "cmbInvoiceReport";
            // 
            // pnlReleaseScreensOption
            // 
            this.pnlReleaseScreensOption.Controls.Add(this.cmbReleaseScreensOption);
            this.pnlReleaseScreensOption.Controls.Add(this.lblReleaseScreensOption);
            resources.ApplyResources(this.pnlReleaseScreensOption, "pnlReleaseScreensOption");
            this.pnlReleaseScreensOption.Name = "pnlReleaseScreensOption";
            // 
            // cmbReleaseScreensOption
            // 
            this.cmbReleaseScreensOption.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbReleaseScreensOption.FormattingEnabled = true;
            this.cmbReleaseScreensOption.Items.AddRange(new object[] {
            resources.GetString("cmbReleaseScreensOption.Items"),
            resources.GetString("cmbReleaseScreensOption.Items1"),
            resources.GetString("cmbReleaseScreensOption.Items2")});
            resources.ApplyResources(this.cmbReleaseScreensOption, "cmbReleaseScreensOption");
            this.cmbReleaseScreensOption.Name = "cmbReleaseScreensOption";
            // 
            // lblReleaseScreensOption
            // 
            resources.ApplyResources(this.lblReleaseScreensOption, "lblReleaseScreensOption");
            this.lblReleaseScreensOption.Name = "lblReleaseScreensOption";
            // 
            // pnlCustomUpcharge
            // 
            this.pnlCustomUpcharge.Controls.Add(this.txtCustomUpcharge);
            this.pnlCustomUpcharge.Controls.Add(this.lblCustomUpcharge);
            resources.ApplyResources(this.pnlCustomUpcharge, "pnlCustomUpcharge");
            this.pnlCustomUpcharge.Name = "pnlCustomUpcharge";
            // 
            // txtCustomUpcharge
            // 
            resources.ApplyResources(this.txtCustomUpcharge, "txtCustomUpcharge");
            this.txtCustomUpcharge.Name = "txtCustomUpcharge";
            // 
            // lblCustomUpcharge
            // 
            resources.ApplyResources(this.lblCustomUpcharge, "lblCustomUpcharge");
            this.lblCustomUpcharge.Name = "lblCustomUpcharge";
            // 
            // pnlInstallationDefault
            // 
            this.pnlInstallationDefault.Controls.Add(this.cmbInstallation);
            this.pnlInstallationDefault.Controls.Add(this.lblInstallation);
            resources.ApplyResources(this.pnlInstallationDefault, "pnlInstallationDefault");
            this.pnlInstallationDefault.Name = "pnlInstallationDefault";
            // 
            // cmbInstallation
            // 
            this.cmbInstallation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbInstallation.FormattingEnabled = true;
            resources.ApplyResources(this.cmbInstallation, "cmbInstallation");
            this.cmbInstallation.Name = "cmbInstallation";
            // 
            // lblInstallation
            // 
            resources.ApplyResources(this.lblInstallation, "lblInstallation");
            this.lblInstallation.Name = "lblInstallation";
            // 
            // pnlContractAdjustments
            // 
            this.pnlContractAdjustments.Controls.Add(this.lblContractAdjustments);
            this.pnlContractAdjustments.Controls.Add(this.cmbContractAdjustments);
            resources.ApplyResources(this.pnlContractAdjustments, "pnlContractAdjustments");
            this.pnlContractAdjustments.Name = "pnlContractAdjustments";
            // 
            // lblContractAdjustments
            // 
            resources.ApplyResources(this.lblContractAdjustments, "lblContractAdjustments");
            this.lblContractAdjustments.Name = "lblContractAdjustments";
            // 
            // cmbContractAdjustments
            // 
            this.cmbContractAdjustments.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbContractAdjustments.FormattingEnabled = true;
            resources.ApplyResources(this.cmbContractAdjustments, "cmbContractAdjustments");
            this.cmbContractAdjustments.Name = "cmbContractAdjustments";
            // 
            // pnlPORequired
            // 
            this.pnlPORequired.Controls.Add(this.lblPORequired);
            this.pnlPORequired.Controls.Add(this.cmbPORequired);
            resources.ApplyResources(this.pnlPORequired, "pnlPORequired");
            this.pnlPORequired.Name = "pnlPORequired";
            // 
            // lblPORequired
            // 
            resources.ApplyResources(this.lblPORequired, "lblPORequired");
            this.lblPORequired.Name = "lblPORequired";
            // 
            // cmbPORequired
            // 
            this.cmbPORequired.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbPORequired.FormattingEnabled = true;
            resources.ApplyResources(this.cmbPORequired, "cmbPORequired");
            this.cmbPORequired.Name = "cmbPORequired";
            // 
            // btnExtraFields
            // 
            resources.ApplyResources(this.btnExtraFields, "btnExtraFields");
            this.btnExtraFields.Name = "btnExtraFields";
            this.btnExtraFields.UseVisualStyleBackColor = true;
            this.btnExtraFields.Click += new System.EventHandler(this.btnExtraFields_Click);
            // 
            // btnLockup
            // 
            resources.ApplyResources(this.btnLockup, "btnLockup");
            this.btnLockup.Name = "btnLockup";
            this.btnLockup.Click += new System.EventHandler(this.btnLockup_Click_1);
            // 
            // tabPreferences
            // 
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
            // tabPricing
            // 
            this.tabPricing.BackColor = System.Drawing.Color.Transparent;
            this.tabPricing.Controls.Add(this.chkAllowTwoStepCompanyDiscounts);
            this.tabPricing.Controls.Add(this.chkAutoSendInvoice);
            this.tabPricing.Controls.Add(this.chkAutoInvoice);
            this.tabPricing.Controls.Add(this.btnChooseInvoiceEDIPath);
            this.tabPricing.Controls.Add(this.lblInvoiceEDIPath);
            this.tabPricing.Controls.Add(this.txtInvoiceEDIPath);
            this.tabPricing.Controls.Add(this.txtInvoiceEDIClass);
            this.tabPricing.Controls.Add(this.txtInvoiceEDIAssembly);
            this.tabPricing.Controls.Add(this.textQuoteClientMarkupSC);
            this.tabPricing.Controls.Add(this.textCreditLimit);
            this.tabPricing.Controls.Add(this.lblInvoiceEDIClass);
            this.tabPricing.Controls.Add(this.lblInvoiceEDIAssembly);
            this.tabPricing.Controls.Add(this.butPriceBooks);
            this.tabPricing.Controls.Add(this.lblQuoteClientMarkupSC);
            this.tabPricing.Controls.Add(this.chkUseCustomerListPriceCodes);
            this.tabPricing.Controls.Add(this.butCreditCard);
            this.tabPricing.Controls.Add(this.gbClientTaxes);
            this.tabPricing.Controls.Add(this.gbxDiscounts);
            this.tabPricing.Controls.Add(this.gbMarkupType);
            this.tabPricing.Controls.Add(this.comboCreditHold);
            this.tabPricing.Controls.Add(this.lblInvoiceMethod);
            this.tabPricing.Controls.Add(this.comboPrepay);
            this.tabPricing.Controls.Add(this.label23);
            this.tabPricing.Controls.Add(this.lblCreditLimit);
            this.tabPricing.Controls.Add(this.butPayTerms);
            this.tabPricing.Controls.Add(this.chkHasCreditLimit);
            this.tabPricing.Controls.Add(this.label20);
            this.tabPricing.Controls.Add(this.cbbInvoiceMethod);
            resources.ApplyResources(this.tabPricing, "tabPricing");
            this.tabPricing.Name = "tabPricing";
            this.tabPricing.UseVisualStyleBackColor = true;
            // 
            // chkAllowTwoStepCompanyDiscounts
            // 
            resources.ApplyResources(this.chkAllowTwoStepCompanyDiscounts, "chkAllowTwoStepCompanyDiscounts");
            this.chkAllowTwoStepCompanyDiscounts.Name = "chkAllowTwoStepCompanyDiscounts";
            this.chkAllowTwoStepCompanyDiscounts.UseVisualStyleBackColor = true;
            // 
            // chkAutoSendInvoice
            // 
            resources.ApplyResources(this.chkAutoSendInvoice, "chkAutoSendInvoice");
            this.chkAutoSendInvoice.Name = "chkAutoSendInvoice";
            this.ttTooltip.SetToolTip(this.chkAutoSendInvoice, resources.GetString("chkAutoSendInvoice.ToolTip"));
            this.chkAutoSendInvoice.UseVisualStyleBackColor = true;
            // 
            // chkAutoInvoice
            // 
            resources.ApplyResources(this.chkAutoInvoice, "chkAutoInvoice");
            this.chkAutoInvoice.Name = "chkAutoInvoice";
            this.ttTooltip.SetToolTip(this.chkAutoInvoice, resources.GetString("chkAutoInvoice.ToolTip"));
            this.chkAutoInvoice.UseVisualStyleBackColor = true;
            // 
            // btnChooseInvoiceEDIPath
            // 
            resources.ApplyResources(this.btnChooseInvoiceEDIPath, "btnChooseInvoiceEDIPath");
            this.btnChooseInvoiceEDIPath.Name = "btnChooseInvoiceEDIPath";
            this.btnChooseInvoiceEDIPath.UseVisualStyleBackColor = true;
            this.btnChooseInvoiceEDIPath.Click += new System.EventHandler(this.btnChooseInvoiceEDIPath_Click);
            // 
            // lblInvoiceEDIPath
            // 
            resources.ApplyResources(this.lblInvoiceEDIPath, "lblInvoiceEDIPath");
            this.lblInvoiceEDIPath.Name = "lblInvoiceEDIPath";
            // 
            // txtInvoiceEDIPath
            // 
            resources.ApplyResources(this.txtInvoiceEDIPath, "txtInvoiceEDIPath");
            this.txtInvoiceEDIPath.Name = "txtInvoiceEDIPath";
            // 
            // txtInvoiceEDIClass
            // 
            resources.ApplyResources(this.txtInvoiceEDIClass, "txtInvoiceEDIClass");
            this.txtInvoiceEDIClass.Name = "txtInvoiceEDIClass";
            // 
            // txtInvoiceEDIAssembly
            // 
            resources.ApplyResources(this.txtInvoiceEDIAssembly, "txtInvoiceEDIAssembly");
            this.txtInvoiceEDIAssembly.Name = "txtInvoiceEDIAssembly";
            // 
            // textQuoteClientMarkupSC
            // 
            resources.ApplyResources(this.textQuoteClientMarkupSC, "textQuoteClientMarkupSC");
            this.textQuoteClientMarkupSC.Name = "textQuoteClientMarkupSC";
            // 
            // textCreditLimit
            // 
            resources.ApplyResources(this.textCreditLimit, "textCreditLimit");
            this.textCreditLimit.Name = "textCreditLimit";
            // 
            // lblInvoiceEDIClass
            // 
            resources.ApplyResources(this.lblInvoiceEDIClass, "lblInvoiceEDIClass");
            this.lblInvoiceEDIClass.Name = "lblInvoiceEDIClass";
            // 
            // lblInvoiceEDIAssembly
            // 
            resources.ApplyResources(this.lblInvoiceEDIAssembly, "lblInvoiceEDIAssembly");
            this.lblInvoiceEDIAssembly.Name = "lblInvoiceEDIAssembly";
            // 
            // butPriceBooks
            // 
            resources.ApplyResources(this.butPriceBooks, "butPriceBooks");
            this.butPriceBooks.Name = "butPriceBooks";
            this.butPriceBooks.Click += new System.EventHandler(this.butPriceBooks_Click);
            // 
            // lblQuoteClientMarkupSC
            // 
            resources.ApplyResources(this.lblQuoteClientMarkupSC, "lblQuoteClientMarkupSC");
            this.lblQuoteClientMarkupSC.Name = "lblQuoteClientMarkupSC";
            // 
            // chkUseCustomerListPriceCodes
            // 
            resources.ApplyResources(this.chkUseCustomerListPriceCodes, "chkUseCustomerListPriceCodes");
            this.chkUseCustomerListPriceCodes.Name = "chkUseCustomerListPriceCodes";
            // 
            // butCreditCard
            // 
            resources.ApplyResources(this.butCreditCard, "butCreditCard");
            this.butCreditCard.Name = "butCreditCard";
            this.butCreditCard.Click += new System.EventHandler(this.butCreditCard_Click);
            // 
            // gbClientTaxes
            // 
            this.gbClientTaxes.Controls.Add(this.comboTaxCode);
            this.gbClientTaxes.Controls.Add(this.label24);
            this.gbClientTaxes.Controls.Add(this.lblTax1);
            this.gbClientTaxes.Controls.Add(this.textTax1);
            this.gbClientTaxes.Controls.Add(this.lblTax2);
            this.gbClientTaxes.Controls.Add(this.textTax2);
            resources.ApplyResources(this.gbClientTaxes, "gbClientTaxes");
            this.gbClientTaxes.Name = "gbClientTaxes";
            this.gbClientTaxes.TabStop = false;
            // 
            // comboTaxCode
            // 
            this.comboTaxCode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources(this.comboTaxCode, "comboTaxCode");
            this.comboTaxCode.Name = "comboTaxCode";
            this.comboTaxCode.SelectedIndexChanged += new System.EventHandler(this.comboTaxCode_SelectedIndexChanged);
            // 
            // label24
            // 
            resources.ApplyResources(this.label24, "label24");
            this.label24.Name = "label24";
            // 
            // lblTax1
            // 
            resources.ApplyResources(this.lblTax1, "lblTax1");
            this.lblTax1.Name = "lblTax1";
            // 
            // textTax1
            // 
            resources.ApplyResources(this.textTax1, "textTax1");
            this.textTax1.Name = "textTax1";
            // 
            // lblTax2
            // 
            resources.ApplyResources(this.lblTax2, "lblTax2");
            this.lblTax2.Name = "lblTax2";
            // 
            // textTax2
            // 
            resources.ApplyResources(this.textTax2, "textTax2");
            this.textTax2.Name = "textTax2";
            // 
            // gbxDiscounts
            // 
            this.gbxDiscounts.Controls.Add(this.listDiscounts);
            this.gbxDiscounts.Controls.Add(this.butDeleteDiscount);
            this.gbxDiscounts.Controls.Add(this.butEditDiscount);
            this.gbxDiscounts.Controls.Add(this.butAddDiscount);
            resources.ApplyResources(this.gbxDiscounts, "gbxDiscounts");
            this.gbxDiscounts.Name = "gbxDiscounts";
            this.gbxDiscounts.TabStop = false;
            // 
            // listDiscounts
            // 
            this.listDiscounts.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeader4,
            this.columnHeader5,
            this.columnHeader6});
            this.listDiscounts.FullRowSelect = true;
            this.listDiscounts.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable;
            this.listDiscounts.HideSelection = false;
            resources.ApplyResources(this.listDiscounts, "listDiscounts");
            this.listDiscounts.MultiSelect = false;
            this.listDiscounts.Name = "listDiscounts";
            this.listDiscounts.Sorting = System.Windows.Forms.SortOrder.Ascending;
            this.listDiscounts.UseCompatibleStateImageBehavior = false;
            this.listDiscounts.View = System.Windows.Forms.View.Details;
            // 
            // columnHeader4
            // 
            resources.ApplyResources(this.columnHeader4, "columnHeader4");
            // 
            // columnHeader5
            // 
            resources.ApplyResources(this.columnHeader5, "columnHeader5");
            // 
            // columnHeader6
            // 
            resources.ApplyResources(this.columnHeader6, "columnHeader6");
            // 
            // butDeleteDiscount
            // 
            resources.ApplyResources(this.butDeleteDiscount, "butDeleteDiscount");
            this.butDeleteDiscount.Name = "butDeleteDiscount";
            this.butDeleteDiscount.Click += new System.EventHandler(this.butDeleteDiscount_Click);
            // 
            // butEditDiscount
            // 
            resources.ApplyResources(this.butEditDiscount, "butEditDiscount");
            this.butEditDiscount.Name = "butEditDiscount";
            this.butEditDiscount.Click += new System.EventHandler(this.butEditDiscount_Click);
            // 
            // butAddDiscount
            // 
            resources.ApplyResources(this.butAddDiscount, "butAddDiscount");
            this.butAddDiscount.Name = "butAddDiscount";
            this.butAddDiscount.Click += new System.EventHandler(this.butAddDiscount_Click);
            // 
            // gbMarkupType
            // 
            this.gbMarkupType.Controls.Add(this.lblMaxMarkupAmt);
            this.gbMarkupType.Controls.Add(this.radioDiscount);
            this.gbMarkupType.Controls.Add(this.lblMinMarkupPct);
            this.gbMarkupType.Controls.Add(this.lblMaxMarkupPct);
            this.gbMarkupType.Controls.Add(this.radioMarkup);
            this.gbMarkupType.Controls.Add(this.lblMinMarkupAmt);
            this.gbMarkupType.Controls.Add(this.textMaxMarkupAmt);
            this.gbMarkupType.Controls.Add(this.textMinMarkupPct);
            this.gbMarkupType.Controls.Add(this.textMinMarkupAmt);
            this.gbMarkupType.Controls.Add(this.textMaxMarkupPct);
            resources.ApplyResources(this.gbMarkupType, "gbMarkupType");
            this.gbMarkupType.Name = "gbMarkupType";
            this.gbMarkupType.TabStop = false;
            // 
            // lblMaxMarkupAmt
            // 
            resources.ApplyResources(this.lblMaxMarkupAmt, "lblMaxMarkupAmt");
            this.lblMaxMarkupAmt.Name = "lblMaxMarkupAmt";
            // 
            // radioDiscount
            // 
            resources.ApplyResources(this.radioDiscount, "radioDiscount");
            this.radioDiscount.Name = "radioDiscount";
            this.radioDiscount.TabStop = true;
            this.radioDiscount.CheckedChanged += new System.EventHandler(this.radioDiscount_CheckedChanged);
            // 
            // lblMinMarkupPct
            // 
            resources.ApplyResources(this.lblMinMarkupPct, "lblMinMarkupPct");
            this.lblMinMarkupPct.Name = "lblMinMarkupPct";
            // 
            // lblMaxMarkupPct
            // 
            resources.ApplyResources(this.lblMaxMarkupPct, "lblMaxMarkupPct");
            this.lblMaxMarkupPct.Name = "lblMaxMarkupPct";
            // 
            // radioMarkup
            // 
            resources.ApplyResources(this.radioMarkup, "radioMarkup");
            this.radioMarkup.Name = "radioMarkup";
            this.radioMarkup.TabStop = true;
            this.radioMarkup.CheckedChanged += new System.EventHandler(this.radioMarkup_CheckedChanged);
            // 
            // lblMinMarkupAmt
            // 
            resources.ApplyResources(this.lblMinMarkupAmt, "lblMinMarkupAmt");
            this.lblMinMarkupAmt.Name = "lblMinMarkupAmt";
            // 
            // textMaxMarkupAmt
            // 
            resources.ApplyResources(this.textMaxMarkupAmt, "textMaxMarkupAmt");
            this.textMaxMarkupAmt.Name = "textMaxMarkupAmt";
            this.textMaxMarkupAmt.Leave += new System.EventHandler(this.textMarginFields_Leave);
            // 
            // textMinMarkupPct
            // 
            resources.ApplyResources(this.textMinMarkupPct, "textMinMarkupPct");
            this.textMinMarkupPct.Name = "textMinMarkupPct";
            this.textMinMarkupPct.Leave += new System.EventHandler(this.textMarginFields_Leave);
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
            // comboCreditHold
            // 
            this.comboCreditHold.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources(this.comboCreditHold, "comboCreditHold");
            this.comboCreditHold.Name = "comboCreditHold";
            // 
            // lblInvoiceMethod
            // 
            resources.ApplyResources(this.lblInvoiceMethod, "lblInvoiceMethod");
            this.lblInvoiceMethod.Name = "lblInvoiceMethod";
            // 
            // comboPrepay
            // 
            this.comboPrepay.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources(this.comboPrepay, "comboPrepay");
            this.comboPrepay.Name = "comboPrepay";
            // 
            // label23
            // 
            resources.ApplyResources(this.label23, "label23");
            this.label23.Name = "label23";
            // 
            // lblCreditLimit
            // 
            resources.ApplyResources(this.lblCreditLimit, "lblCreditLimit");
            this.lblCreditLimit.Name = "lblCreditLimit";
            // 
            // butPayTerms
            // 
            resources.ApplyResources(this.butPayTerms, "butPayTerms");
            this.butPayTerms.Name = "butPayTerms";
            this.butPayTerms.Click += new System.EventHandler(this.butPayTerms_Click);
            // 
            // chkHasCreditLimit
            // 
            resources.ApplyResources(this.chkHasCreditLimit, "chkHasCreditLimit");
            this.chkHasCreditLimit.Name = "chkHasCreditLimit";
            this.chkHasCreditLimit.UseVisualStyleBackColor = true;
            this.chkHasCreditLimit.CheckedChanged += new System.EventHandler(this.chkHasCreditLimit_CheckedChanged);
            // 
            // label20
            // 
            resources.ApplyResources(this.label20, "label20");
            this.label20.Name = "label20";
            // 
            // cbbInvoiceMethod
            // 
            this.cbbInvoiceMethod.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources(this.cbbInvoiceMethod, "cbbInvoiceMethod");
            this.cbbInvoiceMethod.Name = "cbbInvoiceMethod";
            this.cbbInvoiceMethod.SelectedIndexChanged += new System.EventHandler(this.cbbInvoiceMethod_SelectedIndexChanged);
            // 
            // tabAddresses
            // 
            this.tabAddresses.BackColor = System.Drawing.Color.Transparent;
            this.tabAddresses.Controls.Add(this.textBillingMobilePhone);
            this.tabAddresses.Controls.Add(this.lblBillMobilePhone);
            this.tabAddresses.Controls.Add(this.txtEmail);
            this.tabAddresses.Controls.Add(this.textBillingCountry);
            this.tabAddresses.Controls.Add(this.textBillingName);
            this.tabAddresses.Controls.Add(this.textBillingAddress1);
            this.tabAddresses.Controls.Add(this.textBillingAddress2);
            this.tabAddresses.Controls.Add(this.textBillingAddress3);
            this.tabAddresses.Controls.Add(this.textBillingCity);
            this.tabAddresses.Controls.Add(this.textBillingState);
            this.tabAddresses.Controls.Add(this.textBillingZip);
            this.tabAddresses.Controls.Add(this.textBillingPhone);
            this.tabAddresses.Controls.Add(this.textBillCounty);
            this.tabAddresses.Controls.Add(this.textBillingFax);
            this.tabAddresses.Controls.Add(this.textBillingTo);
            this.tabAddresses.Controls.Add(this.groupCompany);
            this.tabAddresses.Controls.Add(this.btnCopyAddress);
            this.tabAddresses.Controls.Add(this.gbxContacts);
            this.tabAddresses.Controls.Add(this.gbxShipping);
            this.tabAddresses.Controls.Add(this.lblBillAddr1);
            this.tabAddresses.Controls.Add(this.lblBillName);
            this.tabAddresses.Controls.Add(this.lblBillAddr2);
            this.tabAddresses.Controls.Add(this.lblBillEmail);
            this.tabAddresses.Controls.Add(this.lblBillAddr3);
            this.tabAddresses.Controls.Add(this.lblBillCity);
            this.tabAddresses.Controls.Add(this.lblBillState);
            this.tabAddresses.Controls.Add(this.lblBillCountry);
            this.tabAddresses.Controls.Add(this.lblBillZip);
            this.tabAddresses.Controls.Add(this.lblBillPhone);
            this.tabAddresses.Controls.Add(this.lblBillFax);
            this.tabAddresses.Controls.Add(this.lblBillTo);
            this.tabAddresses.Controls.Add(this.lblBillCounty);
            resources.ApplyResources(this.tabAddresses, "tabAddresses");
            this.tabAddresses.Name = "tabAddresses";
            this.tabAddresses.UseVisualStyleBackColor = true;
            // 
            // textBillingMobilePhone
            // 
            resources.ApplyResources(this.textBillingMobilePhone, "textBillingMobilePhone");
            this.textBillingMobilePhone.Name = "textBillingMobilePhone";
            // 
            // lblBillMobilePhone
            // 
            resources.ApplyResources(this.lblBillMobilePhone, "lblBillMobilePhone");
            this.lblBillMobilePhone.Name = "lblBillMobilePhone";
            // 
            // txtEmail
            // 
            resources.ApplyResources(this.txtEmail, "txtEmail");
            this.txtEmail.Name = "txtEmail";
            // 
            // textBillingCountry
            // 
            resources.ApplyResources(this.textBillingCountry, "textBillingCountry");
            this.textBillingCountry.Name = "textBillingCountry";
            // 
            // textBillingName
            // 
            resources.ApplyResources(this.textBillingName, "textBillingName");
            this.textBillingName.Name = "textBillingName";
            // 
            // textBillingAddress1
            // 
            resources.ApplyResources(this.textBillingAddress1, "textBillingAddress1");
            this.textBillingAddress1.Name = "textBillingAddress1";
            // 
            // textBillingAddress2
            // 
            resources.ApplyResources(this.textBillingAddress2, "textBillingAddress2");
            this.textBillingAddress2.Name = "textBillingAddress2";
            // 
            // textBillingAddress3
            // 
            resources.ApplyResources(this.textBillingAddress3, "textBillingAddress3");
            this.textBillingAddress3.Name = "textBillingAddress3";
            // 
            // textBillingCity
            // 
            resources.ApplyResources(this.textBillingCity, "textBillingCity");
            this.textBillingCity.Name = "textBillingCity";
            // 
            // textBillingState
            // 
            resources.ApplyResources(this.textBillingState, "textBillingState");
            this.textBillingState.Name = "textBillingState";
            // 
            // textBillingZip
            // 
            resources.ApplyResources(this.textBillingZip, "textBillingZip");
            this.textBillingZip.Name = "textBillingZip";
            // 
            // textBillingPhone
            // 
            resources.ApplyResources(this.textBillingPhone, "textBillingPhone");
            this.textBillingPhone.Name = "textBillingPhone";
            // 
            // textBillCounty
            // 
            resources.ApplyResources(this.textBillCounty, "textBillCounty");
            this.textBillCounty.Name = "textBillCounty";
            // 
            // textBillingFax
            // 
            resources.ApplyResources(this.textBillingFax, "textBillingFax");
            this.textBillingFax.Name = "textBillingFax";
            // 
            // textBillingTo
            // 
            resources.ApplyResources(this.textBillingTo, "textBillingTo");
            this.textBillingTo.Name = "textBillingTo";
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
            this.listCompanies.DoubleClick += new System.EventHandler(this.listCompanies_DoubleClick);
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.butDelCompany);
            this.panel1.Controls.Add(this.butEditCompanies);
            this.panel1.Controls.Add(this.butAddCompany);
            resources.ApplyResources(this.panel1, "panel1");
            this.panel1.Name = "panel1";
            // 
            // butDelCompany
            // 
            resources.ApplyResources(this.butDelCompany, "butDelCompany");
            this.butDelCompany.Name = "butDelCompany";
            this.butDelCompany.Click += new System.EventHandler(this.butDelCompany_Click);
            // 
            // butEditCompanies
            // 
            resources.ApplyResources(this.butEditCompanies, "butEditCompanies");
            this.butEditCompanies.Name = "butEditCompanies";
            this.butEditCompanies.Click += new System.EventHandler(this.butEditCompanies_Click);
            // 
            // butAddCompany
            // 
            resources.ApplyResources(this.butAddCompany, "butAddCompany");
            this.butAddCompany.Name = "butAddCompany";
            this.butAddCompany.Click += new System.EventHandler(this.butAddCompany_Click);
            // 
            // btnCopyAddress
            // 
            resources.ApplyResources(this.btnCopyAddress, "btnCopyAddress");
            this.btnCopyAddress.Name = "btnCopyAddress";
            this.btnCopyAddress.UseVisualStyleBackColor = true;
            this.btnCopyAddress.Click += new System.EventHandler(this.btnCopyAddress_Click);
            // 
            // gbxContacts
            // 
            this.gbxContacts.Controls.Add(this.btnDeleteContact);
            this.gbxContacts.Controls.Add(this.listViewContacts);
            this.gbxContacts.Controls.Add(this.btnEditContact);
            this.gbxContacts.Controls.Add(this.btnAddContact);
            resources.ApplyResources(this.gbxContacts, "gbxContacts");
            this.gbxContacts.Name = "gbxContacts";
            this.gbxContacts.TabStop = false;
            // 
            // btnDeleteContact
            // 
            resources.ApplyResources(this.btnDeleteContact, "btnDeleteContact");
            this.btnDeleteContact.Name = "btnDeleteContact";
            this.btnDeleteContact.Click += new System.EventHandler(this.btnDeleteContact_Click);
            // 
            // listViewContacts
            // 
            this.listViewContacts.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.colHeadContactName,
            this.colHeadContactRole,
            this.colSendOrderAck});
            this.listViewContacts.FullRowSelect = true;
            this.listViewContacts.HideSelection = false;
            resources.ApplyResources(this.listViewContacts, "listViewContacts");
            this.listViewContacts.MultiSelect = false;
            this.listViewContacts.Name = "listViewContacts";
            this.listViewContacts.UseCompatibleStateImageBehavior = false;
            this.listViewContacts.View = System.Windows.Forms.View.Details;
            this.listViewContacts.DoubleClick += new System.EventHandler(this.btnEditContact_Click);
            // 
            // colHeadContactName
            // 
            resources.ApplyResources(this.colHeadContactName, "colHeadContactName");
            // 
            // colHeadContactRole
            // 
            resources.ApplyResources(this.colHeadContactRole, "colHeadContactRole");
            // 
            // colSendOrderAck
            // 
            resources.ApplyResources(this.colSendOrderAck, "colSendOrderAck");
            // 
            // btnEditContact
            // 
            resources.ApplyResources(this.btnEditContact, "btnEditContact");
            this.btnEditContact.Name = "btnEditContact";
            this.btnEditContact.Click += new System.EventHandler(this.btnEditContact_Click);
            // 
            // btnAddContact
            // 
            resources.ApplyResources(this.btnAddContact, "btnAddContact");
            this.btnAddContact.Name = "btnAddContact";
            this.btnAddContact.Click += new System.EventHandler(this.btnAddContact_Click);
            // 
            // gbxShipping
            // 
            this.gbxShipping.Controls.Add(this.listViewShipping);
            this.gbxShipping.Controls.Add(this.butDefault);
            this.gbxShipping.Controls.Add(this.butDelete);
            this.gbxShipping.Controls.Add(this.butEdit);
            this.gbxShipping.Controls.Add(this.butAdd);
            resources.ApplyResources(this.gbxShipping, "gbxShipping");
            this.gbxShipping.Name = "gbxShipping";
            this.gbxShipping.TabStop = false;
            // 
            // listViewShipping
            // 
            this.listViewShipping.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeader7,
            this.columnHeader8});
            this.listViewShipping.FullRowSelect = true;
            this.listViewShipping.HideSelection = false;
            resources.ApplyResources(this.listViewShipping, "listViewShipping");
            this.listViewShipping.MultiSelect = false;
            this.listViewShipping.Name = "listViewShipping";
            this.listViewShipping.UseCompatibleStateImageBehavior = false;
            this.listViewShipping.View = System.Windows.Forms.View.Details;
            this.listViewShipping.DoubleClick += new System.EventHandler(this.listViewShipping_DoubleClick);
            // 
            // columnHeader7
            // 
            resources.ApplyResources(this.columnHeader7, "columnHeader7");
            // 
            // columnHeader8
            // 
            resources.ApplyResources(this.columnHeader8, "columnHeader8");
            // 
            // butDefault
            // 
            resources.ApplyResources(this.butDefault, "butDefault");
            this.butDefault.Name = "butDefault";
            this.butDefault.Click += new System.EventHandler(this.butDefault_Click);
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
            // butAdd
            // 
            resources.ApplyResources(this.butAdd, "butAdd");
            this.butAdd.Name = "butAdd";
            this.butAdd.Click += new System.EventHandler(this.butAdd_Click);
            // 
            // lblBillAddr1
            // 
            this.lblBillAddr1.AutoEllipsis = true;
            resources.ApplyResources(this.lblBillAddr1, "lblBillAddr1");
            this.lblBillAddr1.Name = "lblBillAddr1";
            // 
            // lblBillName
            // 
            this.lblBillName.AutoEllipsis = true;
            resources.ApplyResources(this.lblBillName, "lblBillName");
            this.lblBillName.Name = "lblBillName";
            // 
            // lblBillAddr2
            // 
            this.lblBillAddr2.AutoEllipsis = true;
            resources.ApplyResources(this.lblBillAddr2, "lblBillAddr2");
            this.lblBillAddr2.Name = "lblBillAddr2";
            // 
            // lblBillEmail
            // 
            this.lblBillEmail.AutoEllipsis = true;
            resources.ApplyResources(this.lblBillEmail, "lblBillEmail");
            this.lblBillEmail.Name = "lblBillEmail";
            // 
            // lblBillAddr3
            // 
            this.lblBillAddr3.AutoEllipsis = true;
            resources.ApplyResources(this.lblBillAddr3, "lblBillAddr3");
            this.lblBillAddr3.Name = "lblBillAddr3";
            // 
            // lblBillCity
            // 
            this.lblBillCity.AutoEllipsis = true;
            resources.ApplyResources(this.lblBillCity, "lblBillCity");
            this.lblBillCity.Name = "lblBillCity";
            // 
            // lblBillState
            // 
            this.lblBillState.AutoEllipsis = true;
            resources.ApplyResources(this.lblBillState, "lblBillState");
            this.lblBillState.Name = "lblBillState";
            // 
            // lblBillCountry
            // 
            this.lblBillCountry.AutoEllipsis = true;
            resources.ApplyResources(this.lblBillCountry, "lblBillCountry");
            this.lblBillCountry.Name = "lblBillCountry";
            // 
            // lblBillZip
            // 
            this.lblBillZip.AutoEllipsis = true;
            resources.ApplyResources(this.lblBillZip, "lblBillZip");
            this.lblBillZip.Name = "lblBillZip";
            // 
            // lblBillPhone
            // 
            this.lblBillPhone.AutoEllipsis = true;
            resources.ApplyResources(this.lblBillPhone, "lblBillPhone");
            this.lblBillPhone.Name = "lblBillPhone";
            // 
            // lblBillFax
            // 
            this.lblBillFax.AutoEllipsis = true;
            resources.ApplyResources(this.lblBillFax, "lblBillFax");
            this.lblBillFax.Name = "lblBillFax";
            // 
            // lblBillTo
            // 
            this.lblBillTo.AutoEllipsis = true;
            resources.ApplyResources(this.lblBillTo, "lblBillTo");
            this.lblBillTo.Name = "lblBillTo";
            // 
            // lblBillCounty
            // 
            this.lblBillCounty.AutoEllipsis = true;
            resources.ApplyResources(this.lblBillCounty, "lblBillCounty");
            this.lblBillCounty.Name = "lblBillCounty";
            // 
            // tabGeneral
            // 
            this.tabGeneral.BackColor = System.Drawing.Color.Transparent;
            this.tabGeneral.Controls.Add(this.butTreeTagNameValues);
            this.tabGeneral.Controls.Add(this.butConfiguratorNameValues);
            this.tabGeneral.Controls.Add(this.lblOrderIntegrationCaption);
            this.tabGeneral.Controls.Add(this.txtOrderIntegrationCaption);
            this.tabGeneral.Controls.Add(this.txtOrderIntegrationClass);
            this.tabGeneral.Controls.Add(this.txtOrderIntegrationAssembly);
            this.tabGeneral.Controls.Add(this.lblOrderIntegrationClass);
            this.tabGeneral.Controls.Add(this.lblOrderIntegrationAssembly);
            this.tabGeneral.Controls.Add(this.btnOrderAckEDIPath);
            this.tabGeneral.Controls.Add(this.lblOrderAckEDIPath);
            this.tabGeneral.Controls.Add(this.txtOrderAckEDIPath);
            this.tabGeneral.Controls.Add(this.txtOrderAckEDIClass);
            this.tabGeneral.Controls.Add(this.txtOrderAckEDIAssembly);
            this.tabGeneral.Controls.Add(this.textClientName);
            this.tabGeneral.Controls.Add(this.textIntegrationID);
            this.tabGeneral.Controls.Add(this.textHoldDuration);
            this.tabGeneral.Controls.Add(this.textProductionPriority);
            this.tabGeneral.Controls.Add(this.lblOrderAckEDIClass);
            this.tabGeneral.Controls.Add(this.lblOrderAckEDIAssembly);
            this.tabGeneral.Controls.Add(this.cboDefaultSalesRep);
            this.tabGeneral.Controls.Add(this.lblDefaultSalesRep);
            this.tabGeneral.Controls.Add(this.chkNeedsAttention);
            this.tabGeneral.Controls.Add(this.chkUsedForTesting);
            this.tabGeneral.Controls.Add(this.ctlWarrantyAssociation);
            this.tabGeneral.Controls.Add(this.cboSalesTerritory);
            this.tabGeneral.Controls.Add(this.lblSalesTerritory);
            this.tabGeneral.Controls.Add(this.ctlBrandAssociations);
            this.tabGeneral.Controls.Add(this.pnlOptionallyVisibleFields);
            this.tabGeneral.Controls.Add(this.butReports);
            this.tabGeneral.Controls.Add(this.label11);
            this.tabGeneral.Controls.Add(this.chkShipToFax);
            this.tabGeneral.Controls.Add(this.comboOrderAck);
            this.tabGeneral.Controls.Add(this.label13);
            this.tabGeneral.Controls.Add(this.lblClientName);
            this.tabGeneral.Controls.Add(this.comboStatus);
            this.tabGeneral.Controls.Add(this.label12);
            this.tabGeneral.Controls.Add(this.butComment);
            this.tabGeneral.Controls.Add(this.butTerms);
            this.tabGeneral.Controls.Add(this.butNotes);
            this.tabGeneral.Controls.Add(this.labelAutoOrderHoldTimeUnit);
            this.tabGeneral.Controls.Add(this.labelHoldDuration);
            this.tabGeneral.Controls.Add(this.butSalesPeople);
            this.tabGeneral.Controls.Add(this.label19);
            this.tabGeneral.Controls.Add(this.comboAutoOrderHold);
            this.tabGeneral.Controls.Add(this.label22);
            resources.ApplyResources(this.tabGeneral, "tabGeneral");
            this.tabGeneral.Name = "tabGeneral";
            this.tabGeneral.UseVisualStyleBackColor = true;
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
            // lblOrderIntegrationCaption
            // 
            resources.ApplyResources(this.lblOrderIntegrationCaption, "lblOrderIntegrationCaption");
            this.lblOrderIntegrationCaption.Name = "lblOrderIntegrationCaption";
            // 
            // txtOrderIntegrationCaption
            // 
            resources.ApplyResources(this.txtOrderIntegrationCaption, "txtOrderIntegrationCaption");
            this.txtOrderIntegrationCaption.Name = "txtOrderIntegrationCaption";
            // 
            // txtOrderIntegrationClass
            // 
            this.txtOrderIntegrationClass.AcceptsReturn = true;
            resources.ApplyResources(this.txtOrderIntegrationClass, "txtOrderIntegrationClass");
            this.txtOrderIntegrationClass.Name = "txtOrderIntegrationClass";
            // 
            // txtOrderIntegrationAssembly
            // 
            this.txtOrderIntegrationAssembly.AcceptsReturn = true;
            resources.ApplyResources(this.txtOrderIntegrationAssembly, "txtOrderIntegrationAssembly");
            this.txtOrderIntegrationAssembly.Name = "txtOrderIntegrationAssembly";
            // 
            // lblOrderIntegrationClass
            // 
            resources.ApplyResources(this.lblOrderIntegrationClass, "lblOrderIntegrationClass");
            this.lblOrderIntegrationClass.Name = "lblOrderIntegrationClass";
            // 
            // lblOrderIntegrationAssembly
            // 
            resources.ApplyResources(this.lblOrderIntegrationAssembly, "lblOrderIntegrationAssembly");
            this.lblOrderIntegrationAssembly.Name = "lblOrderIntegrationAssembly";
            // 
            // btnOrderAckEDIPath
            // 
            resources.ApplyResources(this.btnOrderAckEDIPath, "btnOrderAckEDIPath");
            this.btnOrderAckEDIPath.Name = "btnOrderAckEDIPath";
            this.btnOrderAckEDIPath.UseVisualStyleBackColor = true;
            this.btnOrderAckEDIPath.Click += new System.EventHandler(this.btnOrderAckEDIPath_Click);
            // 
            // lblOrderAckEDIPath
            // 
            resources.ApplyResources(this.lblOrderAckEDIPath, "lblOrderAckEDIPath");
            this.lblOrderAckEDIPath.Name = "lblOrderAckEDIPath";
            // 
            // txtOrderAckEDIPath
            // 
            resources.ApplyResources(this.txtOrderAckEDIPath, "txtOrderAckEDIPath");
            this.txtOrderAckEDIPath.Name = "txtOrderAckEDIPath";
            // 
            // txtOrderAckEDIClass
            // 
            this.txtOrderAckEDIClass.AcceptsReturn = true;
            resources.ApplyResources(this.txtOrderAckEDIClass, "txtOrderAckEDIClass");
            this.txtOrderAckEDIClass.Name = "txtOrderAckEDIClass";
            // 
            // txtOrderAckEDIAssembly
            // 
            this.txtOrderAckEDIAssembly.AcceptsReturn = true;
            resources.ApplyResources(this.txtOrderAckEDIAssembly, "txtOrderAckEDIAssembly");
            this.txtOrderAckEDIAssembly.Name = "txtOrderAckEDIAssembly";
            // 
            // textClientName
            // 
            resources.ApplyResources(this.textClientName, "textClientName");
            this.textClientName.Name = "textClientName";
            // 
            // textIntegrationID
            // 
            resources.ApplyResources(this.textIntegrationID, "textIntegrationID");
            this.textIntegrationID.Name = "textIntegrationID";
            // 
            // textHoldDuration
            // 
            resources.ApplyResources(this.textHoldDuration, "textHoldDuration");
            this.textHoldDuration.Name = "textHoldDuration";
            // 
            // textProductionPriority
            // 
            resources.ApplyResources(this.textProductionPriority, "textProductionPriority");
            this.textProductionPriority.Name = "textProductionPriority";
            // 
            // lblOrderAckEDIClass
            // 
            resources.ApplyResources(this.lblOrderAckEDIClass, "lblOrderAckEDIClass");
            this.lblOrderAckEDIClass.Name = "lblOrderAckEDIClass";
            // 
            // lblOrderAckEDIAssembly
            // 
            resources.ApplyResources(this.lblOrderAckEDIAssembly, "lblOrderAckEDIAssembly");
            this.lblOrderAckEDIAssembly.Name = "lblOrderAckEDIAssembly";
            // 
            // cboDefaultSalesRep
            // 
            this.cboDefaultSalesRep.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboDefaultSalesRep.FormattingEnabled = true;
            resources.ApplyResources(this.cboDefaultSalesRep, "cboDefaultSalesRep");
            this.cboDefaultSalesRep.Name = "cboDefaultSalesRep";
            this.cboDefaultSalesRep.SelectedIndexChanged += new System.EventHandler(this.cboDefaultSalesRep_SelectedIndexChange);
            // 
            // lblDefaultSalesRep
            // 
            resources.ApplyResources(this.lblDefaultSalesRep, "lblDefaultSalesRep");
            this.lblDefaultSalesRep.Name = "lblDefaultSalesRep";
            // 
            // chkNeedsAttention
            // 
            resources.ApplyResources(this.chkNeedsAttention, "chkNeedsAttention");
            this.chkNeedsAttention.Name = "chkNeedsAttention";
            // 
            // chkUsedForTesting
            // 
            resources.ApplyResources(this.chkUsedForTesting, "chkUsedForTesting");
            this.chkUsedForTesting.Name = "chkUsedForTesting";
            // 
            // ctlWarrantyAssociation
            // 
            resources.ApplyResources(this.ctlWarrantyAssociation, "ctlWarrantyAssociation");
            this.ctlWarrantyAssociation.Name = "ctlWarrantyAssociation";
            // 
            // cboSalesTerritory
            // 
            this.cboSalesTerritory.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboSalesTerritory.FormattingEnabled = true;
            resources.ApplyResources(this.cboSalesTerritory, "cboSalesTerritory");
            this.cboSalesTerritory.Name = "cboSalesTerritory";
            // 
            // lblSalesTerritory
            // 
            resources.ApplyResources(this.lblSalesTerritory, "lblSalesTerritory");
            this.lblSalesTerritory.Name = "lblSalesTerritory";
            // 
            // ctlBrandAssociations
            // 
            resources.ApplyResources(this.ctlBrandAssociations, "ctlBrandAssociations");
            this.ctlBrandAssociations.Name = "ctlBrandAssociations";
            // 
            // pnlOptionallyVisibleFields
            // 
            this.pnlOptionallyVisibleFields.Controls.Add(this.pnlClientType);
            this.pnlOptionallyVisibleFields.Controls.Add(this.pnlQuoteVerificationRequired);
            resources.ApplyResources(this.pnlOptionallyVisibleFields, "pnlOptionallyVisibleFields");
            this.pnlOptionallyVisibleFields.Name = "pnlOptionallyVisibleFields";
            // 
            // pnlClientType
            // 
            this.pnlClientType.Controls.Add(this.comboClientType);
            this.pnlClientType.Controls.Add(this.lblClientType);
            resources.ApplyResources(this.pnlClientType, "pnlClientType");
            this.pnlClientType.Name = "pnlClientType";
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
            // pnlQuoteVerificationRequired
            // 
            this.pnlQuoteVerificationRequired.Controls.Add(this.cmbReqQuoteVerification);
            this.pnlQuoteVerificationRequired.Controls.Add(this.lblReqQuoteVerification);
            resources.ApplyResources(this.pnlQuoteVerificationRequired, "pnlQuoteVerificationRequired");
            this.pnlQuoteVerificationRequired.Name = "pnlQuoteVerificationRequired";
            // 
            // cmbReqQuoteVerification
            // 
            this.cmbReqQuoteVerification.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbReqQuoteVerification.FormattingEnabled = true;
            this.cmbReqQuoteVerification.Items.AddRange(new object[] {
            resources.GetString("cmbReqQuoteVerification.Items"),
            resources.GetString("cmbReqQuoteVerification.Items1")});
            resources.ApplyResources(this.cmbReqQuoteVerification, "cmbReqQuoteVerification");
            this.cmbReqQuoteVerification.Name = "cmbReqQuoteVerification";
            // 
            // lblReqQuoteVerification
            // 
            resources.ApplyResources(this.lblReqQuoteVerification, "lblReqQuoteVerification");
            this.lblReqQuoteVerification.Name = "lblReqQuoteVerification";
            // 
            // butReports
            // 
            resources.ApplyResources(this.butReports, "butReports");
            this.butReports.Name = "butReports";
            this.butReports.Click += new System.EventHandler(this.menuItemReports_Click);
            // 
            // label11
            // 
            resources.ApplyResources(this.label11, "label11");
            this.label11.Name = "label11";
            // 
            // chkShipToFax
            // 
            resources.ApplyResources(this.chkShipToFax, "chkShipToFax");
            this.chkShipToFax.Name = "chkShipToFax";
            // 
            // comboOrderAck
            // 
            this.comboOrderAck.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources(this.comboOrderAck, "comboOrderAck");
            this.comboOrderAck.Name = "comboOrderAck";
            this.comboOrderAck.SelectedIndexChanged += new System.EventHandler(this.comboOrderAck_SelectedIndexChanged);
            // 
            // label13
            // 
            resources.ApplyResources(this.label13, "label13");
            this.label13.Name = "label13";
            // 
            // lblClientName
            // 
            resources.ApplyResources(this.lblClientName, "lblClientName");
            this.lblClientName.Name = "lblClientName";
            // 
            // comboStatus
            // 
            this.comboStatus.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources(this.comboStatus, "comboStatus");
            this.comboStatus.Name = "comboStatus";
            // 
            // label12
            // 
            resources.ApplyResources(this.label12, "label12");
            this.label12.Name = "label12";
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
            // butNotes
            // 
            resources.ApplyResources(this.butNotes, "butNotes");
            this.butNotes.Name = "butNotes";
            this.butNotes.Click += new System.EventHandler(this.butNotes_Click);
            // 
            // labelAutoOrderHoldTimeUnit
            // 
            resources.ApplyResources(this.labelAutoOrderHoldTimeUnit, "labelAutoOrderHoldTimeUnit");
            this.labelAutoOrderHoldTimeUnit.Name = "labelAutoOrderHoldTimeUnit";
            // 
            // labelHoldDuration
            // 
            resources.ApplyResources(this.labelHoldDuration, "labelHoldDuration");
            this.labelHoldDuration.Name = "labelHoldDuration";
            // 
            // butSalesPeople
            // 
            resources.ApplyResources(this.butSalesPeople, "butSalesPeople");
            this.butSalesPeople.Name = "butSalesPeople";
            this.butSalesPeople.Click += new System.EventHandler(this.butSalesPeople_Click);
            // 
            // label19
            // 
            resources.ApplyResources(this.label19, "label19");
            this.label19.Name = "label19";
            // 
            // comboAutoOrderHold
            // 
            this.comboAutoOrderHold.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources(this.comboAutoOrderHold, "comboAutoOrderHold");
            this.comboAutoOrderHold.Name = "comboAutoOrderHold";
            // 
            // label22
            // 
            resources.ApplyResources(this.label22, "label22");
            this.label22.Name = "label22";
            // 
            // tabsClient
            // 
            resources.ApplyResources(this.tabsClient, "tabsClient");
            this.tabsClient.Controls.Add(this.tabGeneral);
            this.tabsClient.Controls.Add(this.tabAddresses);
            this.tabsClient.Controls.Add(this.tabPricing);
            this.tabsClient.Controls.Add(this.tabPreferences);
            this.tabsClient.Controls.Add(this.tabCustom);
            this.tabsClient.Controls.Add(this.tabRelationships);
            this.tabsClient.Controls.Add(this.tabPKVendors);
            this.tabsClient.Controls.Add(this.tabGroupings);
            this.tabsClient.Name = "tabsClient";
            this.tabsClient.SelectedIndex = 0;
            this.tabsClient.SelectedIndexChanged += new System.EventHandler(this.tabsClient_SelectedIndexChanged);
            // 
            // tabRelationships
            // 
            this.tabRelationships.BackColor = System.Drawing.Color.Transparent;
            this.tabRelationships.Controls.Add(this.ctlClientRelationships);
            resources.ApplyResources(this.tabRelationships, "tabRelationships");
            this.tabRelationships.Name = "tabRelationships";
            this.tabRelationships.UseVisualStyleBackColor = true;
            // 
            // ctlClientRelationships
            // 
            resources.ApplyResources(this.ctlClientRelationships, "ctlClientRelationships");
            this.ctlClientRelationships.Name = "ctlClientRelationships";
            this.ctlClientRelationships.ParentRelationshipChanged += new ZALDETIA.AdministrativeUI.ClientRelationships.ParentRelationshipChangedHandler(this.ctlClientRelationships_ParentRelationshipChanged);
            // 
            // tabPKVendors
            // 
            this.tabPKVendors.Controls.Add(this.ctlPKVendors);
            resources.ApplyResources(this.tabPKVendors, "tabPKVendors");
            this.tabPKVendors.Name = "tabPKVendors";
            this.tabPKVendors.UseVisualStyleBackColor = true;
            // 
            // ctlPKVendors
            // 
            resources.ApplyResources(this.ctlPKVendors, "ctlPKVendors");
            this.ctlPKVendors.Name = "ctlPKVendors";
            // 
            // tabGroupings
            // 
            this.tabGroupings.Controls.Add(this.btnManageGroupings);
            this.tabGroupings.Controls.Add(this.listViewGroupings);
            resources.ApplyResources(this.tabGroupings, "tabGroupings");
            this.tabGroupings.Name = "tabGroupings";
            this.tabGroupings.UseVisualStyleBackColor = true;
            // 
            // btnManageGroupings
            // 
            resources.ApplyResources(this.btnManageGroupings, "btnManageGroupings");
            this.btnManageGroupings.Name = "btnManageGroupings";
            this.btnManageGroupings.Click += new System.EventHandler(this.btnManageGroupings_Click);
            // 
            // listViewGroupings
            // 
            resources.ApplyResources(this.listViewGroupings, "listViewGroupings");
            this.listViewGroupings.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeaderGroupingType,
            this.columnHeaderGroupingName,
            this.columnHeaderGroupingIntegrationID,
            this.columnHeaderGroupingIntegrationID2});
            this.listViewGroupings.FullRowSelect = true;
            this.listViewGroupings.HideSelection = false;
            this.listViewGroupings.MultiSelect = false;
            this.listViewGroupings.Name = "listViewGroupings";
            this.listViewGroupings.UseCompatibleStateImageBehavior = false;
            this.listViewGroupings.View = System.Windows.Forms.View.Details;
            this.listViewGroupings.DoubleClick += new System.EventHandler(this.listViewGroupings_DoubleClick);
            // 
            // columnHeaderGroupingType
            // 
            resources.ApplyResources(this.columnHeaderGroupingType, "columnHeaderGroupingType");
            // 
            // columnHeaderGroupingName
            // 
            resources.ApplyResources(this.columnHeaderGroupingName, "columnHeaderGroupingName");
            // 
            // columnHeaderGroupingIntegrationID
            // 
            resources.ApplyResources(this.columnHeaderGroupingIntegrationID, "columnHeaderGroupingIntegrationID");
            // 
            // columnHeaderGroupingIntegrationID2
            // 
            resources.ApplyResources(this.columnHeaderGroupingIntegrationID2, "columnHeaderGroupingIntegrationID2");
            // 
            // formNewClient
            // 
            this.AcceptButton = this.btn_Submit;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btn_Cancel;
            this.Controls.Add(this.tabsClient);
            this.Controls.Add(this.btn_Cancel);
            this.Controls.Add(this.btn_Submit);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "formNewClient";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.formNewClient_FormClosing);
            this.Load += new System.EventHandler(this.formNewClient_Load);
            ((System.ComponentModel.ISupportInitialize)(this.errorProvider1)).EndInit();
            this.tabCustom.ResumeLayout(false);
            this.pnlCustomFunctionalityFields.ResumeLayout(false);
            this.pnlCompletionReport.ResumeLayout(false);
            this.pnlRetention.ResumeLayout(false);
            this.gbxRetention.ResumeLayout(false);
            this.gbxRetention.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.nudRetentionBillDate)).EndInit();
            this.pnlIntegrationGroup.ResumeLayout(false);
            this.pnlIntegrationGroup.PerformLayout();
            this.pnlCurrency.ResumeLayout(false);
            this.pnlCurrency.PerformLayout();
            this.pnlInvoiceReport.ResumeLayout(false);
            this.pnlInvoiceReport.PerformLayout();
            this.pnlReleaseScreensOption.ResumeLayout(false);
            this.pnlReleaseScreensOption.PerformLayout();
            this.pnlCustomUpcharge.ResumeLayout(false);
            this.pnlCustomUpcharge.PerformLayout();
            this.pnlInstallationDefault.ResumeLayout(false);
            this.pnlInstallationDefault.PerformLayout();
            this.pnlContractAdjustments.ResumeLayout(false);
            this.pnlContractAdjustments.PerformLayout();
            this.pnlPORequired.ResumeLayout(false);
            this.pnlPORequired.PerformLayout();
            this.tabPreferences.ResumeLayout(false);
            this.tabPricing.ResumeLayout(false);
            this.tabPricing.PerformLayout();
            this.gbClientTaxes.ResumeLayout(false);
            this.gbClientTaxes.PerformLayout();
            this.gbxDiscounts.ResumeLayout(false);
            this.gbMarkupType.ResumeLayout(false);
            this.gbMarkupType.PerformLayout();
            this.tabAddresses.ResumeLayout(false);
            this.tabAddresses.PerformLayout();
            this.groupCompany.ResumeLayout(false);
            this.panel2.ResumeLayout(false);
            this.panel1.ResumeLayout(false);
            this.panel1.PerformLayout();
            this.gbxContacts.ResumeLayout(false);
            this.gbxShipping.ResumeLayout(false);
            this.tabGeneral.ResumeLayout(false);
            this.tabGeneral.PerformLayout();
            this.pnlOptionallyVisibleFields.ResumeLayout(false);
            this.pnlClientType.ResumeLayout(false);
            this.pnlClientType.PerformLayout();
            this.pnlQuoteVerificationRequired.ResumeLayout(false);
            this.pnlQuoteVerificationRequired.PerformLayout();
            this.tabsClient.ResumeLayout(false);
            this.tabRelationships.ResumeLayout(false);
            this.tabPKVendors.ResumeLayout(false);
            this.tabGroupings.ResumeLayout(false);
            this.ResumeLayout(false);

        }
    }
}
