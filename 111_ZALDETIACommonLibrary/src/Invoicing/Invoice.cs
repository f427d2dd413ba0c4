/*
 * Holds one invoice's header data, money totals, line items, credit memos, setup charges and
 * insurance charges, and turns them into one XML string. Outside code fills most members through
 * plain get/set properties that store a value and do no checks or math. The install-charge totals
 * are computed on every read by summing the line items, and InstallCharges also depends on
 * HasBeenSaved. GenerateXML reads nearly all of this state, plus the XML that child objects build
 * for themselves, into an InvoiceXML root. It walks LineItems, CreditMemos, SetupCharges and
 * InsuranceCharges with no null checks, so those collections must be set first.
 */
using System;
using System.Collections.Generic;
using System.Xml;

using ZALDETIA.CommonLibrary.Scheduling;
using ZALDETIA.CommonLibrary.Quotation;
using System.Text;
using System.Linq;
using System.Collections;

namespace ZALDETIA.CommonLibrary.Invoicing
{
    /// <summary>
    /// The type only holds data and serializes it. Amounts come in mixed types: most charges and
    /// taxes are double, while discounts, cash deposits, surtax and the computed install totals are
    /// decimal. Any rounding or summing between them happens outside this class.
    /// </summary>
    public class Invoice : IPrintableInvoice
    {
        public const int DECIMAL_ROUND        = 2; //controls price rounding for storage;
        public const int DECIMAL_ROUND_REPORT = 2; //controls price rounding for reports;
        private Guid m_gInvoiceID;
        private Guid m_gQuoteID;
        private string m_sInvoiceNumber;
        private DateTime m_dtInvoiceDate;
        /// <summary>
        /// The constructor and the BillTo setter both assign a newly constructed ContactInfo, so
        /// this field is never null.
        /// </summary>
        private ZALDETIA.CommonLibrary.Scheduling.ContactInfo m_oBillTo;
        private ZALDETIA.CommonLibrary.Scheduling.ContactInfo m_oShipTo;
        private String m_sSalesPersonName;
        private string m_sSalesRepCode;
        private Guid m_gShippingZoneID;
        private string m_sShippingZone;
        private Guid m_gShippingMethodID;
        private string m_sShippingMethod;
        private FOB   m_eFOB;
        private string m_sFreightCode;
        private Guid m_gShippingChargeID;
        private Guid m_gTruckingMethodID;
        /// <summary>
        /// Starts at -1 rather than 0 in the constructor. GenerateXML writes the integer as is, so
        /// an invoice where this is never set serializes it as "-1".
        /// </summary>
        private int m_iAccountingPackage;
        private int m_iInvoiceSource;
        /// <summary>
        /// An integer counter, separate from the string InvoiceNumber. Both are serialized as their
        /// own elements.
        /// </summary>
        private int m_iCurrentInvoiceNumber;
        private string m_sSalesOrderNumber;
        private string m_sPurchaseOrderNumber;
        private DateTime m_dtIntegrationDate;

        // Amounts
        private double m_fTax1;
        private double m_fTax2;
        /// <summary>
        /// Kept as a string, not a Guid. GenerateXML writes it back as the same text.
        /// </summary>
        private string m_gTaxID;
        private double m_fShippingAndHandlingCharges;
        private double m_fPackaging;
        private double m_fSubTotal;
        private double m_fGrandTotal;

        private string m_sExtraData;
        private string m_sIntegrationExtraData;
        private Guid m_gClientID;
        private string m_sClientIntegrationID;
        private string m_sPayTermsCode;
        private string m_sPayTerms;
        /// <summary>
        /// The install-charge getters and GenerateXML read this collection. The getters cope with
        /// null, but GenerateXML reads Count directly.
        /// </summary>
        private LIOrderCollection m_oLineItems;
        /// <summary>
        /// Credit memos are not written as a separate section. GenerateXML appends each one as
        /// another LineItem element after the real line items.
        /// </summary>
        private CreditMemoItemCollection m_oCreditMemos;
        private double m_fCredits;
        private DateTime m_dtLastUpdate;
        private bool m_bPrinted;
        private string m_sMemo;
        private string m_sQuoterUserName;
        private DateTime m_dtLatestShipDate;
        private DateTime m_dtShipDate;
        private string m_sIntegrationStatus;
        private bool m_bIsCreditOnly;
        private string m_sQuotesContact;
        private string m_sPromotionName;


        // Amounts
        private double    m_TotalDealerTax1;
        private double    m_TotalDealerTax2;
        private double    m_TotalDealerShippingAndHandling;
        private double    m_TotalDealerPackaging;
        private double    m_TotalInvoicedSalesTax1;
        private double    m_TotalInvoicedSalesTax2;
        private double    m_TotalInvoicedShippingAndHandlingCharges;
        private double    m_TotalInvoicedPackagingCharges;
        /// <summary>
        /// These four discount totals are decimal auto-properties. The constructor sets them to
        /// zero, and GenerateXML writes them in "N" format.
        /// </summary>
        public decimal TotalDealerDiscount { get; set; }
        public decimal TotalCustomerDiscount { get; set; }
        public decimal TotalInvoicedDiscount { get; set; }
        public decimal Discount { get; set; }
        private bool      m_StatusCreditMemos;
        private DateTime m_FirstOrderDate;
        private DateTime m_OrderDate;
        private string m_sFax;
        private string m_sEmail;
        private int    m_iInvoiceMethod;
        private string m_sQuoteName;

        /// <summary>
        /// Switches how InstallCharges is computed: before saving, each line's pending
        /// to-be-invoiced install amount is added in; after saving, it is not.
        /// </summary>
        private bool m_HasBeenSaved;
        /// <summary>
        /// Given its default here, so the constructor does not set it.
        /// </summary>
        private bool m_HasExistingInvoice = false;

        private double m_fExtraCharges;
        private double m_fMiscCharges;
        private double m_fTotalDealerMiscCharges;
        private double m_fTotalInvoicedMiscCharges;

        private decimal m_dCashDeposits;
        private decimal m_dTotalSalesOrderCashDeposits;
        private decimal m_dTotalInvoicedCashDeposits;

        private double m_fTotalSetupChargesDealer;
        private double m_fInvSetupCharges;
        private double m_fSetupChargesInThisInvoice;
        /// <summary>
        /// Created here, at declaration, rather than in the constructor. The SetupCharges setter
        /// can replace it, and GenerateXML enumerates whatever list it holds.
        /// </summary>
        private List<SetupCharge> m_alSetupCharges = new List<SetupCharge>();


        // currency
        private String m_sCurrencyName;

        // Shipping Branch Name
        private String m_sShippingBranch;

        // Freight Charges
        private double m_fFreightCharges;
        private double m_fTotalSalesOrderFreightCharges;
        private double m_fTotalInvoicedFreightCharges;
        // Labor Charges
        private double m_fLaborCharges;
        private double m_fTotalSalesOrderLaborCharges;
        private double m_fTotalInvoicedLaborCharges;

        // Customer tax amounts
        private double m_fTotalSalesOrderCustomerTax1;
        private double m_fTotalSalesOrderCustomerTax2;

        // Surtax
        private decimal  m_dSurtaxRate;
        private decimal  m_dSurtaxLimit;
        private decimal  m_dSurtax;
        private decimal  m_dTotalSurtax;
        private decimal  m_dInvoicedSurtax;

        // Retention charges
        private double m_fRetentionCharges;
        /// <summary>
        /// Starts as an empty string here instead of null, unlike most string fields, which the
        /// constructor sets to null.
        /// </summary>
        private string m_sRetentionIDs = "";

        /// <summary>
        /// Both override flags start false. GenerateXML writes them with bool.ToString, so they
        /// come out as "True" or "False", not 0/1.
        /// </summary>
        private bool m_bTotalDealerTax1IsOverridden = false;
        private bool m_bTotalDealerTax2IsOverridden = false;

