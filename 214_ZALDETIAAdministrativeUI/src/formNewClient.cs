/*
 * These are the field declarations of one part of the partial client edit form, a Windows Forms
 * dialog. They fall into three groups: help constants and quote constants; state for the client
 * being edited, such as identifiers, lookup lists, cached text and load flags; and the control
 * fields for a tabbed layout of general, address, pricing, preference, custom, relationship,
 * vendor and grouping pages. All of these fields are private, including the ones declared without
 * a modifier, so they are reachable only from inside this class.
 */
using System;
using System.Windows.Forms;
using System.Data;
using System.Collections;
using WeltaRia.WebCommon;
using ZALDETIA.IDataAccess;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Brands;
using WeltaRia.ProgrammingPoints;
using ZALDETIA.CustomUIFramework.Regions;
using ZALDETIA.ApplicationObject;

namespace ZALDETIA.AdministrativeUI
{
    /// <summary>
    /// Summary description for formNewClient.
    /// </summary>
    public partial class formNewClient : System.Windows.Forms.Form
    {
        /// <summary>
        /// This field has no access modifier, so it is private. A WinForms HelpProvider ties a help
        /// file and topic to individual controls, so the F1 key opens that topic for the control
        /// that has focus.
        /// </summary>
        System.Windows.Forms.HelpProvider hpHelpProvider;
        /// <summary>
        /// This is a verbatim string that holds only a bare file name with no directory, so the
        /// folder the help file is found in depends on how the help call resolves relative paths.
        /// </summary>
        private const string HELP_FILE_NAME = @"CenterPoint.chm";
        /// <summary>
        /// This is the topic path inside the compiled help file named above, written with forward
        /// slashes. If the page is renamed inside the help file, this string must change to match.
        /// </summary>
        private const string HELP_FILE_TOPIC = @"CenterPoint/Client_Management/Client_Form.htm";

        #region Constant Values

        /// <summary>
        /// These are two distinct compile-time integers, 0 and 1. Because they are const, their
        /// values are copied into every place that uses them and they can serve as switch case
        /// labels. Changing a value needs a rebuild and changes every comparison that uses it.
        /// </summary>
        private const int QUOTE_REQ_YES = 0;
        private const int QUOTE_REQ_NO = 1;

        #endregion
        #region Local Variables

        /// <summary>
        /// A bool field left uninitialised starts as false, so the form counts as editing an
        /// existing client until code sets this field.
        /// </summary>
        private bool m_IsNewClient;
        private ZALDETIA.User.clsUser m_User;
        /// <summary>
        /// Like the other class-typed fields here, this starts as null, so any code that reads it
        /// before it is assigned must allow for that.
        /// </summary>
        private ZALDETIA.IDataAccess.ARemoteDataAccessSQL m_RDA;
        private ClientData m_CurrentEditClient;
        private ZALDETIA.CommonLibrary.DuplicateClientList m_oDuplicateClients;
        /// <summary>
        /// A Guid field starts as Guid.Empty, which is all zeros, until it is assigned.
        /// </summary>
        private System.Guid m_gClientID;

        private ApplicationConfiguration.clsApplicationConfiguration m_ConfigObject;

        private System.Windows.Forms.Button btn_Cancel;
        private System.Windows.Forms.Button btn_Submit;
        /// <summary>
        /// A WinForms ErrorProvider shows an icon beside a control, with a text message in its
        /// tooltip, for as long as an error string is set on that control.
        /// </summary>
        private System.Windows.Forms.ErrorProvider errorProvider1;
        private System.Windows.Forms.ColumnHeader columnHeader3;
        private System.Windows.Forms.ColumnHeader columnHeader2;
        private System.Windows.Forms.ColumnHeader columnHeader1;

        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.FolderBrowserDialog folderBrowserDialog1;

        /// <summary>
        /// These three strings have no initialiser, so they start as null. The two configurator
        /// strings further down start as String.Empty instead.
        /// </summary>
        private string m_sComment;
        private string m_sTerms;
        private string m_sExtraData;

        /// <summary>
        /// This starts as Guid.Empty until a value is assigned.
        /// </summary>
        private Guid m_gDefaultShipAddress;

