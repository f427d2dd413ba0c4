/*
 * Holds the in-memory state of one quotation: its identity, client and project links, dates,
 * pricing totals with their override flags, preference values, special-order, credit, workflow and
 * scheduling data. Several fields are given explicit starting values instead of type defaults,
 * such as a version of -1, a next child number of 1, a workflow timestamp taken when the instance
 * is created, and verification and two-step markup enums set to Pending and NotSet. The static
 * QuoteSetDirty event is shared by all instances, so one subscriber hears dirty notifications from
 * every quote. The parameterless constructor passes a default PersonalInfoTag to the other
 * constructor, so every instance built this way goes through that single path.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Preferences;
using WeltaRia.WebCommon;
using TraceTool;
using System.Linq;
using ZALDETIA.CommonLibrary.Scheduling;

namespace ZALDETIA.CommonLibrary.Quotation
{
    public partial class clsQuotation : WELLERIABinarySerialization
    {
        // NOTE: THIS IS DEPRECATED!!! NO NEW ONES SHOULD BE ADDED! Constants should get split to their own file or elsewhere.
        #region constants
        private const int EFFECTIVE_DATE_DEFAULT_TODAY = 1;
        /// <summary>
        /// The two effective-date codes, 1 and 2, are different values so they can be told apart
        /// when stored or compared as plain ints; reusing either number for another choice would
        /// make the two defaults indistinguishable.
        /// </summary>
        private const int EFFECTIVE_DATE_DEFAULT_ORDER_DATE = 2;
        /// <summary>
        /// Two separate version numbers are kept with different types: this int is 2 while the
        /// Int16 below is 1. They are independent, so raising one does not change the other.
        /// </summary>
        private const int SerializationVersion = 2;
        private const Int16 m_iBinarySerializeVersion = 1;
        #endregion

        #region member variables/properties
        //mem vars
        private QuoteShippingInfo m_oQuoteShippingInfo;
        private int m_iCustomerPaymentTermsID;
        private PersonalInfoTag oPIT;
        private Guid gQuotationID;
        private Guid gClientID;
        private Guid m_gParentClientID;
        private bool m_bHasNoManufacturerLines;
        private string sQuotationName;
        private string sProjectName;
        private int m_iProjectID;
        private ProjectData m_oProjectInfo;
        private CustomOrderVerificationFields m_oOrderVerificationFields;
        private string m_sQuotationAddress;
        private QuoteRelationShipList alParentQuotes;
        private QuoteRelationShipList alChildQuotes;
        /// <summary>
        /// Both ID lists start as null rather than empty, so any code that adds to them must create
        /// the list first or it will throw a NullReferenceException.
        /// </summary>
        private List<Guid> m_alLoadedLineItemMasterIDs = null;
        private List<Guid> m_alDeleteLineItemMasterIDs = null;
        /// <summary>
        /// Being public const, this string is copied into each assembly that reads it at compile
        /// time, so changing its value needs those assemblies rebuilt before they see the new text.
        /// </summary>
        public const string EMPTY_XML = "Empty";
        private string sxmlCertification;
        private string sxmlAcknowledgement;
        private string sUserQuoteNumber;
        private string sAdditionalFields;
        private string sPreferences;
        private QuotePaymentList m_lQuotePayments;
        private byte[] m_btNewQuoteQuestionValues;
        private string m_sToken;
        /// <summary>
        /// Starts false, so a freshly built quote reports no header change until something sets it.
        /// </summary>
        private bool bQuoteHeaderFieldsChanged = false;
        private bool m_bHasLinesThatHaveNotBeenOrdered = false;
        /// <summary>
        /// Starts at Quote.acIGNORE rather than the int default of 0, so a new quote carries that
        /// code before any status is assigned.
        /// </summary>
        private int m_iPOStatusCode = Quote.acIGNORE; // mem leftover from I/1 days
		private CanceledStatus m_eCanceled;
        private DateTime dtFirstOrderDate;
        private QuoteTypes qtQuoteType;
        private bool bReadOnly;
        /// <summary>
        /// Starting at DateTime.MinValue means any real timestamp compares as later than it.
        /// </summary>
        private System.DateTime dtLastServerUpdate = DateTime.MinValue;
        /// <summary>
        /// Starts at -1 rather than 0, so a fresh instance can be told apart from one holding data
        /// version 0.
        /// </summary>
        private int quotedataversion = -1;
        private ChildQuoteTypes m_eChildType;
        private FOB eFOB;
        private QuoteStatus status;
        private ScheduledStatus m_eManufacturingStatus;
        private QuoteLocations location;
        /// <summary>
        /// The dealer vendor and attachment lists also start as null, so callers must create them
        /// before adding items.
        /// </summary>
        private DealerVendorQuoteList m_alDealerVendors = null;
        private QuoteAttachmentList m_alQuoteAttachments = null;
        private string sDropNumber;
        private Guid gShippingZoneID;
        private LineItemMasterList oLineItemMasterList;
        private LineItemMasterList alLineItemMasterListToDelete;
        /// <summary>
        /// An untyped ArrayList stores its items as object, so each item must be cast back when
        /// read, and a wrong type only fails at run time.
        /// </summary>
        private ArrayList alAllLineItemMasters;
        private clsQuoteHeader oQuoteHeader;
        private double dTotalSalesTax;
        private double dTotalFreightCharges;
        private double dTotalDealerTax1;
        private double dTotalDealerTax2;
        private double dTotalDealerSH;
        private double dTotalDealerH;
        private double dTotalDealerMisc;
        private int m_iRevisionNumber;
        private int m_iChangeOrderNumber;
        private int m_iEventID;
        /// <summary>
        /// Each of the five dealer totals above (Tax1, Tax2, SH, H, Misc) has a matching OverRide
        /// flag here. The sales tax and freight totals have none.
        /// </summary>
        private bool bTotalDealerTax1OverRide;
        private bool bTotalDealerTax2OverRide;
        private bool bTotalDealerSHOverRide;
        private bool bTotalDealerHOverRide;
        private bool bTotalDealerMiscOverRide;
        private ClientsStruct client;
        private ClientsStruct m_oProjOwner;
        private EDILineItemsStruct lineitems;
        private string m_sNotes;
        private Opportunity m_oOpportunity;
        private int m_iWindowStore = 0;
        private List<ManagedAccessory> m_ManagedAccessories;
        private bool m_bManagedAccessoriesDirty;
        private bool m_bPrefinishSelected;
        private bool m_bPrefinishDefaulted;
        private string sPONumber;
        private string m_sCPRNumber;
        private string sDealerPONumber;
        private string sIntegrationID;
        private string sIntegrationID2;
        private long iIntegrationIDINT;
        private long iIntegrationIDINT2;
        private Guid gJobSiteID;
        private System.DateTime dtDateRequested;
        private System.DateTime dtExpirationDate;
        private System.DateTime dtCreationDate;
        private System.DateTime dtOrderDate;
        private System.DateTime dtShipDate;
        private Guid gShippingMethodID;
        private bool m_bIsAlternateQuote;
        private QuoteErrors quoteError;
        private string quoteErrorMessage;
        private QuoteFlags eQuoteFlag;
        private string sQuoteFlagMessage;
        private string sTrackingNumber;
        private ArrayList alExtraFields;
        private bool bDepositRequired;
        private bool bDepositReceived;
        private bool bRush;
        private bool bSkipCreditHold;
        private bool m_bHold;
        /// <summary>
        /// Verification starts as Pending instead of the enum's first value, so a new quote is
        /// never in an unset verification state.
        /// </summary>
        private QuoteVerificationStatuses m_eQuoteVerificationStatus = QuoteVerificationStatuses.Pending;
        private int m_iWorkflowQueueStatus = 0;
        /// <summary>
        /// DateTime.Now is read in local time once per instance while it is being built. A quote
        /// created at 09:15 therefore starts with 09:15 as its last queue change, not
        /// DateTime.MinValue.
        /// </summary>
        private DateTime m_dWorkflowQueueLastChangedDate = DateTime.Now;
        private MarkupTypes markupType;
        private MarkupTypes m_eMarkupTypeFromDealerPoint;
        private Guid gTwoStepCompanyID;
        /// <summary>
        /// Starts as NotSet, so two-step markup pricing stays unselected until it is assigned.
        /// </summary>
        private WeltaRia.WebCommon.TwoStepCompanyMarkupPriceTypes m_eTwoStepCompanyMarkupPriceType = WeltaRia.WebCommon.TwoStepCompanyMarkupPriceTypes.NotSet;
        private int m_iClientTaxCodeID;
        private SetupChargeList alSetupCharges;
        private bool bSendOrderAcknowledgement;
        private OrderAcknowledgementTypes etOrderAcknowledgementType;
        private System.DateTime dtOrderAcknowledgementDate;
        private float fMarginAmtPreference;
        private float fMarginPctPreference;
        private float fCPCMarginAmtPreference;
        private float fCPCMarginPctPreference;
        private float fTwoStepMarginAmtPreference;
        private float fTwoStepMarginPctPreference;
        private double dTax1Preference;
        private double dTax2Preference;
        private float fFreightPctPreference;
        private float fFreightAmtPreference;
        private float fLaborAmtPreference;
        private float fLaborPctPreference;
        private bool bFreightTaxablePreference;
        private bool bLaborTaxablePreference;
        private string sDisclaimerPreference; // DISCLAIMER CONTENT PREFS
        private clsPreferencesList alConfiguratorPreferences;
        private clsNamefValueList alAdditionalDiscounts;
        private DiscountCodeList alDiscountCodePreferences;
        private DiscountCodeList alCustomerListPriceCodePreferences;
        private clsNameValueList alSpecialHeaderData;
        private LineItemTouchTimeList m_alTouchTimePreferences;
        private double m_dTax1Manufacturer; //per quote manufacturer level tax
        private double m_dTax2Manufacturer; //per quote manufacturer level tax
        private ClientShippingInfo oShippingInfo;
        private DateTime dtLoadDate;
        private DateTime dtCompletionDate;
        private string sPayTermsCode;
        private string sSalesRepCode;
        private int m_iWasCertified;
        private int m_iQuoteHeaderExpandableField;
        private bool m_bQuoteHeaderExpandableBitField;
        private int m_iPriceBookID;
        private int m_iQuoteTemplateID;
        private bool m_bForecast;
        private bool m_bWasBooked = false;
        private double m_dDiscountPercent;
        private double m_dDiscountAmount;
        private double m_dPaymentDiscountPercent;
        private double m_dPaymentDiscountAmount;
        private double m_dTaxRatePercent;
        private double m_dTaxRateAmount;
        private PaymentInformation m_oPaymentInformation;
		private PaymentInformation m_oDepositInformation;
        private bool m_bStartedAsPO;
        private QuoteWarrantyInfo m_oWarrantyInfo;
        private DateTime m_dtStartQuoteDate;
        private DateTime m_dtStartOrderDate;
        private DateTime m_dtStartShipDate;
        private DateTime m_dtStopQuoteDate;
        private DateTime m_dtStopOrderDate;
        private DateTime m_dtStopShipDate;
        private int m_iPOOrderRoutingID;
        private double m_dSpecialRoutingCharge;
        private bool m_bShipFullOrder;
        private bool m_bPackedForExport;
        private int m_iClientDisclaimerID;
        private float m_fPriceAdjustmentFactor;
		private bool m_bSpecialOrderApproval;
        private bool m_bSpecialOrderQuote;
        private bool m_bSpecialOrderUserRequestedReview;
        private int m_iSpecialOrderStatusID;
        private SpecialOrderWorkStatuses m_eSpecialOrderWorkStatus;
        private string m_sSpecialOrderExtraFieldsXml;
        private bool m_bSpecialOrderProcessComplete;
        private string m_sSpecialOrderApprovalNotes;
        private string m_sSpecialOrderAttachmentFileName;
        private byte[] m_btSpecialOrderAttachmentData;
        /// <summary>
        /// The name and data arrays hold several attachments next to the single-file pair above. A
        /// byte[][] is an array of separate byte buffers, one per entry, each of which may differ
        /// in length.
        /// </summary>
        private string[] m_sSpecialOrderAttachmentFileNameMulti;
        private byte[][] m_btSpecialOrderAttachmentDataMulti;
        private bool m_bSpecialOrderQuoteSoft;
        private DateTime m_dtSpecialOrderExpireDate;
        private bool m_bSpecialOrderQuantityReapproval;
        private string m_sShipHash;
        private int m_iCustomerTaxCodeID;
        private DateTime m_dtPriceProtectionDate;
        private bool m_PriceProtection;
        private PriceProtectionStatuses m_ePriceProtectionStatus;
        private string m_sCreditRGA;
	    private Boolean m_CreditPriorYear;
        private bool m_CreditInternal;
        private double m_dRestockPct;
        private string m_sCreditMemoNumber;
        private string m_sCreditComments;
        private double m_dCreditCashDiscountPct;
        private string m_sInvoiceID;
        private double m_dCreditDiffAmt1;
        private double m_dCreditDiffAmt2;
        private double m_dCreditDiffAmt3;
        private bool m_SpecialOrderEngineerOnOrder;
        private Guid m_gSpecialOrderAssignedToUserID;
        private DateTime m_dtEngineeringDate;
        private Guid m_gSpecialOrderOwnerUserID;
        private DateTime m_dtFirstSentToEngineeringDate;
        private Guid m_gSourceQuoteID;
        private QuoteStatus m_oPreServerProcessingStatus;
        private DateTime m_dtOrderDateTime;
        private bool m_bMadeDirtyByClickingMainToolbar;
        private bool m_bTempFlag = false;
        private bool m_bReturnQuote;
        private int m_iNextItemID;
        private bool m_bIsInvoiced;
        /// <summary>
        /// The child counter starts at 1, not 0, so the first number handed out from a fresh
        /// instance is 1.
        /// </summary>
        private int m_iNextChildNumber = 1;
        private double m_dPrecalculatedTotalManufacturerPrice;
        private int m_iPrecalculatedTotalNumberOfDoors;
        private SiteMeasurementStatuses m_iSiteMeasurementStatus;
        private DateTime m_dtSiteMeasurementDate;
        private bool m_bPartialDataOnly;
        private double m_dSessionDefaultDiscount;
        private DateTime m_dELRDFromServer;
        private QuoteConstructionType m_eConstructionType;
        private QuoteConstructionSubType m_eConstructionSubType;
        private int m_iBusinessSegmentID;
        private int m_iOrderType;
        private List<int> m_lBrandsAllowed;
        private int m_iCurrencyID;
        private DateTime m_dtLastQuoteHeaderChange;
        private bool m_bXMLEDIImport;
        private ServiceTypes m_eServiceType;
        private bool m_bPKCustomSetupChargeRemoved;
        private bool m_bAllLinesPastLRD;
        private QuoteWFInfo m_oWorkflowInfo;
        private TemplateInfo m_oTemplateInfo;
        private InsuranceChargeList m_lInsuranceCharges;
        private DateTime m_dtRetentionBillDate;
        private Guid m_ShippingBranchID;
        private CanceledStatus m_ePreviousCancelledStatus;
        private bool m_bShipDateLocked;
        private double m_dTotalDealerPrice;
        private double m_dTotalTwoStepPrice;
        private double m_dTotalCustomerPrice;
        private DevFundStatuses m_eDevFundStatus;
        private DateTime m_dtDevFundDate;
        private decimal m_decDevFundEst;
        #endregion

        #region EVENTS
        /// <summary>
        /// The event is static, so one subscription hears every clsQuotation instance. The handler
        /// is told whether the edit was heavy and which quote went dirty. A subscriber stays referenced
        /// by this event until it unsubscribes.
        /// </summary>
        public static event OnQuoteSetDirtyHandler QuoteSetDirty;
        #endregion

        #region PUBLIC METHODS

        /// <summary>
        /// Chaining with this(...) sends construction through the PersonalInfoTag constructor with
        /// a default argument. The field initializers above run once, before that constructor's
        /// body, and not again for this one.
        /// </summary>
        public clsQuotation()
            : this(default(PersonalInfoTag))
        {
        }

        #endregion
    }
}