        /// <summary>
        /// Sets every field to a known starting value: Guid.Empty for ids, DateTime.MinValue for
        /// dates, zero for amounts, and null or empty for strings. Collection and contact objects
        /// are created new, so GenerateXML can run on a fresh instance without dereferencing a null
        /// collection.
        /// </summary>
        public Invoice()
        {
            // GenerateXML treats DateTime.MinValue as "no date" for FirstOrderDate, OrderDate and
            // IntegrationDate, and leaves those elements empty. The other dates are formatted even
            // when they hold MinValue.
            this.m_FirstOrderDate            = DateTime.MinValue;
            // Goes through the OrderDate property rather than the field. The setter only stores
            // the value, so the effect is the same.
            this.OrderDate                   = DateTime.MinValue;
            this.m_gInvoiceID                = Guid.Empty;
            this.m_gQuoteID                  = Guid.Empty;
            // Many strings start as null. GenerateXML passes them straight to WriteString, which
            // writes an element with no text for a null value.
            this.m_sInvoiceNumber            = null;
            this.m_dtInvoiceDate             = DateTime.MinValue;
            // Both contacts start as empty ContactInfo objects, so GenerateXML always finds
            // something to embed under BillTo and ShipTo.
            this.m_oBillTo                   = new ContactInfo();
            this.m_oShipTo                   = new ContactInfo();
            this.m_sSalesPersonName          = null;
            this.m_sSalesRepCode             = null;
            this.m_gShippingZoneID           = Guid.Empty;
            this.m_sShippingZone             = null;
            this.m_gShippingMethodID         = Guid.Empty;
            this.m_sShippingMethod           = null;
            this.m_eFOB                      = FOB.NONE;
            this.m_sFreightCode                = null;
            this.m_gShippingChargeID         = Guid.Empty;
            this.m_gTruckingMethodID         = Guid.Empty;
            // AccountingPackage and InvoiceSource start at -1, while CurrentInvoiceNumber and
            // InvoiceMethod start at 0.
            this.m_iAccountingPackage        = -1;
            this.m_iInvoiceSource            = -1;
            this.m_iCurrentInvoiceNumber     = 0;
            this.m_sSalesOrderNumber         = null;
            this.m_sPurchaseOrderNumber      = null;
            this.m_dtIntegrationDate         = DateTime.MinValue;
            this.m_fTax1                     = 0;
            this.m_fTax2                     = 0;
            this.m_gTaxID                    = Guid.Empty.ToString();
            this.m_fShippingAndHandlingCharges = 0;
            this.m_fPackaging                = 0;
            this.m_fSubTotal                 = 0;
            this.m_fGrandTotal               = 0;
            this.m_sExtraData                = null;
            this.m_sIntegrationExtraData     = null;
            this.m_gClientID                 = Guid.Empty;
            this.m_sClientIntegrationID      = null;
            this.m_sPayTermsCode             = null;
            this.m_sPayTerms                 = null;
            // Empty collections let the install getters return zero and let GenerateXML write an
            // empty LineItems element for a new invoice.
            this.m_oLineItems                = new LIOrderCollection();
            this.m_oCreditMemos              = new CreditMemoItemCollection();
            this.m_fCredits                  = 0;
            this.m_dtLastUpdate              = DateTime.MinValue;
            this.m_bPrinted                  = false;
            this.m_sMemo                     = null;
            this.m_sQuoterUserName           = null;
            this.m_dtLatestShipDate          = DateTime.MinValue;
            this.m_dtShipDate                = DateTime.MinValue;
            this.m_sIntegrationStatus        = null;
            this.m_bIsCreditOnly             = false;
            // QuotesContact starts as an empty string, so GenerateXML adds no raw fragment for it
            // until a value is assigned.
            this.m_sQuotesContact            = string.Empty;
            this.m_sPromotionName            = string.Empty;
            this.TotalDealerDiscount         = decimal.Zero;
            this.TotalCustomerDiscount       = decimal.Zero;
            this.TotalInvoicedDiscount       = decimal.Zero;
            this.Discount                    = decimal.Zero;
            m_sFax                           = string.Empty;
            m_sEmail                         = string.Empty;
            m_iInvoiceMethod                 = 0;
            m_sQuoteName                     = string.Empty;
            m_HasBeenSaved                   = false;
            m_sCurrencyName                  = string.Empty;
            m_sShippingBranch                = string.Empty;
            // InsuranceCharges is an auto-property with no initializer, so this line is the only
            // reason GenerateXML's foreach over it has a list to walk.
            InsuranceCharges                 = new InsuranceChargeList();
        }

        /// <summary>
        /// A stored flag with a field default of false. Nothing else in this class reads it.
        /// </summary>
        public bool HasExistingInvoice
        {
            get { return m_HasExistingInvoice; }
            set { m_HasExistingInvoice = value; }
        }

        /// <summary>
        /// This is a summated query of all the sales order LI dealer install
        /// </summary>
        public decimal TotalDealerSalesOrderInstallationCharges
        {
            // Recomputed on every read by adding each line item's TotalDealerInstallCharges. A
            // null or empty LineItems gives 0. The result is decimal, so a sum too large for
            // decimal would throw rather than wrap.
            get
            {
                decimal total = 0;
                if (LineItems != null)
                {
                    foreach(LIOrder obj in LineItems)
                    {
                        total += obj.TotalDealerInstallCharges;
                    }
                }
                return total;
            }
        }
                /// <summary>
        /// This is a summated query of all the sales order LI customer install
        /// </summary>
        public decimal TotalCustomerSalesOrderInstallationCharges
        {
            // Same loop as the dealer total, but it adds TotalCustomerInstallCharges, so the two
            // can differ when line items price install work differently for dealer and customer.
            get
            {
                decimal total = 0;
                if (LineItems != null)
                {
                    foreach(LIOrder obj in LineItems)
                    {
                        total += obj.TotalCustomerInstallCharges;
                    }
                }
                return total;
            }
        }

        /// <summary>
        /// This is the install charge summation for this invoice
        /// (NOTE: it is currently the total, since we do not have percentages yet);
        /// </summary>
        public decimal InstallCharges
        {
            // Sums each line's install amount already on this invoice, plus its
            // still-to-be-invoiced amount while the invoice is unsaved. Example with two lines:
            // in-this-invoice 10 and 5, to-be-invoiced 20 and 0. Unsaved, the result is 10+20+5+0
            // = 35. After HasBeenSaved is set, it is 15.
            get 
            {     
                decimal total = 0;
                if (LineItems != null)
                {
                    foreach(LIOrder obj in LineItems)
                    {
                        // HasBeenSaved is read once for each line. Changing it while the loop runs
                        // could mix the two rules, but normally it is constant for the whole sum.
                        total += obj.InstallChargesInThisInvoice + (HasBeenSaved ? Convert.ToDecimal(0) : obj.InstallChargesToBeInvoiced);
                    }
                }
                return total;
            }
        }

        public decimal TotalInvoicedInstallCharges
        {
            // Adds each line's InvoicedInstallCharges, an amount separate from the in-this-invoice
            // figure that InstallCharges uses. A null LineItems gives 0.
            get
            {     
                decimal total = 0;
                if (LineItems != null)
                {
                    foreach(LIOrder obj in LineItems)
                    {
                        total += obj.InvoicedInstallCharges;
                       
                    }
                }
                return total;
            }
        }
        #region "Surtax Calculations"
        
        /// <summary>
        /// The surtax members are plain stored values. This class never derives Surtax from
        /// SurtaxRate or SurtaxLimit. GenerateXML writes Surtax, SurtaxLimit and SurtaxRate in "N"
        /// format.
        /// </summary>
        public decimal InvoicedSurtax
        {

            get { return m_dInvoicedSurtax; }
            set { m_dInvoicedSurtax = value; }
        }

        public decimal TotalSurtax
        {
            get { return m_dTotalSurtax; }
            set { m_dTotalSurtax = value; }
        }

        public decimal Surtax
        {
            get { return m_dSurtax; }
            set { m_dSurtax = value; }
        }
    
        public decimal SurtaxRate
        {
            get { return m_dSurtaxRate; }
            set { m_dSurtaxRate = value; }
        }

        public decimal SurtaxLimit
        {
            get { return m_dSurtaxLimit; }
            set { m_dSurtaxLimit = value; }
        }
        #endregion        