        /// <summary>
        /// This class part declares eight TabPage fields: tabGeneral, tabAddresses, tabPricing,
        /// tabPreferences, tabCustom, tabRelationships, tabPKVendors and tabGroupings.
        /// </summary>
        private System.Windows.Forms.TabControl tabsClient;
        private System.Windows.Forms.TabPage tabGeneral;
        private System.Windows.Forms.Button btnOrderAckEDIPath;
        private System.Windows.Forms.Label lblOrderAckEDIPath;
        private System.Windows.Forms.TextBox txtOrderAckEDIPath;
        private System.Windows.Forms.TextBox txtOrderAckEDIClass;
        private System.Windows.Forms.TextBox txtOrderAckEDIAssembly;
        private System.Windows.Forms.TextBox textClientName;
        private System.Windows.Forms.TextBox textIntegrationID;
        private System.Windows.Forms.TextBox textHoldDuration;
        private System.Windows.Forms.TextBox textProductionPriority;
        private System.Windows.Forms.Label lblOrderAckEDIClass;
        private System.Windows.Forms.Label lblOrderAckEDIAssembly;
        private System.Windows.Forms.ComboBox cboDefaultSalesRep;
        private System.Windows.Forms.Label lblDefaultSalesRep;
        private System.Windows.Forms.CheckBox chkNeedsAttention;
        private System.Windows.Forms.CheckBox chkUsedForTesting;
        private ZALDETIA.GeneralUI.WarrantyAssociations ctlWarrantyAssociation;
        private System.Windows.Forms.ComboBox cboSalesTerritory;
        private System.Windows.Forms.Label lblSalesTerritory;
        private ZALDETIA.GeneralUI.BrandAssociations ctlBrandAssociations;
        /// <summary>
        /// Each of the two panels after this one is declared with one ComboBox and one Label:
        /// client type and quote verification.
        /// </summary>
        private System.Windows.Forms.Panel pnlOptionallyVisibleFields;
        private System.Windows.Forms.Panel pnlClientType;
        private System.Windows.Forms.ComboBox comboClientType;
        private System.Windows.Forms.Label lblClientType;
        private System.Windows.Forms.Panel pnlQuoteVerificationRequired;
        private System.Windows.Forms.ComboBox cmbReqQuoteVerification;
        private System.Windows.Forms.Label lblReqQuoteVerification;
        private System.Windows.Forms.Button butReports;
        private System.Windows.Forms.Label label11;
        private System.Windows.Forms.CheckBox chkShipToFax;
        private System.Windows.Forms.ComboBox comboOrderAck;
        private System.Windows.Forms.Label label13;
        private System.Windows.Forms.Label lblClientName;
        private System.Windows.Forms.ComboBox comboStatus;
        private System.Windows.Forms.Label label12;
        private System.Windows.Forms.Button butComment;
        private System.Windows.Forms.Button butTerms;
        private System.Windows.Forms.Button butNotes;
        private System.Windows.Forms.Label labelAutoOrderHoldTimeUnit;
        private System.Windows.Forms.Label labelHoldDuration;
        private System.Windows.Forms.Button butSalesPeople;
        private System.Windows.Forms.Label label19;
        private System.Windows.Forms.ComboBox comboAutoOrderHold;
        private System.Windows.Forms.Label label22;
        private System.Windows.Forms.TabPage tabAddresses;
        private System.Windows.Forms.GroupBox gbxContacts;
        private System.Windows.Forms.Button btnDeleteContact;
        /// <summary>
        /// The three ColumnHeader fields declared after this ListView give it name, role and
        /// order-acknowledgement columns. The columns only show if they are added to the view's
        /// Columns collection.
        /// </summary>
        private System.Windows.Forms.ListView listViewContacts;
        private System.Windows.Forms.ColumnHeader colHeadContactName;
        private System.Windows.Forms.ColumnHeader colHeadContactRole;
        private System.Windows.Forms.ColumnHeader colSendOrderAck;
        private System.Windows.Forms.Button btnEditContact;
        private System.Windows.Forms.Button btnAddContact;
        private System.Windows.Forms.Label lblBillAddr1;
        private System.Windows.Forms.Label lblBillName;
        private System.Windows.Forms.Label lblBillAddr2;
        private System.Windows.Forms.TextBox txtEmail;
        private System.Windows.Forms.TextBox textBillingCountry;
        private System.Windows.Forms.TextBox textBillingName;
        private System.Windows.Forms.TextBox textBillingAddress1;
        private System.Windows.Forms.TextBox textBillingAddress2;
        private System.Windows.Forms.TextBox textBillingAddress3;
        private System.Windows.Forms.TextBox textBillingCity;
        private System.Windows.Forms.TextBox textBillingState;
        private System.Windows.Forms.TextBox textBillingZip;
        private System.Windows.Forms.TextBox textBillingPhone;
        private System.Windows.Forms.TextBox textBillCounty;
        private System.Windows.Forms.TextBox textBillingFax;
        private System.Windows.Forms.TextBox textBillingTo;
        private System.Windows.Forms.Label lblBillEmail;
        private System.Windows.Forms.Label lblBillAddr3;
        private System.Windows.Forms.Label lblBillCity;
        private System.Windows.Forms.Label lblBillState;
        private System.Windows.Forms.Label lblBillCountry;
        private System.Windows.Forms.Label lblBillZip;
        private System.Windows.Forms.Label lblBillPhone;
        private System.Windows.Forms.Label lblBillFax;
        private System.Windows.Forms.Label lblBillTo;
        private System.Windows.Forms.GroupBox gbxShipping;
        /// <summary>
        /// Two column headers, columnHeader7 and columnHeader8, are declared after this list.
        /// </summary>
        private System.Windows.Forms.ListView listViewShipping;
        private System.Windows.Forms.ColumnHeader columnHeader7;
        private System.Windows.Forms.ColumnHeader columnHeader8;
        private System.Windows.Forms.Button butDefault;
        private System.Windows.Forms.Button butDelete;
        private System.Windows.Forms.Button butEdit;
        private System.Windows.Forms.Button butAdd;
        private System.Windows.Forms.Label lblBillCounty;
        private System.Windows.Forms.TabPage tabPricing;
        private System.Windows.Forms.Button btnChooseInvoiceEDIPath;
        private System.Windows.Forms.Label lblInvoiceEDIPath;
        private System.Windows.Forms.TextBox txtInvoiceEDIPath;
        private System.Windows.Forms.TextBox txtInvoiceEDIClass;
        private System.Windows.Forms.TextBox txtInvoiceEDIAssembly;
        private System.Windows.Forms.TextBox textQuoteClientMarkupSC;
        private System.Windows.Forms.TextBox textCreditLimit;
        private System.Windows.Forms.Label lblInvoiceEDIClass;
        private System.Windows.Forms.Label lblInvoiceEDIAssembly;
        private System.Windows.Forms.Button butPriceBooks;
        private System.Windows.Forms.Label lblQuoteClientMarkupSC;
        private System.Windows.Forms.CheckBox chkUseCustomerListPriceCodes;
        private System.Windows.Forms.Button butCreditCard;
        private System.Windows.Forms.GroupBox gbClientTaxes;
        private System.Windows.Forms.ComboBox comboTaxCode;
        private System.Windows.Forms.Label label24;
        private System.Windows.Forms.Label lblTax1;
        private System.Windows.Forms.TextBox textTax1;
        private System.Windows.Forms.Label lblTax2;
        private System.Windows.Forms.TextBox textTax2;
        private System.Windows.Forms.GroupBox gbxDiscounts;
        /// <summary>
        /// Three column headers, columnHeader4 through columnHeader6, are declared after this
        /// discount list.
        /// </summary>
        private System.Windows.Forms.ListView listDiscounts;
        private System.Windows.Forms.ColumnHeader columnHeader4;
        private System.Windows.Forms.ColumnHeader columnHeader5;
        private System.Windows.Forms.ColumnHeader columnHeader6;
        private System.Windows.Forms.Button butDeleteDiscount;
        private System.Windows.Forms.Button butEditDiscount;
        private System.Windows.Forms.Button butAddDiscount;
        private System.Windows.Forms.GroupBox gbMarkupType;
        private System.Windows.Forms.Label lblMaxMarkupAmt;
        private System.Windows.Forms.RadioButton radioDiscount;
        private System.Windows.Forms.Label lblMinMarkupPct;
        private System.Windows.Forms.Label lblMaxMarkupPct;
        private System.Windows.Forms.RadioButton radioMarkup;
        private System.Windows.Forms.Label lblMinMarkupAmt;
        private System.Windows.Forms.TextBox textMaxMarkupAmt;
        private System.Windows.Forms.TextBox textMinMarkupPct;
        private System.Windows.Forms.TextBox textMinMarkupAmt;
        private System.Windows.Forms.TextBox textMaxMarkupPct;
        private System.Windows.Forms.ComboBox comboCreditHold;
        private System.Windows.Forms.Label lblInvoiceMethod;
        private System.Windows.Forms.ComboBox comboPrepay;
        private System.Windows.Forms.Label label23;
        private System.Windows.Forms.Label lblCreditLimit;
        private System.Windows.Forms.Button butPayTerms;
        private System.Windows.Forms.CheckBox chkHasCreditLimit;
        private System.Windows.Forms.Label label20;
        private System.Windows.Forms.ComboBox cbbInvoiceMethod;

