/*
 * A WinForms user control that edits a quotation's header. It holds designer-built fields for
 * shipping, dates, pricing, sales and tax data, and UpdateQuoteHeader fills them from an XmlNode
 * and the current quote. Loading asks the data layer for the lists available to the quote's client
 * and lets an optional programming-points object pick the effective date and filter that data. It
 * then calls LoadDefaults and lays the quote's stored values over the defaults while bLoading is
 * set. Two hosted child controls, a custom header control and a quote data control, are reached
 * through interfaces, and Dispose detaches this control's handlers from both. String keys declared
 * as constants tie configurable fields to control names through internalControlNames.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Data;
using System.ComponentModel;
using ZALDETIA.ApplicationObject;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.User;
using ZALDETIA.IASIQuoteHeader;
using DorroTo.ZALDETIACalendarControl;
using ZALDETIA.RemoteDataAccess;
using System.Xml;
using ZALDETIA.HelperClasses;
using System.Linq;

namespace WeltaRia
{
    public partial class baseMainControl : System.Windows.Forms.UserControl
    {
        #region constants

        #region DBKEYS
        /// <summary>
        /// These strings are keys: LoadInternalControlNames maps each one to a control name, and
        /// UpdateQuoteHeader looks up the ship-date key in ConfigValues. Changing a value changes
        /// which entry those lookups find.
        /// </summary>
        public const string REQUIRED_DATA_FIELD_ALTERNATEQUOTE = "AlternateQuote";
        public const string REQUIRED_DATA_FIELD_CLIENTTAXCODE = "ClientTaxCode";
        public const string REQUIRED_DATA_FIELD_COMPLETIONDATE = "CompletionDate";
        public const string REQUIRED_DATA_FIELD_ORDERTYPE = "OrderType";
        public const string REQUIRED_DATA_FIELD_BUSINESSSEGMENT = "BusinessSegment";
        public const string REQUIRED_DATA_FIELD_CREDITHOLD = "CreditHold";
        public const string REQUIRED_DATA_FIELD_DATEREQUESTED = "DateRequested";
        public const string REQUIRED_DATA_FIELD_DEPOSITRECEIVED = "DepositReceived";
        public const string REQUIRED_DATA_FIELD_DISCOUNT = "Discount";
        public const string REQUIRED_DATA_FIELD_DROPNUMBER = "DropNumber";
        public const string REQUIRED_DATA_FIELD_EXPANDABLEBITFIELD = "ExpandableBitField";
        public const string REQUIRED_DATA_FIELD_EXPANDABLEDATEFIELD = "ExpandableDateField";
        public const string REQUIRED_DATA_FIELD_EXPANDABLEFIELD = "ExpandableField";
        public const string REQUIRED_DATA_FIELD_FOB = "FOB";
        public const string REQUIRED_DATA_FIELD_INSTALLATION = "Installation";
        public const string REQUIRED_DATA_FIELD_LEADTIME = "LeadTime";
        public const string REQUIRED_DATA_FIELD_LOADDATE = "LoadDate";
        public const string REQUIRED_DATA_FIELD_ORDERCOMMENT = "OrderComment";
        public const string REQUIRED_DATA_FIELD_PRICINGTYPE = "PricingType";
        public const string REQUIRED_DATA_FIELD_PROMOTION = "Promotion";
        public const string REQUIRED_DATA_FIELD_PURCHASEORDER = "PurchaseOrder";
        public const string REQUIRED_DATA_FIELD_RUSH = "Rush";
        public const string REQUIRED_DATA_FIELD_SALESPERSON = "SalesPerson";
        public const string REQUIRED_DATA_FIELD_SALESTERMS = "SalesTerms";
        public const string REQUIRED_DATA_FIELD_SHIPDATE = "ShipDate";
        public const string REQUIRED_DATA_FIELD_SHIPPINGBRANCH = "ShippingBranch";
        public const string REQUIRED_DATA_FIELD_SHIPPINGMETHOD = "ShippingMethod";
        public const string REQUIRED_DATA_FIELD_SHIPPINGZONE = "ShippingZone";
        public const string REQUIRED_DATA_FIELD_SITEMEASUREMENT = "SiteMeasurement";
        public const string REQUIRED_DATA_FIELD_SITEMEASUREMENTDATE = "SiteMeasurementDate";
        /// <summary>
        /// These three keys are private, but they still appear in internalControlNames alongside
        /// the public ones.
        /// </summary>
        private const string REQUIRED_DATA_FIELD_RETENTIONBILLDATE = "RetentionBillDate";
        private const string REQUIRED_DATA_FIELD_HELDITEMDELIVERYMETHOD = "HeldItemDeliveryMethod";
        private const string REQUIRED_DATA_FIELD_QUOTE_EFFECTIVE_DATE = "QuoteEffectiveDate";
        #endregion
        #region EXTRAS

        #region Layout
        /// <summary>
        /// The other three layout values are constants; this start position is a plain field, so it
        /// can be changed at run time.
        /// </summary>
        private int cControlStartX = 128;
        private const int cControlStartY = 8;
        private const int cLabelStartX = 8;
        private const int cControlSeperator = 8;
        #endregion

        private const string sCustom = "Custom";

        private double tax1 = -1;
        private double tax2 = -1;

        private const int m_icMaximumNumberOfConfigurableControls = 60; // arbitrary number, could do a dynamic list, but probably unlikely that we'd need more than this...

        private string m_sShipDateName = "Ship Date";

        private System.Collections.ArrayList mExcludedDayList;
        private List<DateTime> m_lMasterExclusionDates = new List<DateTime>();

        /// <summary>
        /// A SortedList keeps its int keys in ascending order, so enumerating it visits the
        /// shortest lead time first.
        /// </summary>
        private SortedList<int, List<Guid>> m_lLeadTimeDaysToLineItems = new SortedList<int, List<Guid>>(); //Contains the lead time and associated list of line item ids

        private System.Windows.Forms.UserControl quoteHeaderCustomControl1;
        private ZALDETIA.BaseQuoteHeaderCustomControl.IBaseQuoteHeaderCustomControl quoteHeaderCustomInterface;

        private bool m_bRunningPromotionChange = false;

        /// <summary>
        /// These three dictionaries are created empty in the constructor, so they are not null once
        /// the control exists.
        /// </summary>
        Dictionary<string, Label> m_dctConfigurableFieldLabels;
        Dictionary<string, Control> m_dctConfigurableFieldControls;
        Dictionary<string, object> m_oCurrentConfigurableFieldValues;

        private DateTime m_dtOldEffectiveDate;
        #endregion

        #region CLASSES

        /// <summary>
        /// An untyped ArrayList of tax areas with two linear lookups. Every element must be a
        /// TaxArea, because the foreach casts each item and throws InvalidCastException on any
        /// other type.
        /// </summary>
        [
            Serializable
        ]
        public class TaxAreaCodeList : System.Collections.ArrayList
        {
            /// <summary>
            /// Scans the whole list without stopping at the first hit, so when two entries share an
            /// ID the later one is returned. Returns null if no entry matches or the list is empty.
            /// </summary>
            public ZALDETIA.CommonLibrary.TaxArea TaxAreaCode(Guid oID)
            {
                ZALDETIA.CommonLibrary.TaxArea oTax = null;

                foreach (ZALDETIA.CommonLibrary.TaxArea oItem in this)
                {
                    if (oItem.ID == oID)
                    {
                        oTax = oItem;
                    }
                }
                return oTax;
            }

            /// <summary>
            /// The string comparison is ordinal and case-sensitive, so "north" does not match
            /// "North". As with the ID lookup, the last matching entry wins and null means no
            /// match.
            /// </summary>
            public ZALDETIA.CommonLibrary.TaxArea TaxAreaCode(string sName)
            {
                ZALDETIA.CommonLibrary.TaxArea oTax = null;

                foreach (ZALDETIA.CommonLibrary.TaxArea oItem in this)
                {
                    if (oItem.Name == sName)
                    {
                        oTax = oItem;
                    }
                }
                return oTax;
            }

        }

        #endregion

        #region VARIABLES

        private ClientTaxCodeSource m_TaxCodeSource;   // only used in loading a quote header - used to determine whether to show the taxcode config
        private bool m_TaxExempt = false;                                    // only used in loading a quote header - used to determine whether to show the taxcode config
        private System.Data.DataSet m_ClientBillCache = null;			// not really used, but created when the client tax stuff is loaded
        private System.Guid m_gClientBillCacheID = Guid.Empty;		// not really used either
        private System.Data.DataSet m_ClientShipCache = null;			// not really used, but created when the client tax stuff is loaded
        private System.Guid m_gClientShipCacheID = Guid.Empty;		// not really used either
        private ZALDETIA.CommonLibrary.ClientTaxCode m_CtcCache = null;
		private string m_sTextCommentText;

		// Custom control events
		private ZALDETIA.IASIQuoteHeader.IASIQuoteHeader oParentQuoteHeader;
        private bool bDateError = false;
        private string sDateErrorReason;

		// Used to compare to the current PO number to check for changed information
        private string m_sPrevPO;

		// Custom Control
        private WeltaRia.ProgrammingPoints.AProgrammingPoints m_oProgrammingPoints;

		// References to BayInfo internal values
        private ZALDETIA.RemoteDataAccess.IRemoteDataAccess remoteDataAccess;
        private ZALDETIA.ApplicationObject.clsApplicationObject appObject;
        private System.Guid gClientShipID;
        ZALDETIA.CommonLibrary.SalesRep m_oInactiveSalesRep;
        private ZALDETIA.User.clsUser clsUserObject;
        private ZALDETIA.ApplicationConfiguration.clsApplicationConfiguration appConfig;
        private ZALDETIA.CommonLibrary.QuoteHeaderErrorList alErrors;
        /// <summary>
        /// Raised while the constructor sets up the effective-date picker and for the whole of
        /// UpdateQuoteHeader, then lowered at the end of each.
        /// </summary>
        private bool bLoading;
        private bool m_IsLoadedAlready = false;
        private ZALDETIA.QuoteDataControl.IQuoteDataControl QuoteDataCustomInterface;
        private System.Windows.Forms.UserControl QuoteDataControl1;

		// Used to determine whether or not you copy the tax code when saving
        private bool m_bCopyTaxCode = false;

        /// <summary>
        /// When true, UpdateQuoteHeader passes the quote and the user's client count to
        /// QuoteDataCustomInterface.
        /// </summary>
        private bool m_bQuoteDataHere;

        private bool m_bCommissionVisable;
        private bool m_bInhibitSalesRep;
        /// <summary>
        /// UpdateQuoteHeader replaces this with a fresh empty list at the start of every load.
        /// </summary>
        private List<ZALDETIA.CommonLibrary.SalesRep> m_oCommissionsSalesList = null;
        private bool m_bShowWarningMessageForRushOrders = false;

        private ZALDETIA.CommonLibrary.Quotation.clsQuotation oQuote;

        private bool m_bShipDateRequired;
        private bool m_bConfigurableFieldsAdded;
        #endregion

        #region DICTIONARIES

        /// <summary>
        /// Built on demand by BuildFields the first time UpdateQuoteHeader needs it for the
        /// programming points, and reused on later loads.
        /// </summary>
        private Dictionary<string, Control> m_oFields;
        /// <summary>
        /// Maps a field key to a designer control's name as a string, not to the control itself.
        /// Several keys share one control, e.g. "Comment" and OrderComment both map to textComment.
        /// </summary>
        private Dictionary<string, String> internalControlNames;
        private Dictionary<string, BaseQuoteHeaderFieldWriteable> m_oConfigValues;

        #endregion

        #endregion

        #region APPEND FROM QUOTEHEADER

        /// <summary>
		/// Delegate and event to save the current quote.
		/// </summary>
		public event ZALDETIA.CommonLibrary.OnSaveCurrentQuote SaveCurrentQuote;

		public event ZALDETIA.CommonLibrary.Quotation.QuoteHeaderFieldChanged OnQuoteHeaderFieldChanged;

		/// <summary>
		/// Triggers whenever the complete date (from the calendar control) is changed by the user
		/// </summary>
		public event OnShipDateSetHandler OnDefaultShipDateSet;

		/// <summary>
		/// The event that notifies a sticky note has to be added in the footer area
		/// </summary>
		public event OnSetQuoteNoteHandler SetQuoteNote;

        public event ZALDETIA.IASIQuoteHeader.OnChangeBusinessSegmentHandler BusinessSegmentChanged;
        public event ZALDETIA.QuoteDataControl.OnProjectSearchHandler ProjectSearch;
        public event ZALDETIA.CommonLibrary.Quotation.ProjectData.OnChangeProjectHandler ProjectChanged;
        public event OnQuoteSetDirtyHandler QuoteSetDirty;
        public event OnUpdatePricingHandler QuoteUpdatePricing;
        public event OnRefreshLinesHandler RefreshLineItems;
        public event OnRefreshInstallationHandler RefreshInstall;
        public event OnShipDateSetHandler OnShipDateSet;
        public event OnChangeClientHandler ChangeClient;
        #endregion

        /// <summary>
        /// Sets the main control to hide the Job Info section of the quote header
        /// </summary>
        public System.Action<bool> EnableJobInfo;

        #region PROGRAMMING DELEGATES

        /// <summary>
        /// Delegate function to be called when Client is changed with 
		/// the Client Setup Charge Programming Point.
		/// </summary>
		public ProgrammingPoints.OnCalculateSetupCharges CalculateSetupCharges;
        /// <summary>
        /// Delegate function to be called when Client is changed.
        /// </summary>
        public ProgrammingPoints.OnRefreshSetupCharges RefreshSetupCharges;

        #endregion

        private System.Windows.Forms.ComboBox comboAlternateQuote;
		private System.Windows.Forms.Label lblAlternateQuote;
		private System.Windows.Forms.ComboBox cmbHeldItemDeliveryMethod;
		private System.Windows.Forms.Label lblHeldItemDeliveryMethod;
		private System.Windows.Forms.Label lblRetentionBillDate;

		private bool m_bUseHeldItemsXAdjustment = false;
        private int cHeldItemsXAdjustment = 22;
        private System.Windows.Forms.ComboBox cmbPromotion;
        private Label lblPromotion;
        private Button btnShipDateExclusionMessages;
        private DatePicker dtpRetentionBillDate;
        private Label lblQuoteEffectiveDate;
        private Label lblRushWarning;
        private System.Windows.Forms.Integration.ElementHost edpQuoteEffectiveDateHost;
        private BrariLia.EnabledDatePicker dpQuoteEffectiveDate;
        private Label lblCompletionDate;
        private DatePicker dtShipDate;
        private Label lblShipDate;
        private DatePicker dtLoadDate;
        private Label lblLoadDate;
        private DatePicker dtCompletionDate;
        private System.Windows.Forms.ComboBox comboFOB;
        private Label lblFOB;
        private Label lblDiscountCustom;
        private System.Windows.Forms.TextBox textCustomDiscount;
        private System.Windows.Forms.ComboBox comboDiscount;
        private Label lblDiscount;
        private System.Windows.Forms.ComboBox comboRush;
        private Label lblRush;
        private Label lblBranch;
        private System.Windows.Forms.ComboBox comboBranch;
        private Label lblComment;
        private System.Windows.Forms.TextBox textComment;
        private Label lblDropNumber;
        private System.Windows.Forms.TextBox textDropNumber;
        private System.Windows.Forms.ComboBox comboSalesTerms;
        private Label lblSalesTerms;
        private System.Windows.Forms.ComboBox comboSalesPerson;
        private Label lblSalesPerson;
        private System.Windows.Forms.ComboBox comboShippingZone;
        private Label lblShippingZone;
        private DatePicker dtNeededBy;
        private Label lblPurchaseOrder;
        private System.Windows.Forms.TextBox txtPurchaseOrder;
        private Label lblDateRequested;
        private System.Windows.Forms.ComboBox comShippingMethod;
        private Label lblShippingMethod;
        private System.Windows.Forms.Panel panelCustomControl;
        private System.Windows.Forms.Panel panelMain;
        private Label lblCreditHoldOverride;
        private System.Windows.Forms.CheckBox chxCreditHoldOverride;
        private Label lblTaxCode;
        private System.Windows.Forms.TextBox textBoxTaxCodePercentage;
        private Label lblTaxCodePercentage;
        private System.Windows.Forms.Panel panelSoldTo;
        private System.Windows.Forms.Button butCommission;
        private System.Windows.Forms.TextBox txtLeadTime;
        private Label lblLeadTime;
        private System.Windows.Forms.Button btnTaxCode;
        private System.Windows.Forms.TextBox txtTaxCode;
        private Label lblInstallation;
        private System.Windows.Forms.ComboBox comboInstallation;
        private DatePicker dtSiteMeasureDate;
        private Label lblSiteMeasureDate;
        private Label lblSiteMeasureStatus;
        private System.Windows.Forms.ComboBox comboSiteMeasureStatus;
        private System.Windows.Forms.ComboBox comboBoxQuoteHeaderExpandableField;
        private Label labelQuoteHeaderExpandableField;
        private Label lblPricingType;
        private System.Windows.Forms.ComboBox comboPricingType;
        private DatePicker dtExpandable;
        private Label lblExpandableDate;
        private System.Windows.Forms.CheckBox chkExpandable;
        private Label lblExpandableCheckbox;
        private System.Windows.Forms.ComboBox comboOrderType;
        private Label lblOrderType;
        private System.Windows.Forms.ComboBox comboBusinessSegment;
        private Label lblBusinessSegment;
        private Button btnEnterDeposit;
        private System.Windows.Forms.TextBox txtDepositReceived;
        private Label lblDepositReceived;
        private System.ComponentModel.Container components;

        /// <summary>
        /// The comment and previous-PO strings start empty rather than null, so later comparisons
        /// against them do not need a null check.
        /// </summary>
        public baseMainControl()
        {
            m_sTextCommentText = "";
            m_sPrevPO = "";

            // Must run before any line below that touches a designer control, because those
            // controls are referenced right after it.
            InitializeComponent();

            alErrors = new ZALDETIA.CommonLibrary.QuoteHeaderErrorList();
            textCustomDiscount.LostFocus += new EventHandler(textCustomDiscount_LostFocus);

            // An explicit cast: a null QuoteDataControl1 gives a null interface, but a control
            // that does not implement IQuoteDataControl throws InvalidCastException here.
            QuoteDataCustomInterface = (ZALDETIA.QuoteDataControl.IQuoteDataControl)QuoteDataControl1;

            m_dctConfigurableFieldLabels = new Dictionary<string, Label>();
            m_dctConfigurableFieldControls = new Dictionary<string, Control>();
            m_oCurrentConfigurableFieldValues = new Dictionary<string, object>();

            // bLoading is held up while the picker's minimum and enabled state are set and its
            // three handlers are attached.
            bLoading = true;
            // The earliest date the picker allows is one day after today; if today is day N, day N
            // is refused and day N+1 is the first choice.
            dpQuoteEffectiveDate.MinDate = DateTime.Today.AddDays(1);
            dpQuoteEffectiveDate.IsDateEnabled = false;
            dpQuoteEffectiveDate.DateEnabled += new EventHandler(dpQuoteEffectiveDate_DateEnabled);
            dpQuoteEffectiveDate.DateChanged += new EventHandler(dpQuoteEffectiveDate_DateChanged);
            dpQuoteEffectiveDate.DateDisabled += new EventHandler(dpQuoteEffectiveDate_DateDisabled);
            bLoading = false;

            // Builds the key-to-control-name map once per instance. Dictionary.Add throws on a
            // repeated key, so every key in that method must be distinct.
            LoadInternalControlNames();

            // Both buttons start hidden regardless of the designer settings.
            btnShipDateExclusionMessages.Visible = false;
            btnTaxCode.Visible = false;
        }

        /// <summary>
        /// Detaches this control from its hosted children before disposing them, so a child that is
        /// being torn down cannot call back into this one. Only runs the managed cleanup when
        /// disposing is true; base.Dispose runs in both cases.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (quoteHeaderCustomControl1 != null)
                {
                    // Removing with a newly built delegate works because delegate equality
                    // compares the target object and the method, not the delegate instance.
                    quoteHeaderCustomInterface.QuoteSetDirty -= new ZALDETIA.BaseQuoteHeaderCustomControl.OnQuoteSetDirtyHandler(SetQuoteDirty);
                    quoteHeaderCustomInterface.QuoteUpdatePricing -= new ZALDETIA.BaseQuoteHeaderCustomControl.OnUpdatePricingHandler(UpdateQuotePricing);
                    quoteHeaderCustomInterface.RefreshLineItems -= new ZALDETIA.BaseQuoteHeaderCustomControl.OnRefreshLinesHandler(RefreshLines);
                    quoteHeaderCustomInterface.SetQuoteNote -= new ZALDETIA.BaseQuoteHeaderCustomControl.OnSetQuoteNoteHandler(quoteHeaderCustomInterface_SetQuoteNote);
                    quoteHeaderCustomInterface.ChangeClient -= new ZALDETIA.BaseQuoteHeaderCustomControl.OnChangeClientHandler(ChangeQuoteDataClientCustom);
                    quoteHeaderCustomInterface.SaveCurrentQuote -= new ZALDETIA.CommonLibrary.OnSaveCurrentQuote(SaveCurrentQuoteHandler);
                    quoteHeaderCustomInterface.BusinessSegmentChanged -= new ZALDETIA.IASIQuoteHeader.OnChangeBusinessSegmentHandler(OnBusinessSegmentChanged);
                    // The job-info callback and the Quote reference are cleared before the child
                    // is disposed, so the child holds no reference back to this control or to the
                    // quote.
                    quoteHeaderCustomInterface.EnableJobInfo = null;

                    // SetClientTaxCode is declared on the abstract base class rather than the
                    // interface, so it is detached only when the child derives from that class.
                    ZALDETIA.BaseQuoteHeaderCustomControl.ABaseQuoteHeaderCustomControl oCustomControl = quoteHeaderCustomControl1 as ZALDETIA.BaseQuoteHeaderCustomControl.ABaseQuoteHeaderCustomControl;
                    if (oCustomControl != null)
                    {
                        oCustomControl.SetClientTaxCode -= new ZALDETIA.BaseQuoteHeaderCustomControl.OnSetClientTaxCodeHandler(quoteHeaderCustomInterface_SetClientTaxCode);
                    }

                    quoteHeaderCustomInterface.Quote = null;
                    quoteHeaderCustomControl1.Dispose();
                    quoteHeaderCustomInterface = null;
                }

                // The same pattern for the quote data control: detach its four handlers, dispose
                // it, then drop the interface reference.
                if (QuoteDataControl1 != null)
                {
                    QuoteDataCustomInterface.QuoteSetDirty -= new ZALDETIA.QuoteDataControl.OnQuoteSetDirtyHandler(SetQuoteDirty);
                    QuoteDataCustomInterface.ChangeClient -= new ZALDETIA.QuoteDataControl.OnChangeClientHandler(ChangeQuoteDataClient);
                    QuoteDataCustomInterface.ProjectChanged -= new ZALDETIA.CommonLibrary.Quotation.ProjectData.OnChangeProjectHandler(ChangeProject);
                    QuoteDataCustomInterface.ProjectSearch -= new ZALDETIA.QuoteDataControl.OnProjectSearchHandler(DoProjectSearch);
                    QuoteDataControl1.Dispose();
                    QuoteDataCustomInterface = null;
                }

                // The picker's three handlers are removed and the field is nulled, so no date
                // event can reach this control after disposal.
                if (dpQuoteEffectiveDate != null)
                {
                    dpQuoteEffectiveDate.DateEnabled -= new EventHandler(dpQuoteEffectiveDate_DateEnabled);
                    dpQuoteEffectiveDate.DateChanged -= new EventHandler(dpQuoteEffectiveDate_DateChanged);
                    dpQuoteEffectiveDate.DateDisabled -= new EventHandler(dpQuoteEffectiveDate_DateDisabled);
                    dpQuoteEffectiveDate = null;
                }

                oQuote = null;

                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Does nothing when no custom header control is hosted.
        /// </summary>
        public void ValidateCustomControl()
        {
            if (quoteHeaderCustomInterface != null)
            {
                quoteHeaderCustomInterface.ValidateControl();
            }
        }

        /// <summary>
        /// Rebuilds every header field for the current oQuote. Control flow: clear if there is no
        /// header XML, fetch and filter the available lists, apply defaults, then overlay the
        /// quote's values and the XML, and finally run the programming points' after-load step.
        /// forCopy keeps some stored values, such as the load date and an inactive promotion, from
        /// being carried into a copy.
        /// </summary>
        public void UpdateQuoteHeader(System.Xml.XmlNode QuoteHeaderDataNode, ZALDETIA.CommonLibrary.Quotation.QuoteStatus quotestatus, bool forCopy)
        {
            // A node that exists but has no child nodes counts as no header data, the same as a
            // null node.
            bool bHasHeaderData = QuoteHeaderDataNode != null && QuoteHeaderDataNode.ChildNodes.Count > 0;
            if (!bHasHeaderData)
            {
                ClearControlVariables();
            }

            m_oCommissionsSalesList = new List<ZALDETIA.CommonLibrary.SalesRep>();
            bLoading = true;

            bool bHasQuote = oQuote != null;
            // Today is the fallback effective date, used when there is no quote; it decides which
            // discounts and promotions count as active.
            DateTime dtEffectiveDate = DateTime.Today;
            if (bHasQuote)
            {
                if (m_oProgrammingPoints != null)
                {
                    dtEffectiveDate = m_oProgrammingPoints.GetDiscountEffectiveDate(new ProgrammingPoints.GetDiscountEffectiveDateParams(appObject, oQuote));
                }
                else
                {
                    dtEffectiveDate = oQuote.GetDiscountEffectiveDate();
                }
            }

            // Without a quote, the lookup is made with Guid.Empty for the client and 0 for the
            // promotion ID.
            ZALDETIA.CommonLibrary.BaseQuoteHeaderAvailableData oAvailableData = appObject.DataAccess.GetBaseQuoteHeaderAvailableData(
                bHasQuote ? oQuote.ClientID : Guid.Empty,
                gClientShipID,
                clsUserObject.Manufacturer,
                bHasQuote,
                dtEffectiveDate,
                bHasQuote ? oQuote.PromotionID : 0);

            // The same parameter object is handed to the programming points, so any change they
            // make to AvailableData is what LoadDefaults receives next.
            ProgrammingPoints.FilterBaseQuoteHeaderAvailableDataParameters oFilterParams = new ProgrammingPoints.FilterBaseQuoteHeaderAvailableDataParameters(appObject, oQuote)
            {
                AvailableData = oAvailableData,
                QuoteHeaderDataNode = QuoteHeaderDataNode
            };
            if (m_oProgrammingPoints != null)
            {
                m_oProgrammingPoints.FilterBaseQuoteHeaderAvailableData(oFilterParams);
            }

            LoadDefaults(quotestatus, oAvailableData);
            // Set again after LoadDefaults, so the assignments that follow run in loading mode
            // whatever state LoadDefaults left behind.
            bLoading = true;

            if (bHasQuote)
            {
                if (!bHasHeaderData)
                {
                    // Tax rates come from the client only for a quote without header data; with
                    // header data the XML supplies them.
                    SetTax12FromClient();
                }

                if (m_bQuoteDataHere)
                {
                    QuoteDataCustomInterface.DataAccess = appObject.DataAccess;
                    int iClientCount = appObject.DataAccess.GetClientsForUserCount(clsUserObject.UserID, clsUserObject.Manufacturer);
                    // The quote data control receives the number of clients the current user can
                    // reach, queried for the user's manufacturer.
                    QuoteDataCustomInterface.UpdateQuoteHeader(oQuote, iClientCount);
                }
            }

            if (bHasHeaderData)
            {
                // The XML is applied after the defaults and the quote data control, so values it
                // sets take precedence over theirs.
                LoadQuoteHeaderXML(QuoteHeaderDataNode, forCopy);
            }

            // A PromotionID of 0 or less means no promotion, so the combo is left as the defaults
            // set it.
            if (bHasQuote && oQuote.PromotionID > 0)
            {
                foreach (ZALDETIA.CommonLibrary.Promotion oPromotion in cmbPromotion.Items)
                {
                    if (oPromotion.ID == oQuote.PromotionID)
                    {
                        // a copied quote only keeps a promotion that is still active
                        if (!forCopy || oPromotion.IsActive(dtEffectiveDate))
                        {
                            cmbPromotion.SelectedItem = oPromotion;
                        }
                        // The loop stops at the first ID match even when a copy's inactive
                        // promotion is not selected, so the combo keeps its default.
                        break;
                    }
                }
            }

            if (bHasHeaderData && bHasQuote)
            {
                // A BookDate later than DateTime.MinValue means the quote has been booked, and
                // commissions can no longer be edited.
                if (oQuote.BookDate > DateTime.MinValue)
                {
                    butCommission.Enabled = false;
                }

                // For a warranty order under that setting, both the commission button and the
                // sales person are locked.
                if (QuoteHelper.QuoteIsWarrantyOrder(oQuote) && appConfig.AllowSaveOnShipDateChangeWhenWarrantied)
                {
                    butCommission.Enabled = false;
                    comboSalesPerson.Enabled = false;
                }

                // SetBlankAnswer returning true means the combo was blanked; only when it returns
                // false is the quote's stored status looked up.
                if (!SetBlankAnswer(comboSiteMeasureStatus))
                {
                    foreach (SiteMeasurementStatus oStatus in comboSiteMeasureStatus.Items)
                    {
                        // Statuses are matched by comparing the item's Name with the quote value's
                        // ToString(). If nothing matches, the selection is left unchanged.
                        if (oStatus.Name == oQuote.SiteMeasurementStatus.ToString())
                        {
                            comboSiteMeasureStatus.SelectedItem = oStatus;
                            break;
                        }
                    }
                }
                dtSiteMeasureDate.Value = oQuote.SiteMeasurementDate;

                // An expandable-field ID of 0 means none is chosen, so the selection is cleared
                // instead of searched for.
                if (oQuote.QuoteHeaderExpandableField == 0)
                {
                    comboBoxQuoteHeaderExpandableField.SelectedItem = null;
                }
                else
                {
                    foreach (ZALDETIA.CommonLibrary.QuoteHeaderExpandableField oField in comboBoxQuoteHeaderExpandableField.Items)
                    {
                        if (oField.ID == oQuote.QuoteHeaderExpandableField)
                        {
                            comboBoxQuoteHeaderExpandableField.SelectedItem = oField;
                            break;
                        }
                    }
                }

                // The date, checkbox and drop number are copied only for a quote that has already
                // been saved.
                if (!oQuote.IsNewQuote)
                {
                    dtExpandable.Value = oQuote.QuoteHeaderExpandableDateField;
                    chkExpandable.Checked = oQuote.QuoteHeaderExpandableBitField;
                    textDropNumber.Text = oQuote.DropNumber;
                }
            }

            if (bHasQuote)
            {
                if (bHasHeaderData)
                {
                    // The stored ship date is skipped only when copying and the configuration asks
                    // for a reset on copy or alternate. In every case it is shown only if the
                    // ship-date field is configured and visible to the user.
                    if (!forCopy || !appConfig.ResetShipDateOnCopyOrAlternate)
                    {
                        if (ConfigValues.ContainsKey(REQUIRED_DATA_FIELD_SHIPDATE) && ConfigValues[REQUIRED_DATA_FIELD_SHIPDATE].ShowControlToUser)
                        {
                            dtShipDate.Value = oQuote.ShipDate;
                        }
                    }

                    dtCompletionDate.Value = oQuote.CompletionDate;

                    // A copy keeps the completion date but not the load date.
                    if (!forCopy)
                    {
                        dtLoadDate.Value = oQuote.LoadDate;
                    }
                }
                else
                {
                    // Without header data, a MinValue date counts as unset, and the picker keeps
                    // whatever LoadDefaults gave it.
                    if (oQuote.CompletionDate != DateTime.MinValue)
                    {
                        dtCompletionDate.Value = oQuote.CompletionDate;
                    }
                    if (oQuote.LoadDate != DateTime.MinValue)
                    {
                        dtLoadDate.Value = oQuote.LoadDate;
                    }
                }
            }

            // The argument is true exactly when there was no header XML.
            LoadClientTaxCode(!bHasHeaderData);

            if (bHasQuote)
            {
                if (!forCopy && !oQuote.IsNewQuote)
                {
                    // FindStringExact returns -1 when no item's text equals the Rush value, and
                    // setting SelectedIndex to -1 clears the selection.
                    comboRush.SelectedIndex = comboRush.FindStringExact(oQuote.Rush.ToString());
                }
                if (!oQuote.IsNewQuote)
                {
                    // IndexOf also yields -1 for an FOB value not in the list, which leaves the
                    // combo with no selection.
                    comboFOB.SelectedIndex = comboFOB.Items.IndexOf(oQuote.FOB);
                }

                m_sPrevPO = oQuote.PONumber;
                txtPurchaseOrder.Text = m_sPrevPO;

                // A hardcoded order type overrides the quote's stored one. The combo is cleared
                // first so that the loop below either finds the type among the items or leaves the
                // combo empty.
                ZALDETIA.CommonLibrary.OrderType oHardcodedOrderType = oQuote.GetHardcodedOrderType(oAvailableData.OrderTypes);
                if (oHardcodedOrderType != null)
                {
                    oQuote.OrderType = oHardcodedOrderType.ID;
                    comboOrderType.SelectedItem = null;
                }

                foreach (ZALDETIA.CommonLibrary.BusinessSegment oSegment in comboBusinessSegment.Items)
                {
                    if (oSegment.ID == oQuote.BusinessSegment)
                    {
                        comboBusinessSegment.SelectedItem = oSegment;
                        break;
                    }
                }
                // For a new quote, SetBlankAnswer runs after the search, so it has the last word
                // on the combo's value.
                if (oQuote.IsNewQuote)
                {
                    SetBlankAnswer(comboBusinessSegment);
                }

                foreach (ZALDETIA.CommonLibrary.OrderType oOrderType in comboOrderType.Items)
                {
                    if (oOrderType.ID == oQuote.OrderType)
                    {
                        comboOrderType.SelectedItem = oOrderType;
                        break;
                    }
                }
                if (oQuote.IsNewQuote)
                {
                    SetBlankAnswer(comboOrderType);
                }

                // Example: if the hardcoded type is not among the combo's items, the loop above
                // selects nothing. The type is then appended and selected, and the user can change
                // it only with the CanOverrideHardcodedOrderTypes right.
                if (comboOrderType.SelectedItem == null && oHardcodedOrderType != null)
                {
                    comboOrderType.Items.Add(oHardcodedOrderType);
                    comboOrderType.SelectedItem = oHardcodedOrderType;
                    comboOrderType.Enabled = appObject.User.ValidateSecurity("CanOverrideHardcodedOrderTypes");
                }

                chxCreditHoldOverride.Checked = oQuote.SkipCreditHold;

                // Index 1 stands for an alternate quote and index 0 for a regular one, so the
                // combo needs at least two items.
                comboAlternateQuote.SelectedIndex = oQuote.IsAlternateQuote ? 1 : 0;
                if (oQuote.IsNewQuote)
                {
                    SetBlankAnswer(comboAlternateQuote);
                }

                // Pricing type is set only when the pricing type combo is not blanked.
                if (!SetBlankAnswer(comboPricingType))
                {
                    comboPricingType.SelectedItem = oQuote.MarkupType;
                }

                // The single & does not short-circuit, so SetBlankAnswer runs on the retention
                // picker even when the quote has no retention bill date. The stored date is
                // written only when it is set and the picker was not blanked.
                if (oQuote.RetentionBillDate != DateTime.MinValue & !SetBlankAnswer(dtpRetentionBillDate))
                {
                    dtpRetentionBillDate.Value = oQuote.RetentionBillDate;
                }
            }

            // Runs on every load, with or without a quote, and receives the quote reference as it
            // stands.
            RefreshLeadTimeDisplay(oQuote);

            // Only a load without header XML pushes the client and status into the custom control,
            // with null custom XML. This branch reads oQuote without checking it, so a quote has
            // to be set before such a load.
            if (!bHasHeaderData && quoteHeaderCustomInterface != null)
            {
                ZALDETIA.BaseQuoteHeaderCustomControl.IBaseQuoteHeaderCustomControlParams oCustomParams = new ZALDETIA.BaseQuoteHeaderCustomControl.IBaseQuoteHeaderCustomControlParams();
                oCustomParams.ClientID = oQuote.ClientID;
                oCustomParams.CustomXML = null;
                oCustomParams.QuoteStatus = oQuote.Status;
                quoteHeaderCustomInterface.UpdateQuoteHeader(oCustomParams);
            }

            if (m_oProgrammingPoints != null)
            {
                // The field map is built once, on the first load that has programming points, and
                // the same map is passed on each later load.
                if (m_oFields == null)
                {
                    BuildFields();
                }
                ProgrammingPoints.AfterQuoteHeaderLoadedParam oLoadedParam = new ProgrammingPoints.AfterQuoteHeaderLoadedParam(appObject, oQuote, m_oFields);
                m_oProgrammingPoints.AfterQuoteHeaderLoaded(oLoadedParam);
            }

            // Cleared last, after the after-load programming point, so every assignment above,
            // including any that point makes, happens in loading mode.
            bLoading = false;
        }

        /// <summary>
        /// Replaces the whole map on each call rather than adding to the old one, so calling it
        /// again does not hit duplicate keys.
        /// </summary>
        public void LoadInternalControlNames()
        {
            internalControlNames = new Dictionary<string, string>();
            internalControlNames.Add(REQUIRED_DATA_FIELD_PURCHASEORDER, "txtPurchaseOrder");
            internalControlNames.Add(REQUIRED_DATA_FIELD_SHIPPINGMETHOD, "comShippingMethod");
            internalControlNames.Add(REQUIRED_DATA_FIELD_SHIPPINGZONE, "comboShippingZone");
            // "Branch" and ShippingBranch both name comboBranch; several other pairs below also
            // share a control, such as DateRequested and "NeededBy".
            internalControlNames.Add("Branch", "comboBranch");
            internalControlNames.Add(REQUIRED_DATA_FIELD_SALESTERMS, "comboSalesTerms");
            internalControlNames.Add(REQUIRED_DATA_FIELD_DROPNUMBER, "textDropNumber");
            internalControlNames.Add("Comment", "textComment");
            internalControlNames.Add(REQUIRED_DATA_FIELD_DISCOUNT, "comboDiscount");
            internalControlNames.Add("CustomDiscount", "textCustomDiscount");
            internalControlNames.Add(REQUIRED_DATA_FIELD_FOB, "comboFOB");
            internalControlNames.Add(REQUIRED_DATA_FIELD_INSTALLATION, "comboInstallation");
            internalControlNames.Add("BoxTaxCodePercentage", "textBoxTaxCodePercentage");
            internalControlNames.Add(REQUIRED_DATA_FIELD_LEADTIME, "txtLeadTime");
            internalControlNames.Add("SiteMeasureStatus", "comboSiteMeasureStatus");
            internalControlNames.Add(REQUIRED_DATA_FIELD_PRICINGTYPE, "comboPricingType");
            internalControlNames.Add("BoxQuoteHeaderExpandableField", "comboBoxQuoteHeaderExpandableField");
            internalControlNames.Add(REQUIRED_DATA_FIELD_BUSINESSSEGMENT, "comboBusinessSegment");
            internalControlNames.Add(REQUIRED_DATA_FIELD_ORDERTYPE, "comboOrderType");
            internalControlNames.Add(REQUIRED_DATA_FIELD_ALTERNATEQUOTE, "comboAlternateQuote");
            internalControlNames.Add(REQUIRED_DATA_FIELD_HELDITEMDELIVERYMETHOD, "cmbHeldItemDeliveryMethod");
            internalControlNames.Add(REQUIRED_DATA_FIELD_PROMOTION, "cmbPromotion");
            internalControlNames.Add("NeededBy", "dtNeededBy");
            internalControlNames.Add(REQUIRED_DATA_FIELD_COMPLETIONDATE, "dtCompletionDate");
            internalControlNames.Add(REQUIRED_DATA_FIELD_LOADDATE, "dtLoadDate");
            internalControlNames.Add("SiteMeasureDate", "dtSiteMeasureDate");
            internalControlNames.Add("Expandable", "dtExpandable");
            internalControlNames.Add(REQUIRED_DATA_FIELD_RETENTIONBILLDATE, "dtpRetentionBillDate");
            internalControlNames.Add(REQUIRED_DATA_FIELD_ORDERCOMMENT, "textComment");
            internalControlNames.Add(REQUIRED_DATA_FIELD_SALESPERSON, "comboSalesPerson");
            internalControlNames.Add(REQUIRED_DATA_FIELD_CLIENTTAXCODE, "txtTaxCode");
            internalControlNames.Add(REQUIRED_DATA_FIELD_DATEREQUESTED, "dtNeededBy");
            internalControlNames.Add(REQUIRED_DATA_FIELD_RUSH, "comboRush");
            internalControlNames.Add(REQUIRED_DATA_FIELD_SHIPDATE, "dtShipDate");
            internalControlNames.Add(REQUIRED_DATA_FIELD_SHIPPINGBRANCH, "comboBranch");
            internalControlNames.Add(REQUIRED_DATA_FIELD_SITEMEASUREMENT, "comboSiteMeasureStatus");
            internalControlNames.Add(REQUIRED_DATA_FIELD_QUOTE_EFFECTIVE_DATE, "edpQuoteEffectiveDateHost");
        }

        /// <summary>
        /// Forwards the request to the custom header control and does nothing if none is hosted.
        /// </summary>
        public void AcquireDirtyData()
        {
            if (quoteHeaderCustomInterface != null)
            {
                quoteHeaderCustomInterface.AcquireDirtyData();
            }
        }

        /// <summary>
        /// Passes the opportunity on only when a custom header control is hosted; otherwise the
        /// call has no effect.
        /// </summary>
        public void OpportunitySet(ZALDETIA.CommonLibrary.Quotation.Opportunity opportunity)
        {
            if (quoteHeaderCustomInterface != null)
            {
                quoteHeaderCustomInterface.OpportunitySet(opportunity);
            }
        }
    }
}