        /// <summary>
        /// This is a totaled summation of all the setup charges found in the line item's tab;
        /// </summary>     
        public double TotalSetupCharges 
        {
            // Backed by m_fTotalSetupChargesDealer. GenerateXML writes this value under the
            // element name TotalSalesOrderSetupCharges.
            get { return this.m_fTotalSetupChargesDealer; }
            set { this.m_fTotalSetupChargesDealer = value; }
        }

        /// <summary>
        /// The customer-priced counterpart of TotalSetupCharges. It is serialized as
        /// TotalCustomerSalesOrderSetupCharges.
        /// </summary>
        public double TotalCustomerSetupChargesForQuote { get; set; }

        /// <summary>
        /// Picks which stored total to return; nothing is recalculated. With TotalSetupCharges = 80
        /// and TotalCustomerSetupChargesForQuote = 100, passing true returns 100 and passing false
        /// returns 80.
        /// </summary>
        public double TotalSetupChargesForQuote(bool customerPrice)
        {
            return customerPrice ? TotalCustomerSetupChargesForQuote : TotalSetupCharges;
        }

        /// <summary>
        /// This is a totaled summation of all the invoiced setup charges found in the  Invoice setup charges;
        /// </summary>
        public double InvoicedSetupCharges
        {
            // Stored in m_fInvSetupCharges and written under the element name
            // TotalInvoicedSetupCharges.
            get {
                return this.m_fInvSetupCharges;
            }
            set
            {
                this.m_fInvSetupCharges = value;
            }
        }

        /// <summary>
        /// Stored only. GenerateXML does not read this value.
        /// </summary>
        public double SetupChargesInThisInvoice
        {
            get {
                return this.m_fSetupChargesInThisInvoice;
            }
            set
            {
                this.m_fSetupChargesInThisInvoice = value;
            }
        }

        /// <summary>
        /// This is the list of reoccuring setup charges found within the current invoice;
        /// </summary>
        public List<SetupCharge> SetupCharges
        {
            get
            {
                return m_alSetupCharges;
            }
            // Accepts any list, including null. GenerateXML then runs foreach over it, so a null
            // list would fail there.
            set
            {
                m_alSetupCharges = value;
            }
        }

        /// <summary>
        /// Assigned in the constructor. Like SetupCharges, it must be non-null when GenerateXML
        /// runs.
        /// </summary>
        public InsuranceChargeList InsuranceCharges { get; set; }

        /// <summary>
        /// Insurance totals are stored doubles. GenerateXML writes them with plain ToString, not
        /// "N".
        /// </summary>
        public double  TotalSalesOrderCustomerInsuranceCharges { get; set; }

        public double TotalInvoicedCustomerInsuranceCharges { get; set; }

        /// <summary>
        /// GenerateXML writes this with plain ToString (no group separators, current culture),
        /// unlike the "N"-formatted charge elements.
        /// </summary>
        public double ExtraCharges
        {
            get
            {
                return m_fExtraCharges;
            }
            set
            {
                m_fExtraCharges = value;
            }
        }

        /// <summary>
        /// GenerateXML reads the backing field rather than this property. Since the getter just
        /// returns the field, the result is the same.
        /// </summary>
        public double MiscCharges
        {
            get
            {
                return m_fMiscCharges;
            }
            set
            {
                m_fMiscCharges = value;
            }
        }

        /// <summary>
        /// The only input besides line-item data that changes a computed value: it decides whether
        /// InstallCharges includes pending to-be-invoiced amounts.
        /// </summary>
        public bool HasBeenSaved
        {
            get
            {
                return m_HasBeenSaved;
            }
            set
            {
                m_HasBeenSaved = value;
            }
        }

        public string PromotionName
        {
            get
            {
                return m_sPromotionName;
            }
            set
            {
                m_sPromotionName = value;
            }
        }

        /// <summary>
        /// A DateTime.MinValue here is written as an empty FirstOrderDate element, not as a
        /// formatted date.
        /// </summary>
        public DateTime FirstOrderDate
        {
            get
            {
                return this.m_FirstOrderDate;
            }
            set
            {
                this.m_FirstOrderDate = value;
            }
        }

        public DateTime OrderDate
        {
            get
            {
                return this.m_OrderDate;
            }
            set
            {
                this.m_OrderDate = value;
            }
        }


        //  Dealer Tax.
        public double TotalDealerTax1
        {
            get
            {
                return  m_TotalDealerTax1;
            }
            set
            {
                 m_TotalDealerTax1 = value;
            }
        }
        public double TotalDealerTax2
        {
            get
            {
                return  m_TotalDealerTax2;
            }
            set
            {
                 m_TotalDealerTax2 = value;
            }
        }

        /// <summary>
        /// Stored alongside TotalDealerTax1. Setting the flag does not lock or change the tax value
        /// in this class.
        /// </summary>
        public bool TotalDealerTax1IsOverridden
        {
            get { return m_bTotalDealerTax1IsOverridden; }
            set { m_bTotalDealerTax1IsOverridden = value; }
        }

        public bool TotalDealerTax2IsOverridden
        {
            get { return m_bTotalDealerTax2IsOverridden; }
            set { m_bTotalDealerTax2IsOverridden = value; }
        }

        public double TotalDealerShippingAndHandling
        {
            get
            {
                return  m_TotalDealerShippingAndHandling;
            }
            set
            {
                 m_TotalDealerShippingAndHandling = value;
            }
        }
        public double TotalDealerPackaging
        {
            get
            {
                return  m_TotalDealerPackaging;
            }
            set
            {
                 m_TotalDealerPackaging = value;
            }
        }

        /// <summary>
        /// This is a totaled summation of all the misc charges found in the  line item's tab
        /// </summary>
        public double TotalDealerMiscCharges
        {
            // Set from outside. GenerateXML reads its backing field directly for the
            // TotalDealerMiscCharges element.
            get { return m_fTotalDealerMiscCharges; }
            set { m_fTotalDealerMiscCharges = value; }
        }

        /// <summary>
        /// This is a totaled summation of all the invoiced misc charges found in the  line item's tab
        /// </summary>
        public double TotalInvoicedMiscCharges
        {
            get { return m_fTotalInvoicedMiscCharges; }
            set { m_fTotalInvoicedMiscCharges = value; }
        }

        /// <summary>
        /// This is a totaled summation of all the Cash Deposits found in the  line item's tab
        /// </summary>
        public decimal CashDeposits
        {
            // Decimal, unlike most charges here. It is written with decimal.ToString, which keeps
            // the value's scale, so 50.00m is written as 50.00.
            get { return m_dCashDeposits; }
            set { m_dCashDeposits = value; }
        }

        /// <summary>
        /// This is a totaled summation of all the Sales Order Cash Deposits found
        /// on line items in the invoice
        /// </summary>
        public decimal TotalSalesOrderCashDeposits
        {
            get { return m_dTotalSalesOrderCashDeposits; }
            set { m_dTotalSalesOrderCashDeposits = value; }
        }

        /// <summary>
        /// This is a totaled summation of all the Invoiced Cash Deposits found
        /// on line items in the invoice
        /// </summary>
        public decimal TotalInvoicedCashDeposits
        {
            get { return m_dTotalInvoicedCashDeposits; }
            set { m_dTotalInvoicedCashDeposits = value; }
        }

        //  Invoiced Sales Tax.
        public double  TotalInvoicedSalesTax1
        {
            get
            {
                return  m_TotalInvoicedSalesTax1;
            }
            set
            {
                 m_TotalInvoicedSalesTax1 = value;
            }
        }

        public double TotalInvoicedSalesTax2
        {
            get
            {
                return m_TotalInvoicedSalesTax2;
            }
            set
            {
                m_TotalInvoicedSalesTax2 = value;
            }
        }




        public double TotalInvoicedShippingAndHandlingCharges
        {
            get
            {
                return  m_TotalInvoicedShippingAndHandlingCharges;
            }
            set
            {
                 m_TotalInvoicedShippingAndHandlingCharges = value;
            }
        }