        private System.Windows.Forms.TabPage tabPreferences;
        private ZALDETIA.QuotePreferences.PreferencesDisplay ctlPreferences;

        private System.Windows.Forms.TabPage tabCustom;
        /// <summary>
        /// Each Panel field from here down to the PO-required panel is declared next to one Label
        /// and one ComboBox or TextBox. The only exception is the retention panel, which also holds
        /// a group box, a percentage TextBox and a NumericUpDown.
        /// </summary>
        private System.Windows.Forms.Panel pnlCustomFunctionalityFields;
        private System.Windows.Forms.Panel pnlRetention;
        private System.Windows.Forms.GroupBox gbxRetention;
        private System.Windows.Forms.ComboBox cmbDefaultDeliveryMethod;
        private System.Windows.Forms.Label lblDefaultDeliveryMethod;
        private System.Windows.Forms.Label lblRetentionDays;
        private System.Windows.Forms.Label lblRequiresRetention;
        private System.Windows.Forms.TextBox txtDefaultRetentionPct;
        /// <summary>
        /// A NumericUpDown gives its Value as a decimal, held between its Minimum and Maximum.
        /// Those two limits default to 0 and 100 unless they are set.
        /// </summary>
        private System.Windows.Forms.NumericUpDown nudRetentionBillDate;
        private System.Windows.Forms.Label lblRetentionTimespan;
        private System.Windows.Forms.ComboBox cmbRequiresRetention;
        private System.Windows.Forms.Label lblDefaultRetentionPct;
        private System.Windows.Forms.Panel pnlIntegrationGroup;
        private System.Windows.Forms.ComboBox cboIntegrationGroup;
        private System.Windows.Forms.Label lblIntegrationGroup;
        private System.Windows.Forms.Panel pnlCurrency;
        private System.Windows.Forms.Label lblCurrency;
        private System.Windows.Forms.ComboBox cmbCurrency;