        public double TotalInvoicedPackagingCharges
        {
            get
            {
                return  m_TotalInvoicedPackagingCharges;
            }
            set
            {
                 m_TotalInvoicedPackagingCharges = value;
            }
        }


        public bool StatusCreditMemos
        {
            get
            {
                return m_StatusCreditMemos;
            }
            set
            {
                m_StatusCreditMemos = value;
            }
        }

        /// <summary>
        /// Written with Guid.ToString, which gives the hyphenated 32-hex-digit form. An unset id is
        /// written as Guid.Empty in that form.
        /// </summary>
        public Guid InvoiceID
        {
            get
            {
                return m_gInvoiceID;
            }
            set
            {
                m_gInvoiceID = value;
            }
        }

        public Guid QuoteID
        {
            get
            {
                return m_gQuoteID;
            }
            set
            {
                m_gQuoteID = value;
            }
        }

        /// <summary>
        /// Also what ToString returns. The constructor leaves it null, so a new invoice's ToString
        /// gives null.
        /// </summary>
        public string InvoiceNumber
        {
            get
            {
                return m_sInvoiceNumber;
            }
            set
            {
                m_sInvoiceNumber = value;
            }
        }

        /// <summary>
        /// Written with ToShortDateString on every call, even when it is still DateTime.MinValue.
        /// The current culture decides the date pattern.
        /// </summary>
        public DateTime InvoiceDate
        {
            get
            {
                return m_dtInvoiceDate;
            }
            set
            {
                m_dtInvoiceDate = value;
            }
        }

        public ZALDETIA.CommonLibrary.Scheduling.ContactInfo BillTo
        {
            get
            {
                return m_oBillTo;
            }
            set
            {
                // Stores a new ContactInfo built from the assigned value, so the getter returns a
                // different instance from the one the caller passed in.
                m_oBillTo = new ZALDETIA.CommonLibrary.Scheduling.ContactInfo(value);
            }
        }

        public ZALDETIA.CommonLibrary.Scheduling.ContactInfo ShipTo
        {
            get
            {
                return m_oShipTo;
            }
            set
            {
                // Same as BillTo: the assigned contact is passed to the ContactInfo constructor
                // and the new instance is kept.
                m_oShipTo = new ZALDETIA.CommonLibrary.Scheduling.ContactInfo(value);
            }
        }

        public String SalesPersonName
        {
            get
            {
                return m_sSalesPersonName;
            }
            set
            {
                m_sSalesPersonName = value;
            }
        }

        public string SalesRepCode
        {
            get
            {
                return m_sSalesRepCode;
            }
            set
            {
                m_sSalesRepCode = value;
            }
        }

        public Guid ShippingZoneID
        {
            get
            {
                return m_gShippingZoneID;
            }
            set
            {
                m_gShippingZoneID = value;
            }
        }

        public string ShippingZone
        {
            get
            {
                return m_sShippingZone;
            }
            set
            {
                m_sShippingZone = value;
            }
        }

        public Guid ShippingMethodID
        {
            get
            {
                return m_gShippingMethodID;
            }
            set
            {
                m_gShippingMethodID = value;
            }
        }

        public string ShippingMethod
        {
            get
            {
                return m_sShippingMethod;
            }
            set
            {
                m_sShippingMethod = value;
            }
        }

        /// <summary>
        /// GenerateXML writes this enum with ToString, which gives the member name, such as NONE
        /// for a new invoice.
        /// </summary>
        public FOB FOB
        {
            get
            {
                return m_eFOB;
            }
            set
            {
                m_eFOB = value;
            }
        }

        public string FreightCode
        {
            get
            {
                return m_sFreightCode;
            }
            set
            {
                m_sFreightCode = value;
            }
        }

        public Guid ShippingChargeID
        {
            get
            {
                return m_gShippingChargeID;
            }
            set
            {
                m_gShippingChargeID = value;
            }
        }

        public Guid TruckingMethodID
        {
            get
            {
                return m_gTruckingMethodID;
            }
            set
            {
                m_gTruckingMethodID = value;
            }
        }

        /// <summary>
        /// An integer written as its decimal text. The constructor starts it at -1.
        /// </summary>
        public int AccountingPackage
        {
            get
            {
                return m_iAccountingPackage;
            }
            set
            {
                m_iAccountingPackage = value;
            }
        }

        public int InvoiceSource
        {
            get
            {
                return m_iInvoiceSource;
            }
            set
            {
                m_iInvoiceSource = value;
            }
        }

        /// <summary>
        /// Independent of InvoiceNumber; nothing here keeps the two in step.
        /// </summary>
        public int CurrentInvoiceNumber
        {
            get
            {
                return m_iCurrentInvoiceNumber;
            }
            set
            {
                m_iCurrentInvoiceNumber = value;
            }
        }

        public string SalesOrderNumber
        {
            get
            {
                return m_sSalesOrderNumber;
            }
            set
            {
                m_sSalesOrderNumber = value;
            }
        }

        public string PurchaseOrderNumber
        {
            get
            {
                return m_sPurchaseOrderNumber;
            }
            set
            {
                m_sPurchaseOrderNumber = value;
            }
        }

        /// <summary>
        /// The only date besides FirstOrderDate and OrderDate that GenerateXML skips when it equals
        /// DateTime.MinValue.
        /// </summary>
        public DateTime IntegrationDate
        {
            get
            {
                return m_dtIntegrationDate;
            }
            set
            {
                m_dtIntegrationDate = value;
            }
        }

        public double Tax1
        {
            get
            {
                return m_fTax1;
            }
            set
            {
                m_fTax1 = value;
            }
        }

        public double Tax2
        {
            get
            {
                return m_fTax2;
            }
            set
            {
                m_fTax2 = value;
            }
        }

        /// <summary>
        /// GenerateXML calls ToString on this string, which returns the same text.
        /// </summary>
        public string TaxID
        {
            get
            {
                return m_gTaxID;
            }
            set
            {
                m_gTaxID = value;
            }
        }

        /// <summary>
        /// GenerateXML writes this value under the element name FreightCharges. The FreightCharges
        /// property is written separately, as CustomerFreightCharges.
        /// </summary>
        public double ShippingAndHandlingCharges
        {
            get
            {
                return m_fShippingAndHandlingCharges;
            }
            set
            {
                m_fShippingAndHandlingCharges = value;
            }
        }

        public double Packaging
        {
            get
            {
                return m_fPackaging;
            }
            set
            {
                m_fPackaging = value;
            }
        }

        /// <summary>
        /// SubTotal and GrandTotal are stored as assigned. This class does not add up line items or
        /// charges to produce them.
        /// </summary>
        public double SubTotal
        {
            get
            {
                return m_fSubTotal;
            }
            set
            {
                m_fSubTotal = value;
            }
        }

        public double GrandTotal
        {
            get
            {
                return m_fGrandTotal;
            }
            set
            {
                m_fGrandTotal = value;
            }
        }

        public string ExtraData
        {
            get
            {
                return m_sExtraData;
            }
            set
            {
                m_sExtraData = value;
            }
        }

        public string IntegrationExtraData
        {
            get
            {
                return m_sIntegrationExtraData;
            }
            set
            {
                m_sIntegrationExtraData = value;
            }
        }

        public Guid ClientID
        {
            get
            {
                return m_gClientID;
            }
            set
            {
                m_gClientID = value;
            }
        }

        /// <summary>
        /// Do not use this attribute as it just gets dragged along from the client upon loading line item non-core data
        /// </summary>
        public string ClientIntegrationID
        {
            get
            {
                return m_sClientIntegrationID;
            }
            set
            {
                m_sClientIntegrationID = value;
            }
        }

        public string PayTermsCode
        {
            get
            {
                return m_sPayTermsCode;
            }
            set
            {
                m_sPayTermsCode = value;
            }
        }

        public string PayTerms
        {
            get
            {
                return m_sPayTerms;
            }
            set
            {
                m_sPayTerms = value;
            }
        }

        public LIOrderCollection LineItems
        {
            get
            {
                return m_oLineItems;
            }
            // Accepts null. The install getters then return 0, but GenerateXML needs a non-null
            // collection because it reads Count with no check.
            set
            {
                m_oLineItems = value;
            }
        }

        public CreditMemoItemCollection CreditMemos
        {
            get
            {
                return m_oCreditMemos;
            }
            // GenerateXML writes each entry through GenerateLineItemXML, so this must be non-null
            // when it runs.
            set
            {
                m_oCreditMemos = value;
            }
        }

        /// <summary>
        /// Written with plain double ToString, not "N", so 1234.5 is written as 1234.5 rather than
        /// 1,234.50.
        /// </summary>
        public double Credits
        {
            get
            {
                return m_fCredits;
            }
            set
            {
                m_fCredits = value;
            }
        }

        public DateTime LastUpdate
        {
            get
            {
                return m_dtLastUpdate;
            }
            set
            {
                m_dtLastUpdate = value;
            }
        }

        /// <summary>
        /// Written as 1 or 0 by converting the bool to an integer.
        /// </summary>
        public bool Printed
        {
            get
            {
                return m_bPrinted;
            }
            set
            {
                m_bPrinted = value;
            }
        }

        public string Fax
        {
            get
            {
                return m_sFax;
            }
            set
            {
                m_sFax = value;
            }
        }

        public string Email
        {
            get
            {
                return m_sEmail;
            }
            set
            {
                m_sEmail = value;
            }
        }

        public int InvoiceMethod
        {
            get
            {
                return m_iInvoiceMethod;
            }
            set
            {
                m_iInvoiceMethod = value;
            }
        }

        public string QuoteName
        {
            get
            {
                return m_sQuoteName;
            }
            set
            {
                m_sQuoteName = value;
            }
        }
        public string Memo
        {
            get { return m_sMemo; }
            set { m_sMemo = value; }
        }

        public string QuoterUserName
        {
            get { return m_sQuoterUserName; }
            set { m_sQuoterUserName = value; }
        }

        public DateTime LatestShipDate
        {
            get { return m_dtLatestShipDate; }
            set { m_dtLatestShipDate = value; }
        }

        public DateTime ShipDate
        {
            get { return m_dtShipDate; }
            set { m_dtShipDate = value; }
        }

        public string IntegrationStatus
        {
            get { return m_sIntegrationStatus; }
            set { m_sIntegrationStatus = value; }
        }

        /// <summary>
        /// Like Printed, written as 1 or 0. The override flags, by contrast, are written as
        /// True/False text.
        /// </summary>
        public bool IsCreditOnly
        {
            get { return m_bIsCreditOnly; }
            set { m_bIsCreditOnly = value; }
        }
        /// <summary>
        /// Expected to hold ready-made XML. GenerateXML writes it raw, with no enclosing element,
        /// directly inside the root when it is non-empty.
        /// </summary>
        public string QuotesContact
        {
            get { return m_sQuotesContact; }
            set { m_sQuotesContact = value; }
        }

        // currency
        public string CurrencyName
        {
            get
            {
                return m_sCurrencyName;
            }
            set
            {
                m_sCurrencyName = value;
            }
        }

        // Shipping Branch Name
        public string ShippingBranch
        {
            get
            {
                return m_sShippingBranch;
            }
            set
            {
                m_sShippingBranch = value;
            }
        }

        public double LaborCharges
        {
            get
            {
                return m_fLaborCharges;
            }
            set
            {
                m_fLaborCharges = value;
            }
        }

        /// <summary>
        /// Labor totals are stored doubles, written in "N" format along with LaborCharges.
        /// </summary>
        public double TotalSalesOrderLaborCharges
        {
            get {

                return m_fTotalSalesOrderLaborCharges;
            }
            set {
                m_fTotalSalesOrderLaborCharges = value;
            }
        }

        public double TotalInvoicedLaborCharges
        {
            get {
                return m_fTotalInvoicedLaborCharges;
            }
            set {
                m_fTotalInvoicedLaborCharges = value;
            }
        }

        /// <summary>
        /// This attribute is the same as the shipping and handling charges; this was the invoice the same way the Setup charges
        /// are invoice attributes... and also to be more legacy like
        /// </summary>
        public double FreightCharges
        {
            // Separate from ShippingAndHandlingCharges. GenerateXML writes this under
            // CustomerFreightCharges, and writes ShippingAndHandlingCharges under FreightCharges.
            get
            {
                return m_fFreightCharges;
            }
            set
            {
                m_fFreightCharges = value;
            }
        }

        public double TotalSalesOrderFreightCharges
        {
            get {

                return m_fTotalSalesOrderFreightCharges;
            }
            set {
                m_fTotalSalesOrderFreightCharges = value;
            }
        }

        public double TotalInvoicedFreightCharges
        {
            get {
                return m_fTotalInvoicedFreightCharges;
            }
            set {
                m_fTotalInvoicedFreightCharges = value;
            }
        }

        public double TotalSalesOrderCustomerTax1
        {
            get {

                return m_fTotalSalesOrderCustomerTax1;
            }
            set {
                m_fTotalSalesOrderCustomerTax1 = value;
            }
        }

        public double TotalSalesOrderCustomerTax2
        {
            get
            {
                return m_fTotalSalesOrderCustomerTax2;
            }
            set
            {
                m_fTotalSalesOrderCustomerTax2 = value;
            }
        }

        /// <summary>
        /// Written in "N" format near the end of the XML.
        /// </summary>
        public double RetentionCharges
        {
            get
            {
                return m_fRetentionCharges;
            }
            set
            {
                m_fRetentionCharges = value;
            }
        }

        /// <summary>
        /// Starts as an empty string from its field initializer. GenerateXML does not serialize it.
        /// </summary>
        public string RetentionIDs
        {
            get
            {
                return m_sRetentionIDs;
            }
            set
            {
                m_sRetentionIDs = value;
            }
        }

        public override string ToString()
        {
            // Returns the invoice number, which is null until it is assigned.
            return this.m_sInvoiceNumber;
        }
        
        /// <summary>
        /// Builds the whole invoice as one XML string in a fixed element order. Scalar fields
        /// become text elements. Contacts, line items and credit memos come from their own
        /// GenerateXML methods and are embedded raw. Setup and insurance charges are written field
        /// by field. Computed install totals are evaluated during this call, so HasBeenSaved at
        /// call time affects the output.
        /// </summary>
        public string GenerateXML()
        {
            StringBuilder sb = new StringBuilder();
            // The writer appends into sb. The XmlWriterSettings come from XmlSettingHelper.
            XmlWriter writer = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());

            // A single index variable shared by every loop below; each loop resets it.
            int i;

            //'start of XML file
            writer.WriteStartElement("InvoiceXML");

            // InvoiceID
            writer.WriteStartElement("InvoiceID");
            writer.WriteString(this.InvoiceID.ToString());
            writer.WriteEndElement();
            
            // QuoteID
            writer.WriteStartElement("QuoteID");
            writer.WriteString(this.QuoteID.ToString());
            writer.WriteEndElement();

            // QuoteName
            writer.WriteStartElement("QuoteName");
            writer.WriteString(this.QuoteName);
            writer.WriteEndElement();

            // InvoiceNumber
            writer.WriteStartElement("InvoiceNumber");
            writer.WriteString(this.InvoiceNumber);
            writer.WriteEndElement();
            
            // Invoice Date
            writer.WriteStartElement("InvoiceDate");
            writer.WriteString(this.InvoiceDate.ToShortDateString());
            writer.WriteEndElement();
                        
            // BillTo
            writer.WriteStartElement("BillTo");
            // WriteRaw inserts the contact's XML without escaping, so that text must already be
            // well-formed to keep the document valid.
            if(this.BillTo != null)
                writer.WriteRaw(this.BillTo.GenerateXML());            
            writer.WriteEndElement();
            
            // ShipTo
            writer.WriteStartElement("ShipTo");
            if(this.ShipTo != null)
                writer.WriteRaw(this.ShipTo.GenerateXML());            
            writer.WriteEndElement();

            // SalesPersonName
            writer.WriteStartElement("SalesPersonName");
            writer.WriteString(this.SalesPersonName);
            writer.WriteEndElement();