        private System.Windows.Forms.Panel pnlInvoiceReport;
        private System.Windows.Forms.Label lblInvoiceReport;
        private System.Windows.Forms.ComboBox cmbInvoiceReport;
        private System.Windows.Forms.Panel pnlReleaseScreensOption;
        private System.Windows.Forms.ComboBox cmbReleaseScreensOption;
        private System.Windows.Forms.Label lblReleaseScreensOption;

        private System.Windows.Forms.Panel pnlCustomUpcharge;
        private System.Windows.Forms.TextBox txtCustomUpcharge;
        private System.Windows.Forms.Label lblCustomUpcharge;

        private System.Windows.Forms.Panel pnlInstallationDefault;
        private System.Windows.Forms.ComboBox cmbInstallation;
        private System.Windows.Forms.Label lblInstallation;

        private System.Windows.Forms.Panel pnlContractAdjustments;
        private System.Windows.Forms.Label lblContractAdjustments;
        private System.Windows.Forms.ComboBox cmbContractAdjustments;

        private System.Windows.Forms.Panel pnlPORequired;
        private System.Windows.Forms.Label lblPORequired;
        private System.Windows.Forms.ComboBox cmbPORequired;

        private System.Windows.Forms.Button btnExtraFields;
        private System.Windows.Forms.Button btnLockup;
        private System.Windows.Forms.TabPage tabRelationships;
        private System.Windows.Forms.Button btnCopyAddress;
        /// <summary>
        /// This field's type is neither a System.Windows.Forms type nor qualified with a namespace,
        /// so it is resolved through the using directives or the enclosing namespace.
        /// </summary>
        private ClientRelationships ctlClientRelationships;
        private System.Windows.Forms.CheckBox chkAutoSendInvoice;
        private System.Windows.Forms.CheckBox chkAutoInvoice;
        /// <summary>
        /// A WinForms ToolTip is one component that holds a separate tip text for each control it
        /// is given.
        /// </summary>
        private ToolTip ttTooltip;