            // SalesRepCode
            writer.WriteStartElement("SalesRepCode");
            writer.WriteString(this.SalesRepCode);
            writer.WriteEndElement();

            // ShippingZoneID
            writer.WriteStartElement("ShippingZoneID");
            writer.WriteString(this.ShippingZoneID.ToString());
            writer.WriteEndElement();

            // ShippingZone
            writer.WriteStartElement("ShippingZone");
            writer.WriteString(this.ShippingZone);
            writer.WriteEndElement();

           // ActShippingZones  
            string sActShippingZones = string.Empty;  
            // One pass over all work orders of all line items collects the distinct shipping zones
            // and methods. Order of first appearance is kept.
            ArrayList alZones = new ArrayList();  

            string sActShippingMethods = string.Empty;  
            ArrayList alMethod = new ArrayList();  

            for(i = 0; i < this.LineItems.Count; i++)  
            {  
                LIOrder oLIOrder = (LIOrder) this.LineItems[i];  
                // Line items with no WorkOrders collection add nothing to either list.
                if(oLIOrder.WorkOrders != null)  
                {  
                    for(int j = 0; j < oLIOrder.WorkOrders.Count; j++)  
                    {  
                        WorkOrderInfoForInvoicing oOrder = oLIOrder.WorkOrders[j];  
                        // Null entries inside a work-order list are skipped.
                        if(oOrder != null)  
                        {  
                            //  Check to see if the Shipping Zone is unique  
                            if(oOrder.WOShippingZone.Trim().Length > 0)  
                            {  
                                sActShippingZones = oOrder.WOShippingZone.Trim();  
                                // ArrayList.IndexOf compares with string equality, which is
                                // ordinal and case-sensitive. After trimming, " North" and "North"
                                // merge, but "north" is kept as a separate entry.
                                if(alZones.IndexOf(sActShippingZones) == -1)  
                                    alZones.Add(sActShippingZones);  
                            }  

                            //  Check to see if the Shipping Method is unique  
                            if(oOrder.WOShippingMethod.Trim().Length > 0)  
                            {  
                                sActShippingMethods = oOrder.WOShippingMethod.Trim();  
                                if(alMethod.IndexOf(sActShippingMethods) == -1)  
                                    alMethod.Add(sActShippingMethods);  
                            }  
                        }  
                    }  
                }  
            }  

            writer.WriteStartElement("ActShippingZones");  
            sActShippingZones = string.Empty;  
            // Joins the distinct zones with ", ". For ["North", "South"] it writes "North, South".
            // With no zones, the element is empty.
            for(i = 0; i < alZones.Count; i++)  
            {  
                sActShippingZones += alZones[i].ToString();  
                if(i < alZones.Count - 1)  
                    sActShippingZones += ", ";  
            }                            
            writer.WriteString(sActShippingZones);  
            writer.WriteEndElement();  

            // ShippingMethodID
            writer.WriteStartElement("ShippingMethodID");
            writer.WriteString(this.ShippingMethodID.ToString());
            writer.WriteEndElement();

            // ShippingMethod
            writer.WriteStartElement("ShippingMethod");
            writer.WriteString(this.ShippingMethod);
            writer.WriteEndElement();

            // ActShippingMethods
            writer.WriteStartElement("ActShippingMethods");
            sActShippingMethods = string.Empty;
            // Same join for methods, written next to ShippingMethod rather than beside
            // ActShippingZones.
            for(i = 0; i < alMethod.Count; i++)
            {
                sActShippingMethods += alMethod[i].ToString();
                if(i < alMethod.Count - 1)
                    sActShippingMethods += ", ";
            }
            writer.WriteString(sActShippingMethods);
            writer.WriteEndElement();

            // FOB
            writer.WriteStartElement("FOB");
            writer.WriteString(this.FOB.ToString());
            writer.WriteEndElement();

            // FreightCode
            writer.WriteStartElement("FreightCode");
            writer.WriteString(this.FreightCode);
            writer.WriteEndElement();

            // ShippingChargeID
            writer.WriteStartElement("ShippingChargeID");
            writer.WriteString(this.ShippingChargeID.ToString());
            writer.WriteEndElement();

            // TruckingMethodID
            writer.WriteStartElement("TruckingMethodID");
            writer.WriteString(this.TruckingMethodID.ToString());
            writer.WriteEndElement();

            // AccountingPackage
            writer.WriteStartElement("AccountingPackage");
            writer.WriteString(this.AccountingPackage.ToString());
            writer.WriteEndElement();

            //InvoiceSource
            writer.WriteStartElement("InvoiceSource");
            writer.WriteString(this.InvoiceSource.ToString());
            writer.WriteEndElement();

            // CurrentInvoiceNumber
            writer.WriteStartElement("CurrentInvoiceNumber");
            writer.WriteString(this.CurrentInvoiceNumber.ToString());
            writer.WriteEndElement();

            // SalesOrderNumber
            writer.WriteStartElement("SalesOrderNumber");
            writer.WriteString(this.SalesOrderNumber);
            writer.WriteEndElement();

            // PurchaseOrderNumber
            writer.WriteStartElement("PurchaseOrderNumber");
            writer.WriteString(this.PurchaseOrderNumber);
            writer.WriteEndElement();

            // IntegrationDate
            writer.WriteStartElement("IntegrationDate");
            // An unset IntegrationDate gives an empty element instead of the formatted minimum
            // date.
            if (this.IntegrationDate != DateTime.MinValue)
            {
                writer.WriteString(this.IntegrationDate.ToShortDateString());
            }
            writer.WriteEndElement();

            // FirstOrderDate
            writer.WriteStartElement("FirstOrderDate");
            if (this.FirstOrderDate != DateTime.MinValue)
            {
                writer.WriteString(this.FirstOrderDate.ToShortDateString());
            }
            writer.WriteEndElement();

            // OrderDate
            writer.WriteStartElement("OrderDate");
            if (this.OrderDate != DateTime.MinValue)
            {
                writer.WriteString(this.OrderDate.ToShortDateString());
            }
            writer.WriteEndElement();

            // TotalDealerDiscount
            writer.WriteStartElement("TotalDealerDiscount");
            // "N" uses group separators and the current culture's default number of decimals, so
            // 1234.5 is written as 1,234.50 under en-US.
            writer.WriteString(this.TotalDealerDiscount.ToString("N"));
            writer.WriteEndElement();

            // TotalCustomerDiscount
            writer.WriteStartElement("TotalCustomerDiscount");
            writer.WriteString(this.TotalCustomerDiscount.ToString("N"));
            writer.WriteEndElement();

            // TotalInvoicedDiscount
            writer.WriteStartElement("TotalInvoicedDiscount");
            writer.WriteString(this.TotalInvoicedDiscount.ToString("N"));
            writer.WriteEndElement();

            // Discount
            writer.WriteStartElement("Discount");
            writer.WriteString(this.Discount.ToString("N"));
            writer.WriteEndElement();

            // Tax1
            writer.WriteStartElement("Tax1");
            writer.WriteString(this.Tax1.ToString("N"));
            writer.WriteEndElement();

            // Tax2
            writer.WriteStartElement("Tax2");
            writer.WriteString(this.Tax2.ToString("N"));
            writer.WriteEndElement();

            // Tax1IsOverride
            writer.WriteStartElement("TotalDealerTax1IsOverridden");
            // bool.ToString writes True or False here.
            writer.WriteString(this.TotalDealerTax1IsOverridden.ToString());
            writer.WriteEndElement();

            // Tax2Override
            writer.WriteStartElement("TotalDealerTax2IsOverridden");
            writer.WriteString(this.TotalDealerTax2IsOverridden.ToString());
            writer.WriteEndElement();

            // TaxID
            writer.WriteStartElement("TaxID");
            writer.WriteString(this.TaxID.ToString());
            writer.WriteEndElement();

            // FreightCharges
            writer.WriteStartElement("FreightCharges");
            // The FreightCharges element carries ShippingAndHandlingCharges. The FreightCharges
            // property appears later as CustomerFreightCharges.
            writer.WriteString(this.ShippingAndHandlingCharges.ToString("N"));
            writer.WriteEndElement();

            // Packaging
            writer.WriteStartElement("Packaging");
            writer.WriteString(this.Packaging.ToString("N"));
            writer.WriteEndElement();

            // SubTotal
            writer.WriteStartElement("SubTotal");
            writer.WriteString(this.SubTotal.ToString("N"));
            writer.WriteEndElement();

            // GrandTotal
            writer.WriteStartElement("GrandTotal");
            writer.WriteString(this.GrandTotal.ToString("N"));
            writer.WriteEndElement();

            //ExtraData
            writer.WriteStartElement("ExtraData");
            writer.WriteString(this.ExtraData);
            writer.WriteEndElement();

            //IntegrationExtraData
            writer.WriteStartElement("IntegrationExtraData");
            writer.WriteString(this.IntegrationExtraData);
            writer.WriteEndElement();

            // ClientID
            writer.WriteStartElement("ClientID");
            writer.WriteString(this.ClientID.ToString());
            writer.WriteEndElement();

            // ClientIntegrationID
            writer.WriteStartElement("ClientIntegrationID");
            writer.WriteString(this.ClientIntegrationID);
            writer.WriteEndElement();

            // PayTermsCode
            writer.WriteStartElement("PayTermsCode");
            writer.WriteString(this.PayTermsCode);
            writer.WriteEndElement();

            // PayTerms
            writer.WriteStartElement("PayTerms");
            writer.WriteString(this.PayTerms);
            writer.WriteEndElement();

            // Credits
            writer.WriteStartElement("Credits");
            // Plain ToString, so the text uses no group separators, unlike the "N" fields around
            // it.
            writer.WriteString(this.Credits.ToString());
            writer.WriteEndElement();

            // PromotionName
            writer.WriteStartElement("PromotionName");
            writer.WriteString(this.PromotionName);
            writer.WriteEndElement();

            // Line Items
            writer.WriteStartElement("LineItems");
            // Each line item supplies its own inner XML, which is wrapped in a LineItem element
            // and inserted raw.
            for(i = 0; i < this.LineItems.Count; i++)
            {
                writer.WriteStartElement("LineItem");
                writer.WriteRaw(this.LineItems[i].GenerateXML());
                writer.WriteEndElement();
            }
            // Credit memos are added to the same LineItems container, as LineItem elements placed
            // after the real line items. Readers of this XML see both kinds side by side.
            for(i=0; i < this.CreditMemos.Count; i++)
            {
                writer.WriteStartElement("LineItem");
                writer.WriteRaw(this.CreditMemos[i].GenerateLineItemXML());
                writer.WriteEndElement();
            }
            writer.WriteEndElement();

            // LastUpdate
            writer.WriteStartElement("LastUpdate");
            // LastUpdate, LatestShipDate and ShipDate are written even when they equal
            // DateTime.MinValue.
            writer.WriteString(this.LastUpdate.ToShortDateString());
            writer.WriteEndElement();

            // Printed
            writer.WriteStartElement("Printed");
            // Convert.ToInt32 turns true into 1 and false into 0.
            writer.WriteString(Convert.ToInt32(this.Printed).ToString());
            writer.WriteEndElement();

            // Memo
            writer.WriteStartElement("Memo");
            writer.WriteString(this.Memo);
            writer.WriteEndElement();

            // QuoterUserName
            writer.WriteStartElement("QuoterUserName");
            writer.WriteString(this.QuoterUserName);
            writer.WriteEndElement();

            // LatestShipDate
            writer.WriteStartElement("LatestShipDate");
            writer.WriteString(this.LatestShipDate.ToShortDateString());
            writer.WriteEndElement();

            // ShipDate
            writer.WriteStartElement("ShipDate");
            writer.WriteString(this.ShipDate.ToShortDateString());
            writer.WriteEndElement();

            // IntegrationStatus
            writer.WriteStartElement("IntegrationStatus");
            writer.WriteString(this.IntegrationStatus);
            writer.WriteEndElement();

            // IsCreditOnly
            writer.WriteStartElement("IsCreditOnly");
            writer.WriteString(Convert.ToInt32(this.IsCreditOnly).ToString());
            writer.WriteEndElement();

            //Extra Charges
            writer.WriteStartElement("ExtraCharges");
            writer.WriteString(this.ExtraCharges.ToString());
            writer.WriteEndElement();

            //Misc Charges 
            writer.WriteStartElement("MiscCharges");
            // Misc charges and cash deposits are read from their fields and written with plain
            // ToString.
            writer.WriteString(this.m_fMiscCharges.ToString());
            writer.WriteEndElement();

            //Total Dealer Misc Charges
            writer.WriteStartElement("TotalDealerMiscCharges");
            writer.WriteString(this.m_fTotalDealerMiscCharges.ToString());
            writer.WriteEndElement();

            //TotalInvoicedMiscCharges
            writer.WriteStartElement("TotalInvoicedMiscCharges");
            writer.WriteString(this.m_fTotalInvoicedMiscCharges.ToString());
            writer.WriteEndElement();

            //Cash Deposits
            writer.WriteStartElement("CashDeposits");
            writer.WriteString(this.m_dCashDeposits.ToString());
            writer.WriteEndElement();

            //TotalSalesOrderCashDeposits
            writer.WriteStartElement("TotalSalesOrderCashDeposits");
            writer.WriteString(this.m_dTotalSalesOrderCashDeposits.ToString());
            writer.WriteEndElement();

            //TotalInvoicedCashDeposits
            writer.WriteStartElement("TotalInvoicedCashDeposits");
            writer.WriteString(this.m_dTotalInvoicedCashDeposits.ToString());
            writer.WriteEndElement();

            //Setup Charges
            writer.WriteStartElement("SetupCharges");
            // One SetupCharge element per entry, in list order. Prices use plain ToString, while
            // the four tax rates use "N".
            foreach (SetupCharge oSC in m_alSetupCharges)
            {
                writer.WriteStartElement("SetupCharge");
                writer.WriteStartElement("Name");
                writer.WriteString(oSC.Name);
                writer.WriteEndElement();
                writer.WriteStartElement("Description");
                writer.WriteString(oSC.Description);
                writer.WriteEndElement();
                writer.WriteStartElement("DealerPrice");
                writer.WriteString(oSC.DealerPrice.ToString());
                writer.WriteEndElement();
                writer.WriteStartElement("CustomerPrice");
                writer.WriteString(oSC.CustomerPrice.ToString());
                writer.WriteEndElement();
                writer.WriteStartElement("Tax1Rate");
                // The element is named Tax1Rate, but its value comes from the setup charge's Tax1
                // property. Tax2 to Tax4 follow the same pattern.
                writer.WriteString(oSC.Tax1.ToString("N"));
                writer.WriteEndElement();
                writer.WriteStartElement("Tax2Rate");
                writer.WriteString(oSC.Tax2.ToString("N"));
                writer.WriteEndElement();
                writer.WriteStartElement("Tax3Rate");
                writer.WriteString(oSC.Tax3.ToString("N"));
                writer.WriteEndElement();

                writer.WriteStartElement("Tax4Rate");
                writer.WriteString(oSC.Tax4.ToString("N"));
                writer.WriteEndElement();

                writer.WriteStartElement("DealerTaxable");
                writer.WriteString(oSC.DealerTaxable.ToString());
                writer.WriteEndElement();

                // Discount elements are written only when the setup charge carries a
                // QuoteDiscountTotals collection. Otherwise the SetupCharge element ends after
                // DealerTaxable.
                if (oSC.QuoteDiscountTotals != null)
                {
                    writer.WriteStartElement("CustomerFreightAmountDiscount");
                    // Every discount value below is read by indexing QuoteDiscountTotals with this
                    // charge's own SetupChargeID. The ten reads all use the same key.
                    writer.WriteString(oSC.QuoteDiscountTotals[oSC.SetupChargeID].CustomerFreightAmountDiscount.ToString("N"));
                    writer.WriteEndElement();

                    writer.WriteStartElement("CustomerLaborAmountDiscount");
                    writer.WriteString(oSC.QuoteDiscountTotals[oSC.SetupChargeID].CustomerLaborAmountDiscount.ToString("N"));
                    writer.WriteEndElement();

                    writer.WriteStartElement("CustomerPriceDiscount");
                    writer.WriteString(oSC.QuoteDiscountTotals[oSC.SetupChargeID].CustomerPriceDiscount.ToString("N"));
                    writer.WriteEndElement();

                    writer.WriteStartElement("CustomerPriceDiscountForChargeCalculation");
                    writer.WriteString(oSC.QuoteDiscountTotals[oSC.SetupChargeID].CustomerPriceDiscountForChargeCalculation.ToString("N"));
                    writer.WriteEndElement();

                    writer.WriteStartElement("DealerHandlingChargeDiscount");
                    writer.WriteString(oSC.QuoteDiscountTotals[oSC.SetupChargeID].DealerHandlingChargeDiscount.ToString("N"));
                    writer.WriteEndElement();

                    writer.WriteStartElement("DealerMiscChargeDiscount");
                    writer.WriteString(oSC.QuoteDiscountTotals[oSC.SetupChargeID].DealerMiscChargeDiscount.ToString("N"));
                    writer.WriteEndElement();

                    writer.WriteStartElement("DealerPackingChargeDiscount");
                    writer.WriteString(oSC.QuoteDiscountTotals[oSC.SetupChargeID].DealerPackingChargeDiscount.ToString("N"));
                    writer.WriteEndElement();

                    writer.WriteStartElement("DealerPriceDiscount");
                    writer.WriteString(oSC.QuoteDiscountTotals[oSC.SetupChargeID].DealerPriceDiscount.ToString("N"));
                    writer.WriteEndElement();

                    writer.WriteStartElement("DealerPriceDiscountForChargeCalculation");
                    writer.WriteString(oSC.QuoteDiscountTotals[oSC.SetupChargeID].DealerPriceDiscountForChargeCalculation.ToString("N"));
                    writer.WriteEndElement();

                    writer.WriteStartElement("DealerShippingChargeDiscount");
                    writer.WriteString(oSC.QuoteDiscountTotals[oSC.SetupChargeID].DealerShippingChargeDiscount.ToString("N"));
                    writer.WriteEndElement();
                }

                writer.WriteEndElement();
            }
            writer.WriteEndElement();