        /// <summary>
        /// This flag is set to false explicitly, which is the same as the default value for a bool
        /// field.
        /// </summary>
        private bool m_bPreferencesLoaded = false;
        private ApplicationObject.clsApplicationObject m_oAppObject;

        /// <summary>
        /// Both list fields start as null until they are loaded.
        /// </summary>
        private CPBrandList m_lBrands;
        private WarrantyList m_lWarranties;
        /// <summary>
        /// This starts as Guid.Empty until it is assigned.
        /// </summary>
        private Guid m_gSalesRepID;
        /// <summary>
        /// This flag is set to false explicitly, which is the same value a bool field gets by
        /// default.
        /// </summary>
        private bool m_bGroupingsLoaded = false;
        private System.Windows.Forms.TabPage tabPKVendors;
        private ClientPKVendors ctlPKVendors;
        private System.Windows.Forms.Label lblOrderIntegrationCaption;
        private System.Windows.Forms.TextBox txtOrderIntegrationCaption;
        private System.Windows.Forms.TextBox txtOrderIntegrationClass;
        private System.Windows.Forms.TextBox txtOrderIntegrationAssembly;
        private System.Windows.Forms.Label lblOrderIntegrationClass;
        private System.Windows.Forms.Label lblOrderIntegrationAssembly;

        /// <summary>
        /// This starts as null, so code that reads card details must check that it has been
        /// assigned.
        /// </summary>
        private ZALDETIA.CommonLibrary.CreditCardInfo m_oCreditCardInfo;
        /// <summary>
        /// This bool has no initialiser, so it starts as false.
        /// </summary>
        private bool m_bShowPKVendors;
        private System.Windows.Forms.CheckBox chkAllowTwoStepCompanyDiscounts;
        private System.Windows.Forms.Button butTreeTagNameValues;

        private System.Windows.Forms.Button butConfiguratorNameValues;
        private System.Windows.Forms.GroupBox groupCompany;
        private System.Windows.Forms.Panel panel2;
        private System.Windows.Forms.ListBox listCompanies;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.Button butDelCompany;
        private System.Windows.Forms.Button butEditCompanies;
        private System.Windows.Forms.Button butAddCompany;
        private System.Windows.Forms.Label lblBillMobilePhone;
        private System.Windows.Forms.TextBox textBillingMobilePhone;
        private TabPage tabGroupings;
        private ListView listViewGroupings;
        private ColumnHeader columnHeaderGroupingName;
        private ColumnHeader columnHeaderGroupingIntegrationID;
        private ColumnHeader columnHeaderGroupingType;
        private Button btnManageGroupings;
        private ColumnHeader columnHeaderGroupingIntegrationID2;

        /// <summary>
        /// Both strings start as String.Empty rather than null, so calling string members on them
        /// or testing their length before they are assigned does not throw a
        /// NullReferenceException.
        /// </summary>
        string sConfiguratorNameValueXML = String.Empty;
        string sConfiguratorXML = String.Empty;

        /// <summary>
        /// ArrayList is not generic: it holds its elements as object, so each one must be cast when
        /// it is read. A field with no access modifier is private.
        /// </summary>
        ArrayList alSecurity;

        /// <summary>
        /// This starts as null until a discount list is assigned.
        /// </summary>
        private ZALDETIA.CommonLibrary.DiscountInfoList m_lCurrentClientDiscounts;

        /// <summary>
        /// This starts as null until a client list is assigned.
        /// </summary>
        private UserClientDataList m_ClientList;

        /// <summary>
        /// This flag is set to false explicitly, which matches the default value for a bool field.
        /// </summary>
        private bool m_IsCalnovioEnvironment = false;

        // used to provide external programming options
        private AProgrammingPoints m_oProgrammingPoints;
        private Panel pnlCompletionReport;
        private Label lblSendCompRptBy;
        private ComboBox cbCompReportType;
        private Label lblSelectCompReport;
        private ComboBox cbCompletionReport;
        /// <summary>
        /// This field is typed by an interface, so any class that implements IRegionWrapper can be
        /// stored in it. It starts as null.
        /// </summary>
        private IRegionWrapper m_oCustomRegion;
        /// <summary>
        /// This field uses an underscore prefix, while the other state fields in this class use m_.
        /// It starts as null.
        /// </summary>
        private TwoStepCompanyDataList _companies;

        #endregion Local Variables
    }
}