            //Insurance Charges
            writer.WriteStartElement("InsuranceCharges");
            // Only each insurance charge's name, description and customer price are written, with
            // the price in plain ToString.
            foreach (InsuranceCharge oIC in InsuranceCharges)
            {
                writer.WriteStartElement("InsuranceCharge");
                writer.WriteStartElement("Name");
                writer.WriteString(oIC.ChargeName);
                writer.WriteEndElement();
                writer.WriteStartElement("Description");
                writer.WriteString(oIC.Description);
                writer.WriteEndElement();

                writer.WriteStartElement("CustomerPrice");
                writer.WriteString(oIC.CustomerPrice.ToString());
                writer.WriteEndElement();

                writer.WriteEndElement();
            }
            writer.WriteEndElement();


            //Setup Charge Summations
            writer.WriteStartElement("TotalSalesOrderSetupCharges");
            // These summary values are stored figures set from outside, written with plain
            // ToString.
            writer.WriteString(this.m_fTotalSetupChargesDealer.ToString());
            writer.WriteEndElement();

            writer.WriteStartElement("TotalCustomerSalesOrderSetupCharges");
            writer.WriteString(this.TotalCustomerSetupChargesForQuote.ToString());
            writer.WriteEndElement();

            writer.WriteStartElement("TotalInvoicedSetupCharges");
            writer.WriteString(this.m_fInvSetupCharges.ToString());
            writer.WriteEndElement();


            writer.WriteStartElement("TotalSalesOrderCustomerInsuranceCharges");
            writer.WriteString(this.TotalSalesOrderCustomerInsuranceCharges.ToString());
            writer.WriteEndElement();

            writer.WriteStartElement("TotalInvoicedCustomerInsuranceCharges");
            writer.WriteString(this.TotalInvoicedCustomerInsuranceCharges.ToString());
            writer.WriteEndElement();

            //CurrencyName
            writer.WriteStartElement("Currency");
            // A null currency name gives an empty Currency element.
            writer.WriteString(this.m_sCurrencyName);
            writer.WriteEndElement();

            //Shipping Branch Name
            writer.WriteStartElement("ShippingBranch");
            writer.WriteString(this.m_sShippingBranch);
            writer.WriteEndElement();

            // Labor Charges
            writer.WriteStartElement("LaborCharges");
            // Labor, freight, surtax, install and retention amounts from here on use "N" format.
            writer.WriteString(this.LaborCharges.ToString("N"));
            writer.WriteEndElement();

            // Total Sales Order Labor Charges
            writer.WriteStartElement("TotalSalesOrderLaborCharges");
            writer.WriteString(this.TotalSalesOrderLaborCharges.ToString("N"));
            writer.WriteEndElement();

            // Total Invoiced Labor Charges
            writer.WriteStartElement("TotalInvoicedLaborCharges");
            writer.WriteString(this.TotalInvoicedLaborCharges.ToString("N"));
            writer.WriteEndElement();

            // CustomerFreight Charges
            writer.WriteStartElement("CustomerFreightCharges");
            // Carries the FreightCharges property, distinct from the earlier FreightCharges
            // element.
            writer.WriteString(this.FreightCharges.ToString("N"));
            writer.WriteEndElement();

            // TotalSalesOrderFreightCharges
            writer.WriteStartElement("TotalSalesOrderFreightCharges");
            writer.WriteString(this.TotalSalesOrderFreightCharges.ToString("N"));
            writer.WriteEndElement();

            // TotalInvoicedFreightCharges
            writer.WriteStartElement("TotalInvoicedFreightCharges");
            writer.WriteString(this.TotalInvoicedFreightCharges.ToString("N"));
            writer.WriteEndElement();

            writer.WriteStartElement("Surtax");
            writer.WriteString(this.Surtax.ToString("N"));
            writer.WriteEndElement();

            writer.WriteStartElement("SurtaxLimit");
            writer.WriteString(this.SurtaxLimit.ToString("N"));
            writer.WriteEndElement();

            writer.WriteStartElement("SurtaxRate");
            writer.WriteString(this.SurtaxRate.ToString("N"));
            writer.WriteEndElement();

            writer.WriteStartElement("InstallCharges");
            // Reading InstallCharges and the other install totals runs their loops over LineItems
            // now, so these values reflect line items and HasBeenSaved at the time of the call.
            writer.WriteString(this.InstallCharges.ToString("N"));
            writer.WriteEndElement();

            writer.WriteStartElement("TotalInvoicedInstallCharges");
            writer.WriteString(this.TotalInvoicedInstallCharges.ToString("N"));
            writer.WriteEndElement();

            writer.WriteStartElement("TotalDealerSalesOrderInstallationCharges");
            writer.WriteString(this.TotalDealerSalesOrderInstallationCharges.ToString("N"));
            writer.WriteEndElement();

            writer.WriteStartElement("TotalCustomerSalesOrderInstallationCharges");
            writer.WriteString(this.TotalCustomerSalesOrderInstallationCharges.ToString("N"));
            writer.WriteEndElement();

            //Retention Charges
            writer.WriteStartElement("RetentionCharges");
            // The last element before the optional QuotesContact fragment.
            writer.WriteString(this.RetentionCharges.ToString("N"));
            writer.WriteEndElement();

            //Quotes Contact
            if (this.m_sQuotesContact != null && this.m_sQuotesContact.Length > 0)             
            {
                // Inserted raw as the last child of the root. The fragment must be well-formed
                // XML, or the returned string will not parse.
                writer.WriteRaw(this.m_sQuotesContact);
            }

            // Closes InvoiceXML. Every start element above has a matching end, so this closes the
            // root.
            writer.WriteEndElement(); //end of invoicexml

            // Flushing and closing push any buffered output into sb before it is read.
            writer.Flush();
            writer.Close();
            // Returns the text built in sb; no file or stream is involved.
            return sb.ToString();
        }
    }
}
