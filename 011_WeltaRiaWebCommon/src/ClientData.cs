/*
 * Holds one client's billing, pricing, credit, card, integration and contact settings, and
 * converts lists of such clients to and from XML text. GetSerialization walks a ClientDataList and
 * writes each client as a client element under UserManagement and clients. Most values sit in a
 * Value attribute of their own element and some are written as element text. LoadSerialization
 * parses that text back into new ClientData objects, reading attributes by position through
 * GetAttrValue. Nested company and contact data go through the serialization methods of
 * TwoStepCompanyDataList and ClientContactList. The credit card number is the only value passed
 * through the private TripleDES helpers, which share a static key and IV; the boolean flags on the
 * two public methods let a caller load ciphertext without decrypting it and write it back without
 * encrypting it twice.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Xml;
using System.Globalization;
using System.Security.Cryptography;
using System.IO;

namespace WeltaRia.WebCommon
{
    // Provides serialization inplace of visitor pattern, very simple data class.
    public class ClientData
    {
        /// <summary>
        /// Written as the Version attribute of the root element. LoadSerialization never reads it
        /// back, so loading depends only on element names and on the null checks around optional
        /// elements, not on this number.
        /// </summary>
        private const int SerializationVersion = 3;
        /// <summary>
        /// Starts as Guid.Empty. LoadSerialization needs a clientid element in every client and
        /// builds the Guid from its first attribute.
        /// </summary>
        private Guid m_ClientID;
        private string m_ClientName;
        private string m_IntegrationID;
        private string m_BillName;
        private string m_BillTo;
        private string m_BillAddress1;
        private string m_BillAddress2;
        private string m_BillAddress3;
        private string m_BillCity;
        private string m_BillState;
        private string m_BillCountry;
        private string m_BillZip;
        private string m_BillPhone;
        private string m_BillMobilePhone;
        private string m_BillFax;
        private string m_ExtraData;
        /// <summary>
        /// The constructor sets the minimum and maximum markup percent and amount, and both tax
        /// rates, to -1 rather than zero. They are written with the invariant culture, so -1
        /// appears as "-1" in the XML and parses back to -1.
        /// </summary>
        private float m_MinMarkupPct;
        private float m_MaxMarkupPct;
        private float m_MinMarkupAmt;
        private float m_MaxMarkupAmt;
        private double m_dTax1;
        private double m_dTax2;
        private string m_clientSecurityXML;
        private string m_Comment;
        private string m_ClientTerms;
        private bool m_CreditHold;
        private double m_CreditLimit;
        private bool m_bClientHasCreditLimit;
        private int m_ProductionPriority;
        private bool m_NeedsAttention;
        private int m_CurrencyCode;
        private string m_Email;
        private int m_MarkupType;
        private int m_Status;
        private int m_OrderAckType;
        private int m_iClientTaxCodeID;
        private bool m_UseShipToFax;
        private int m_InvoiceMethod;
        private bool m_AutomaticOrderHold;
        private int m_AutomaticOrderHoldDuration;
        private bool m_PrepayStatus;
        /// <summary>
        /// Serialized by its own GetSerialization and embedded raw inside a CompanyData element. On
        /// load it is filled in place through LoadSerialization on the instance the constructor
        /// created.
        /// </summary>
        private TwoStepCompanyDataList m_Company;
        private string m_sBillCounty;
        private Guid m_gDefaultShipAddressID;
        private bool m_bContractAdjustments;
        private bool m_bPORequired;
        private bool m_bInstallation;
        private float m_fCustomUpcharge;
        private int m_iReleaseScreensOption;
        private bool m_bRequireQuoteVerification;
        /// <summary>
        /// The constructor fills 25 slots with empty strings. Serialization names them from
        /// ExtraField1 upward, so slot 0 maps to ExtraField1 and slot 24 to ExtraField25.
        /// </summary>
        private string[] m_sExtraFields;
        private int m_iDealerClientType;
        private int m_iCreditCardType;
        /// <summary>
        /// Holds either plaintext or Base64 TripleDES ciphertext, depending on how the object was
        /// filled. LoadSerialization with decryption yields plaintext; without decryption it keeps
        /// the attribute text exactly as stored.
        /// </summary>
        private string m_sCreditCardNumber;
        private string m_sCreditCardExpirationDate;
        private string m_sCreditCardNameOnCard;
        private string m_sCreditCardStreetAddress;
        private string m_sCreditCardZipCode;
        private int m_iCurrencyID;
        private bool m_bUseCustomerListPriceCodes;
        private DateTime m_dtLastPricingUpdate;
        /// <summary>
        /// The brand and warranty ID lists start empty. GetSerialization writes them only when they
        /// hold entries, and LoadSerialization adds each parsable ID once, so an absent element and
        /// an empty list both come back as an empty list.
        /// </summary>
        private List<int> m_iBrandIDs;
        private List<int> m_iWarrantyIDs;
        /// <summary>
        /// Not assigned by the constructor, so it is null until set or loaded. Both null and an
        /// empty string suppress the SerializedQuotingPreferences element.
        /// </summary>
        private string m_sPreferences;
        private double m_dQuoteClientMarkupSetupCharge;
        private int m_iSalesTerritoryID;
        private double m_dCreditBalance;
        /// <summary>
        /// Starts as Guid.Empty and is always written. On load it is optional, and a missing
        /// element keeps Guid.Empty.
        /// </summary>
        private Guid m_SalesRepID;
        /// <summary>
        /// Created empty by the constructor. Its own GetSerialization output is embedded raw in a
        /// ClientContacts element, which LoadSerialization requires in every client.
        /// </summary>
        private ClientContactList m_alClientContacts;
        /// <summary>
        /// The invoice EDI strings are not assigned by the constructor, so they stay null until a
        /// setter or LoadSerialization gives them a value.
        /// </summary>
        private string m_sInvoiceEDIAssembly;
        private string m_sInvoiceEDIClass;
        private string m_sInvoiceEDIPath;
        private bool m_AutoInvoice;
        private bool m_AutoSendInvoice;
        private bool m_AllowTwoStepCompanyDiscounts;
        private bool m_bEnableAutoGenerateSentQuoteXMLFile;

        /// <summary>
        /// Gives every initialized field a known default. GetSerialization calls ToString on the
        /// billing strings, and ToString on a null string reference throws, so these empty-string
        /// defaults let a freshly built client serialize. Empty strings, zero, false and Guid.Empty
        /// are the usual defaults. Markup limits, tax rates and the hold duration use -1 instead.
        /// LoadSerialization relies on these values for every optional element it finds missing.
        /// </summary>
        public ClientData()
        {
            m_ClientID = Guid.Empty;
            m_ClientName = "";
            m_IntegrationID = "";
            m_BillName = "";
            m_BillTo = "";
            m_BillAddress1 = "";
            m_BillAddress2 = "";
            m_BillAddress3 = "";
            m_BillCity = "";
            m_BillState = "";
            m_BillZip = "";
            m_BillCountry = string.Empty;
            m_BillPhone = "";
            m_BillMobilePhone = "";
            m_BillFax = "";
            m_ExtraData = "";
            m_MinMarkupPct = -1;
            m_MaxMarkupPct = -1;
            m_MinMarkupAmt = -1;
            m_MaxMarkupAmt = -1;
            m_dTax1 = -1;
            m_dTax2 = -1;
            m_clientSecurityXML = "";
            m_sBillCounty = "";
            m_Comment = "";
            m_ClientTerms = "";
            m_CreditHold = false;
            m_NeedsAttention = false;
            m_CreditLimit = 0;
            m_bClientHasCreditLimit = false;
            m_ProductionPriority = 0;
            m_CurrencyCode = 0;
            m_Email = "";
            m_MarkupType = 0;
            m_Status = 0;
            m_OrderAckType = 0;
            m_UseShipToFax = false;
            m_gDefaultShipAddressID = Guid.Empty;
            m_InvoiceMethod = 0;
            m_AutomaticOrderHold = false;
            m_AutomaticOrderHoldDuration = -1;
            m_Company = new TwoStepCompanyDataList();
            m_PrepayStatus = false;
            m_bContractAdjustments = false;
            m_bPORequired = false;
            m_bInstallation = false;
            m_fCustomUpcharge = 0;
            m_iReleaseScreensOption = 0;
            // Assigned through the property, whose setter only stores the value, so the effect is
            // the same as assigning the field.
            RequireQuoteVerification = false;
            // Exactly 25 slots, each set to string.Empty. A freshly built client therefore writes
            // 25 empty ExtraField elements, and LoadSerialization has a slot for each of
            // ExtraField1 through ExtraField25.
            m_sExtraFields = new string[25];
            for (int i = 0 ; i < 25 ; ++i)
                m_sExtraFields[i] = string.Empty;
            m_iCurrencyID = 0;
            m_iDealerClientType = 0;
            m_iCreditCardType = 0;
            m_sCreditCardNumber = "";
            m_sCreditCardExpirationDate = "";
            m_sCreditCardNameOnCard = string.Empty;
            m_sCreditCardStreetAddress = string.Empty;
            m_sCreditCardZipCode = string.Empty;
            m_bUseCustomerListPriceCodes = false;
            // DateTime.MinValue here means no pricing update has been recorded.
            m_dtLastPricingUpdate = DateTime.MinValue;
            m_iBrandIDs = new List<int>();
            m_iWarrantyIDs = new List<int>();
            m_dQuoteClientMarkupSetupCharge = 0;
            m_iSalesTerritoryID = 0;
            m_dCreditBalance = 0;
            // Starts empty. GetSerialization omits the IntegrationGroup element while the value is
            // null or empty, and a missing element leaves this default in place on load.
            IntegrationGroup = string.Empty;
            m_SalesRepID = Guid.Empty;
            // Starts as an empty list so that GetSerialization always has something to embed in
            // the ClientContacts element.
            m_alClientContacts = new ClientContactList();
        }

        

        /// <summary>
        /// Optional on load. When the billcounty element is absent the empty default is kept; when
        /// present, the value comes from its first attribute.
        /// </summary>
        public string BillCounty
        {
            get
            {
                return m_sBillCounty;
            }
            set
            {
                m_sBillCounty = value;
            }
        }

        public bool PrepayStatus
        {
            get
            {
                return m_PrepayStatus;
            }
            set
            {
                m_PrepayStatus = value;
            }
        }

        /// <summary>
        /// The setter replaces the list object itself. GetSerialization reads the backing field
        /// directly and calls GetSerialization on it.
        /// </summary>
        public TwoStepCompanyDataList Company
        {
            get
            {
                return m_Company;
            }
            set
            {
                m_Company = value;
            }
        }

        public int OrderAckType
        {
            get
            {
                return m_OrderAckType;
            }
            set
            {
                m_OrderAckType = value;
            }
        }

        public bool UseShipToFax
        {
            get
            {
                return m_UseShipToFax;
            }
            set
            {
                m_UseShipToFax = value;
            }
        }

        public int InvoiceMethod
        {
            get
            {
                return m_InvoiceMethod;
            }
            set
            {
                m_InvoiceMethod = value;
            }
        }

        public int Status
        {
            get
            {
                return m_Status;
            }
            set
            {
                m_Status = value;
            }
        }

        public int MarkupType
        {
            get
            {
                return m_MarkupType;
            }
            set
            {
                m_MarkupType = value;
            }
        }

        public bool NeedsAttention
        {
            get
            {
                return m_NeedsAttention;
            }
            set
            {
                m_NeedsAttention = value;
            }
        }

        /// <summary>
        /// An auto-property that defaults to false. It is written as element text "True" or
        /// "False", and LoadSerialization parses it with Boolean.Parse only when the element
        /// exists.
        /// </summary>
        public bool UsedForTesting
        {
            get;
            set;
        }

        public bool AutomaticOrderHold
        {
            get
            {
                return m_AutomaticOrderHold;
            }
            set
            {
                m_AutomaticOrderHold = value;
            }
        }

        /// <summary>
        /// Defaults to -1 in the constructor rather than zero.
        /// </summary>
        public int AutomaticOrderHoldDuration
        {
            get
            {
                return m_AutomaticOrderHoldDuration;
            }
            set
            {
                m_AutomaticOrderHoldDuration = value;
            }
        }

        public string BillName
        {
            get
            {
                return m_BillName;
            }
            set
            {
                m_BillName = value;
            }
        }

        public string BillTo
        {
            get
            {
                return m_BillTo;
            }
            set
            {
                m_BillTo = value;
            }
        }

        public string BillAddress1
        {
            get
            {
                return m_BillAddress1;
            }
            set
            {
                m_BillAddress1 = value;
            }
        }

        public string BillAddress2
        {
            get
            {
                return m_BillAddress2;
            }
            set
            {
                m_BillAddress2 = value;
            }
        }

        public string BillAddress3
        {
            get
            {
                return m_BillAddress3;
            }
            set
            {
                m_BillAddress3 = value;
            }
        }

        public string BillCity
        {
            get
            {
                return m_BillCity;
            }
            set
            {
                m_BillCity = value;
            }
        }

        public string BillState
        {
            get
            {
                return m_BillState;
            }
            set
            {
                m_BillState = value;
            }
        }

        public string BillZip
        {
            get
            {
                return m_BillZip;
            }
            set
            {
                m_BillZip = value;
            }
        }

        /// <summary>
        /// GetSerialization writes the billcountry element only when this value is not
        /// string.Empty. On load a missing element therefore leaves the empty default.
        /// </summary>
        public string BillCountry
        {
            get
            {
                return m_BillCountry;
            }
            set
            {
                m_BillCountry = value;
            }
        }

        public string BillPhone
        {
            get
            {
                return m_BillPhone;
            }
            set
            {
                m_BillPhone = value;
            }
        }

        /// <summary>
        /// Optional on load, so client text without a billmobilephone element keeps the empty
        /// default.
        /// </summary>
        public string BillMobilePhone
        {
            get
            {
                return m_BillMobilePhone;
            }
            set
            {
                m_BillMobilePhone = value;
            }
        }

        public string BillFax
        {
            get
            {
                return m_BillFax;
            }
            set
            {
                m_BillFax = value;
            }
        }

        /// <summary>
        /// Written as escaped element text rather than as an attribute, and read back through
        /// InnerText.
        /// </summary>
        public string ExtraData
        {
            get
            {
                return m_ExtraData;
            }
            set
            {
                m_ExtraData = value;
            }
        }

        /// <summary>
        /// A value of -1 is the constructor default. It serializes with the invariant culture, so
        /// 0.15 is written as "0.15" whatever the machine's locale.
        /// </summary>
        public float MinMarkupPct
        {
            get
            {
                return m_MinMarkupPct;
            }
            set
            {
                m_MinMarkupPct = value;
            }
        }

        public float MaxMarkupPct
        {
            get
            {
                return m_MaxMarkupPct;
            }
            set
            {
                m_MaxMarkupPct = value;
            }
        }

        public float MinMarkupAmt
        {
            get
            {
                return m_MinMarkupAmt;
            }
            set
            {
                m_MinMarkupAmt = value;
            }
        }

        public float MaxMarkupAmt
        {
            get
            {
                return m_MaxMarkupAmt;
            }
            set
            {
                m_MaxMarkupAmt = value;
            }
        }

        public double Tax1
        {
            get
            {
                return m_dTax1;
            }
            set
            {
                m_dTax1 = value;
            }
        }

        public double Tax2
        {
            get
            {
                return m_dTax2;
            }
            set
            {
                m_dTax2 = value;
            }
        }

        /// <summary>
        /// Required in every serialized client. LoadSerialization passes the first attribute of
        /// clientid to the Guid constructor, which throws FormatException on malformed text.
        /// </summary>
        public Guid ClientID
        {
            get
            {
                return m_ClientID;
            }
            set
            {
                m_ClientID = value;
            }
        }

        public string ClientName
        {
            get
            {
                return m_ClientName;
            }
            set
            {
                m_ClientName = value;
            }
        }

        public string IntegrationID
        {
            get
            {
                return m_IntegrationID;
            }
            set
            {
                m_IntegrationID = value;
            }
        }

        /// <summary>
        /// Written with WriteString, so any markup inside it is escaped as text, and InnerText
        /// restores it on load. This differs from CompanyData and ClientContacts, whose text is
        /// inserted raw.
        /// </summary>
        public string clientSecurityXML
        {
            get { return m_clientSecurityXML; }
            set { m_clientSecurityXML = value;}
        }

        public string Comment
        {
            get
            {
                return m_Comment;
            }
            set
            {
                m_Comment = value;
            }
        }

        public string ClientTerms
        {
            get
            {
                return m_ClientTerms;
            }
            set
            {
                m_ClientTerms = value;
            }
        }

        public bool CreditHold
        {
            get
            {
                return m_CreditHold;
            }
            set
            {
                m_CreditHold = value;
            }
        }

        /// <summary>
        /// Written as element text rather than as a Value attribute, formatted with the invariant
        /// culture. It is parsed with the loader's format provider, which is invariant unless the
        /// clients element carries a CultureInfo attribute.
        /// </summary>
        public double CreditLimit
        {
            get
            {
                return m_CreditLimit;
            }
            set
            {
                m_CreditLimit = value;
            }
        }

        public bool ClientHasCreditLimit
        {
            get
            {
                return m_bClientHasCreditLimit;
            }
            set
            {
                m_bClientHasCreditLimit = value;
            }
        }

        public int ProductionPriority
        {
            get
            {
                return m_ProductionPriority;
            }
            set
            {
                m_ProductionPriority = value;
            }
        }

        public int CurrencyCode
        {
            get
            {
                return m_CurrencyCode;
            }
            set
            {
                m_CurrencyCode = value;
            }
        }

        public string Email
        {
            get
            {
                return m_Email;
            }
            set
            {
                m_Email = value;
            }
        }

        /// <summary>
        /// The constructor does not assign it, so it starts at 0. On load the element is optional
        /// and is parsed from its text.
        /// </summary>
        public int ClientTaxCodeID
        {
            get
            {
                return m_iClientTaxCodeID;
            }
            set
            {
                m_iClientTaxCodeID = value;
            }
        }

        /// <summary>
        /// Starts as Guid.Empty. It is always written as a Value attribute and is optional on load.
        /// </summary>
        public Guid DefaultShipAddressID
        {
            get
            {
                return m_gDefaultShipAddressID;
            }
            set
            {
                m_gDefaultShipAddressID = value;
            }
        }

        public bool ContractAdjustments
        {
            get { return m_bContractAdjustments; }
            set { m_bContractAdjustments = value; }
        }

        public bool PORequired
        {
            get { return m_bPORequired; }
            set { m_bPORequired = value; }
        }

        public bool Installation
        {
            get { return m_bInstallation; }
            set { m_bInstallation = value; }
        }

        public float CustomUpcharge
        {
            get { return m_fCustomUpcharge; }
            set { m_fCustomUpcharge = value; }
        }

        public int ReleaseScreensOption
        {
            get { return m_iReleaseScreensOption; }
            set { m_iReleaseScreensOption = value; }
        }

        public bool RequireQuoteVerification
        {
            get { return m_bRequireQuoteVerification; }
            set { m_bRequireQuoteVerification = value; }
        }

        /// <summary>
        /// The setter replaces the whole array. GetSerialization writes one ExtraField element per
        /// slot of whatever array is present and writes none when the array is null.
        /// </summary>
        public string[] ExtraFields
        {
            get { return m_sExtraFields; }
            set { m_sExtraFields = value; }
        }

        public int CurrencyID
        {
            get { return m_iCurrencyID; }
            set { m_iCurrencyID = value; }
        }

        public int SalesTerritoryID
        {
            get { return m_iSalesTerritoryID; }
            set { m_iSalesTerritoryID = value; }
        }

        public int DealerClientType
        {
            get { return m_iDealerClientType; }
            set { m_iDealerClientType = value; }
        }

        public int CreditCardType
        {
            get { return m_iCreditCardType; }
            set { m_iCreditCardType = value; }
        }

        /// <summary>
        /// Plaintext or Base64 ciphertext, depending on the decrypt flag used when loading; see the
        /// card branch in GetSerialization for how each form is written.
        /// </summary>
        public string CreditCardNumber
        {
            get { return m_sCreditCardNumber; }
            set { m_sCreditCardNumber = value; }
        }

        public string CreditCardExpirationDate
        {
            get { return m_sCreditCardExpirationDate; }
            set { m_sCreditCardExpirationDate = value; }
        }

        public string CreditCardNameOnCard
        {
            get { return m_sCreditCardNameOnCard; }
            set { m_sCreditCardNameOnCard = value; }
        }

        public string CreditCardStreetAddress
        {
            get { return m_sCreditCardStreetAddress; }
            set { m_sCreditCardStreetAddress = value; }
        }

        public string CreditCardZipCode
        {
            get { return m_sCreditCardZipCode; }
            set { m_sCreditCardZipCode = value; }
        }

        public double QuoteClientMarkupSetupCharge
        {
            get { return m_dQuoteClientMarkupSetupCharge; }
            set { m_dQuoteClientMarkupSetupCharge = value; }
        }

        public bool UseCustomerListPriceCodes
        {
            get { return m_bUseCustomerListPriceCodes; }
            set { m_bUseCustomerListPriceCodes = value; }
        }

        /// <summary>
        /// Starts at DateTime.MinValue in the constructor.
        /// </summary>
        public DateTime LastPricingUpdate
        {
            get { return m_dtLastPricingUpdate; }
            set { m_dtLastPricingUpdate = value; }
        }

        /// <summary>
        /// The setter replaces the list, and GetSerialization reads Count on whatever list is
        /// assigned. LoadSerialization only ever appends to the list the constructor created.
        /// </summary>
        public List<int> BrandIDs
        {
            get { return m_iBrandIDs; }
            set { m_iBrandIDs = value; }
        }

        public List<int> WarrantyIDs
        {
            get { return m_iWarrantyIDs; }
            set { m_iWarrantyIDs = value; }
        }

        /// <summary>
        /// Written as a Value attribute only when not null or empty, so a missing element on load
        /// means the value stays null.
        /// </summary>
        public string SerializedQuotingPreferences
        {
            get { return m_sPreferences; }
            set { m_sPreferences = value; }
        }

        public double CreditBalance
        {
            get { return m_dCreditBalance; }
            set { m_dCreditBalance = value; }
        }

        /// <summary>
        /// Initialized to string.Empty by the constructor and written only when it has text.
        /// </summary>
        public string IntegrationGroup { get; set; }

        /// <summary>
        /// The ClientContacts element is always written. LoadSerialization reads its InnerXml
        /// without a null check, so client text without that element cannot be loaded.
        /// </summary>
        public ClientContactList ClientContacts
        {
            get { return m_alClientContacts; }
            set { m_alClientContacts = value; }
        }

        /// <summary>
        /// The retention settings are auto-properties written as Value attributes on every client
        /// and read back only when their elements exist. The percentage uses the invariant culture
        /// in both directions unless the loader picks up a CultureInfo attribute.
        /// </summary>
        public bool RequiresRetention { get; set; }

        public float DefaultRetentionPct { get; set; }

        public int DefaultHeldItemDeliveryMethod { get; set; }

        public int RetentionBillDateTimespan { get; set; }

        public Guid SalesRepID
        {
            get { return m_SalesRepID; }
            set { m_SalesRepID = value; }
        }

        /// <summary>
        /// Written as a Value attribute on every client. It is read back with ToString on the
        /// attribute text, which returns that same string.
        /// </summary>
        public string InvoiceEDIAssembly
        {
            get
            {
                return m_sInvoiceEDIAssembly;
            }
            set
            {
                m_sInvoiceEDIAssembly = value;
            }
        }

        public string InvoiceEDIClass
        {
            get
            {
                return m_sInvoiceEDIClass;
            }
            set
            {
                m_sInvoiceEDIClass = value;
            }
        }

        public string InvoiceEDIPath
        {
            get
            {
                return m_sInvoiceEDIPath;
            }
            set
            {
                m_sInvoiceEDIPath = value;
            }
        }

        public string OrderAckEDIClass { get; set; }

        public string OrderAckEDIAssembly { get; set; }

        public string OrderAckEDIDirectory { get; set; }

        public string OrderIntegrationAssembly { get; set; }

        public string OrderIntegrationClass { get; set; }

        public string OrderIntegrationCaption { get; set; }

        /// <summary>
        /// The TwoStep element is written only when this is true. A missing element leaves the
        /// default false, so both states survive a round trip.
        /// </summary>
        public bool TwoStep
        {
            get;
            set;
        }

        /// <summary>
        /// The ParentID element is written only when this is not Guid.Empty. A missing element
        /// leaves Guid.Empty, which keeps the round trip exact.
        /// </summary>
        public Guid ParentID
        {
            get;
            set;
        }

        public bool AutoInvoice
        {
            get
            {
                return m_AutoInvoice;
            }
            set
            {
                m_AutoInvoice = value;
            }
        }

        public bool AutoSendInvoice
        {
            get
            {
                return m_AutoSendInvoice;
            }
            set
            {
                m_AutoSendInvoice = value;
            }
        }

        /// <summary>
        /// Written with WriteElementString, so the value is element text, not a Value attribute.
        /// LoadSerialization therefore reads it through InnerText.
        /// </summary>
        public bool AllowTwoStepCompanyDiscounts
        {
            get
            {
                return m_AllowTwoStepCompanyDiscounts;
            }
            set
            {
                m_AllowTwoStepCompanyDiscounts = value;
            }
        }

        /// <summary>
        /// Stored and read as element text, in the same way as AllowTwoStepCompanyDiscounts.
        /// </summary>
        public bool EnableAutoGenerateSentQuoteXMLFile
        {
            get
            {
                return m_bEnableAutoGenerateSentQuoteXMLFile;
            }
            set
            {
                m_bEnableAutoGenerateSentQuoteXMLFile = value;
            }
        }

        /// <summary>
        /// An auto-property defaulting to false. It is written as a Value attribute and read back
        /// only when present.
        /// </summary>
        public bool AutoAddNewBrands { get; set; }


        /// <summary>
        /// Builds XML for the clients in sqlResult, not for this instance; this object only
        /// supplies Encrypt. When bSensitiveDataAlreadyEncrypted is true, each card number is
        /// copied as is, which matches numbers loaded with decryption turned off. Otherwise every
        /// non-empty number is encrypted and Base64-encoded. Optional elements are left out when
        /// they hold their default, and LoadSerialization maps a missing element back to that same
        /// default.
        /// </summary>
        public string GetSerialization(ClientDataList sqlResult, bool bSensitiveDataAlreadyEncrypted)
        {
            StringBuilder strb = new StringBuilder();
            // Output is indented and has no XML declaration, so the returned string is a bare
            // element tree that can be passed straight to LoadSerialization or embedded elsewhere.
            XmlWriterSettings settings = new XmlWriterSettings();
            settings.Indent = true;
            settings.OmitXmlDeclaration = true;
            // Writes into strb. The text only becomes complete after the Flush near the end.
            XmlWriter xwriter = XmlWriter.Create(strb, settings);

            xwriter.WriteStartElement("UserManagement");
            // The root carries the constant version number as its only attribute.
            xwriter.WriteAttributeString("Version", SerializationVersion.ToString());

            // Floats and doubles below are formatted with the invariant culture so the decimal
            // separator is always a dot. For example, 12.5 is written as "12.5" and never "12,5",
            // matching the invariant default that LoadSerialization parses with.
            IFormatProvider iFormatProvider = System.Globalization.CultureInfo.InvariantCulture;

            // The clients element must remain the first child of the root, because
            // LoadSerialization finds it through FirstChild and ChildNodes[0].
            xwriter.WriteStartElement("clients",null);
            foreach (ClientData client in sqlResult)
            {
                xwriter.WriteStartElement("client",null);

                // Most scalar values are written as an empty element with a single Value
                // attribute. GetAttrValue reads the attribute at index 0, so Value has to stay the
                // first attribute of each such element.
                xwriter.WriteStartElement("clientid",null); 
                xwriter.WriteAttributeString("Value", client.ClientID.ToString());
                xwriter.WriteEndElement();

                xwriter.WriteStartElement("clientname",null);
                // ToString on a string returns the same string, and calling it on null throws
                // NullReferenceException. The constructor's empty-string defaults keep these
                // billing values non-null.
                xwriter.WriteAttributeString("Value", client.ClientName.ToString());
                xwriter.WriteEndElement();

                xwriter.WriteStartElement("integrationid",null);
                xwriter.WriteAttributeString("Value", client.IntegrationID.ToString());
                xwriter.WriteEndElement();

                xwriter.WriteStartElement("status",null);
                xwriter.WriteAttributeString("Value", client.Status.ToString());
                xwriter.WriteEndElement();

                xwriter.WriteStartElement("billname",null);
                xwriter.WriteAttributeString("Value", client.BillName.ToString());
                xwriter.WriteEndElement();

                xwriter.WriteStartElement("billcounty",null);
                xwriter.WriteAttributeString("Value", client.BillCounty.ToString());
                xwriter.WriteEndElement();

                xwriter.WriteStartElement("billto",null);
                xwriter.WriteAttributeString("Value", client.BillTo.ToString());
                xwriter.WriteEndElement();

                xwriter.WriteStartElement("billaddress1",null);
                xwriter.WriteAttributeString("Value", client.BillAddress1.ToString());
                xwriter.WriteEndElement();

                xwriter.WriteStartElement("billaddress2",null);
                xwriter.WriteAttributeString("Value", client.BillAddress2.ToString());
                xwriter.WriteEndElement();

                xwriter.WriteStartElement("billaddress3",null);
                xwriter.WriteAttributeString("Value", client.BillAddress3.ToString());
                xwriter.WriteEndElement();

                xwriter.WriteStartElement("billcity",null);
                xwriter.WriteAttributeString("Value", client.BillCity.ToString());
                xwriter.WriteEndElement();

                xwriter.WriteStartElement("billstate",null);
                xwriter.WriteAttributeString("Value", client.BillState.ToString());
                xwriter.WriteEndElement();

                xwriter.WriteStartElement("billzip",null);
                xwriter.WriteAttributeString("Value", client.BillZip.ToString());
                xwriter.WriteEndElement();

                // The billcountry element is skipped entirely when the value is empty. The loader
                // checks for its presence before reading it.
                if (client.BillCountry != string.Empty)
                {
                    xwriter.WriteStartElement("billcountry",null);
                    xwriter.WriteAttributeString("Value", client.BillCountry);
                    xwriter.WriteEndElement();
                }
                
                xwriter.WriteStartElement("billphone",null);
                xwriter.WriteAttributeString("Value", client.BillPhone.ToString());
                xwriter.WriteEndElement();

                xwriter.WriteStartElement("billmobilephone", null);
                xwriter.WriteAttributeString("Value", client.BillMobilePhone.ToString());
                xwriter.WriteEndElement();

                xwriter.WriteStartElement("billfax",null);
                xwriter.WriteAttributeString("Value", client.BillFax.ToString());
                xwriter.WriteEndElement();  

                // ExtraData goes in as escaped element text rather than as an attribute, and is
                // read back through InnerText.
                xwriter.WriteStartElement("extradata",null);
                xwriter.WriteString(client.ExtraData); 
                xwriter.WriteEndElement();

                // Element names are 1-based. With the default 25-slot array this writes
                // ExtraField1 through ExtraField25, and a null array writes none.
                for(int i=0; client.m_sExtraFields != null && i < client.m_sExtraFields.Length; i++)
                {
                    xwriter.WriteStartElement("ExtraField" + (i + 1).ToString(), null);
                    xwriter.WriteString(client.m_sExtraFields[i]);
                    xwriter.WriteEndElement();
                }

                xwriter.WriteStartElement("minmarkuppct",null);
                // Float text uses the invariant culture. The constructor default -1 becomes "-1",
                // and 0.25 becomes "0.25".
                xwriter.WriteAttributeString("Value",client.MinMarkupPct.ToString(iFormatProvider)); 
                xwriter.WriteEndElement();

                xwriter.WriteStartElement("maxmarkuppct",null);
                xwriter.WriteAttributeString("Value",client.MaxMarkupPct.ToString(iFormatProvider));
                xwriter.WriteEndElement();

                xwriter.WriteStartElement("minmarkupamt",null);
                xwriter.WriteAttributeString("Value",client.MinMarkupAmt.ToString(iFormatProvider));
                xwriter.WriteEndElement();

                xwriter.WriteStartElement("maxmarkupamt",null);
                xwriter.WriteAttributeString("Value",client.MaxMarkupAmt.ToString(iFormatProvider));
                xwriter.WriteEndElement();

                xwriter.WriteStartElement("tax1",null);
                // The tax rates are doubles and are written the same way, with the invariant
                // culture.
                xwriter.WriteAttributeString("Value",client.Tax1.ToString(iFormatProvider));
                xwriter.WriteEndElement();

                xwriter.WriteStartElement("tax2",null);
                xwriter.WriteAttributeString("Value",client.Tax2.ToString(iFormatProvider));
                xwriter.WriteEndElement();

                // Element text written with WriteString, so any XML inside is escaped rather than
                // nested. InnerText undoes the escaping on load.
                xwriter.WriteStartElement("clientsecurityxml",null);
                xwriter.WriteString(client.clientSecurityXML);
                xwriter.WriteEndElement();

                xwriter.WriteStartElement("comment",null);
                xwriter.WriteString(client.Comment); 
                xwriter.WriteEndElement();

                xwriter.WriteStartElement("clientterms",null);
                xwriter.WriteString(client.ClientTerms);
                xwriter.WriteEndElement();

                // Booleans in this group are element text, produced by ToString as "True" or
                // "False". Boolean.Parse on load accepts either case.
                xwriter.WriteStartElement("credithold",null);
                xwriter.WriteString(client.CreditHold.ToString());
                xwriter.WriteEndElement();

                xwriter.WriteStartElement("prepaystatus",null);
                xwriter.WriteString(client.PrepayStatus.ToString());
                xwriter.WriteEndElement();

                xwriter.WriteStartElement("needsattention",null);
                xwriter.WriteString(client.NeedsAttention.ToString());
                xwriter.WriteEndElement();

                xwriter.WriteStartElement("UsedForTesting", null);
                xwriter.WriteString(client.UsedForTesting.ToString());
                xwriter.WriteEndElement();

                // A double written as element text with the invariant culture. For example,
                // 2500.75 becomes "2500.75".
                xwriter.WriteStartElement("creditlimit",null);
                xwriter.WriteString(client.CreditLimit.ToString(iFormatProvider));
                xwriter.WriteEndElement();

                xwriter.WriteStartElement("hascreditlimit",null);
                xwriter.WriteString(client.ClientHasCreditLimit.ToString());
                xwriter.WriteEndElement();

                // Integers use the default ToString. LoadSerialization reads these back with
                // int.Parse.
                xwriter.WriteStartElement("productionpriority",null);
                xwriter.WriteString(client.ProductionPriority.ToString());
                xwriter.WriteEndElement();

                xwriter.WriteStartElement("currencycode",null);
                xwriter.WriteString(client.CurrencyCode.ToString());
                xwriter.WriteEndElement();

                xwriter.WriteStartElement("email",null);
                xwriter.WriteString(client.Email);
                xwriter.WriteEndElement();

                xwriter.WriteStartElement("markuptype",null);
                xwriter.WriteString(client.MarkupType.ToString());
                xwriter.WriteEndElement();

                xwriter.WriteStartElement("clienttaxcodeid", null);
                xwriter.WriteString(client.ClientTaxCodeID.ToString());
                xwriter.WriteEndElement();

                // From here on, most values return to the single Value attribute form that
                // GetAttrValue reads.
                xwriter.WriteStartElement("DefaultShipAddressID", null);
                xwriter.WriteAttributeString("Value", client.DefaultShipAddressID.ToString());
                xwriter.WriteEndElement();

                xwriter.WriteStartElement("ContractAdjustments", null);
                xwriter.WriteAttributeString("Value", client.ContractAdjustments.ToString());
                xwriter.WriteEndElement();

                xwriter.WriteStartElement("PORequired", null);
                xwriter.WriteAttributeString("Value", client.PORequired.ToString());
                xwriter.WriteEndElement();

                xwriter.WriteStartElement("Installation", null);
                xwriter.WriteAttributeString("Value", client.Installation.ToString());
                xwriter.WriteEndElement();

                // A float, so it is written with the invariant culture like the markup limits.
                xwriter.WriteStartElement("CustomUpcharge", null);
                xwriter.WriteAttributeString("Value", client.CustomUpcharge.ToString(iFormatProvider));
                xwriter.WriteEndElement();

                xwriter.WriteStartElement("ReleaseScreensOption", null);
                xwriter.WriteAttributeString("Value", client.ReleaseScreensOption.ToString());
                xwriter.WriteEndElement();

                xwriter.WriteStartElement("RequireQuoteVerification", null);
                xwriter.WriteAttributeString("Value", client.RequireQuoteVerification.ToString());
                xwriter.WriteEndElement();

                xwriter.WriteStartElement("DealerClientType", null);
                xwriter.WriteAttributeString("Value", client.DealerClientType.ToString());
                xwriter.WriteEndElement();

                xwriter.WriteStartElement("CreditCardType", null);
                xwriter.WriteAttributeString("Value", client.CreditCardType.ToString());
                xwriter.WriteEndElement();

                // This element has three cases. A null or empty number writes Value="". With the
                // flag set, the stored text is copied unchanged. Otherwise Encrypt runs and the
                // bytes are Base64-encoded: a 16-character number pads to 24 bytes of ciphertext,
                // which becomes 32 Base64 characters.
                xwriter.WriteStartElement("CreditCardNumber", null);
                if (client.CreditCardNumber != null && client.CreditCardNumber.Length > 0)
                {
                    if (bSensitiveDataAlreadyEncrypted == true)
                        xwriter.WriteAttributeString("Value", client.CreditCardNumber);
                    else
                        xwriter.WriteAttributeString("Value", Convert.ToBase64String(Encrypt(client.CreditCardNumber)));
                }
                else
                    xwriter.WriteAttributeString("Value", "");
                xwriter.WriteEndElement();

                // The expiry date and the name, street and zip fields written below are plain
                // attribute text. They are not passed through Encrypt.
                xwriter.WriteStartElement("CreditCardExpirationDate", null);
                xwriter.WriteAttributeString("Value", client.CreditCardExpirationDate);
                xwriter.WriteEndElement();

                // Omitting the namespace argument has the same effect as passing null in the calls
                // above.
                xwriter.WriteStartElement("CreditCardNameOnCard");
                xwriter.WriteAttributeString("Value", client.CreditCardNameOnCard);
                xwriter.WriteEndElement();

                xwriter.WriteStartElement("CreditCardStreetAddress");
                xwriter.WriteAttributeString("Value", client.CreditCardStreetAddress);
                xwriter.WriteEndElement();

                xwriter.WriteStartElement("CreditCardZipCode");
                xwriter.WriteAttributeString("Value", client.CreditCardZipCode);
                xwriter.WriteEndElement();

                // WriteRaw inserts the company text without escaping, so it must already be
                // well-formed XML. LoadSerialization hands this element's InnerXml back to the
                // company list.
                xwriter.WriteStartElement("CompanyData", null);
                xwriter.WriteRaw(client.m_Company.GetSerialization());
                xwriter.WriteEndElement();

                // CurrencyID is a separate value from the currencycode element written earlier;
                // both are serialized.
                xwriter.WriteStartElement("CurrencyID", null);
                xwriter.WriteAttributeString("Value", client.CurrencyID.ToString());
                xwriter.WriteEndElement();

                xwriter.WriteStartElement("UseCustomerListPriceCodes", null);
                xwriter.WriteAttributeString("Value", client.UseCustomerListPriceCodes.ToString());
                xwriter.WriteEndElement();              
                
                // The BrandIDs wrapper and its child BrandID elements appear only when at least
                // one ID exists. The loader treats a missing wrapper as an empty list.
                if ( client.BrandIDs.Count > 0 )
                {
                    xwriter.WriteStartElement("BrandIDs");
                    foreach ( int iBrandID in client.BrandIDs )
                    {
                        xwriter.WriteStartElement("BrandID");
                        xwriter.WriteString(iBrandID.ToString());
                        xwriter.WriteEndElement();
                    }
                    xwriter.WriteEndElement(); // </BrandIDs>
                }

                // Same rule as for brands: no WarrantyIDs element at all when the list is empty.
                if ( client.WarrantyIDs.Count > 0 )
                {
                    xwriter.WriteStartElement("WarrantyIDs");
                    foreach ( int iWarrantyID in client.WarrantyIDs )
                    {
                        xwriter.WriteStartElement("WarrantyID");
                        xwriter.WriteString(iWarrantyID.ToString());
                        xwriter.WriteEndElement();
                    }
                    xwriter.WriteEndElement(); // </WarrantyIDs>
                }

                // Skipped for both null and empty text, so the loader leaves the property null
                // when the element is absent.
                if (!string.IsNullOrEmpty(client.SerializedQuotingPreferences))
                {
                    xwriter.WriteStartElement("SerializedQuotingPreferences", null);
                    xwriter.WriteAttributeString("Value", client.SerializedQuotingPreferences);
                    xwriter.WriteEndElement();
                }

                // This double and CreditBalance below are written with the invariant culture.
                xwriter.WriteStartElement("QuoteClientMarkupSetupCharge");
                xwriter.WriteAttributeString("Value", client.QuoteClientMarkupSetupCharge.ToString(iFormatProvider));
                xwriter.WriteEndElement();

                xwriter.WriteStartElement("SalesTerritoryID");
                xwriter.WriteAttributeString("Value", client.SalesTerritoryID.ToString());
                xwriter.WriteEndElement();

                xwriter.WriteStartElement("CreditBalance");
                xwriter.WriteAttributeString("Value", client.CreditBalance.ToString(iFormatProvider));
                xwriter.WriteEndElement();

                // Omitted while the value is null or empty, which matches the empty default the
                // constructor sets.
                if (!string.IsNullOrEmpty(client.IntegrationGroup))
                {
                    xwriter.WriteStartElement("IntegrationGroup");
                    xwriter.WriteAttributeString("Value", client.IntegrationGroup);
                    xwriter.WriteEndElement();
                }

                // Always written, even for an empty contact list, because LoadSerialization reads
                // this element without a null check. The contact text is inserted raw.
                xwriter.WriteStartElement("ClientContacts");
                xwriter.WriteRaw(client.ClientContacts.GetSerialization());
                xwriter.WriteEndElement();

                xwriter.WriteStartElement("SalesRepID", null);
                xwriter.WriteAttributeString("Value", client.SalesRepID.ToString());
                xwriter.WriteEndElement();

                xwriter.WriteStartElement("RequiresRetention", null);
                xwriter.WriteAttributeString("Value", client.RequiresRetention.ToString());
                xwriter.WriteEndElement();

                // A float written with the invariant culture, so 5.5 appears as "5.5".
                xwriter.WriteStartElement("DefaultRetentionPct", null);
                xwriter.WriteAttributeString("Value", client.DefaultRetentionPct.ToString(iFormatProvider));
                xwriter.WriteEndElement();

                xwriter.WriteStartElement("DefaultHeldItemDeliveryMethod", null);
                xwriter.WriteAttributeString("Value", client.DefaultHeldItemDeliveryMethod.ToString());
                xwriter.WriteEndElement();

                xwriter.WriteStartElement("RetentionBillDateTimespan", null);
                xwriter.WriteAttributeString("Value", client.RetentionBillDateTimespan.ToString());
                xwriter.WriteEndElement();

                // The EDI and order-integration strings below are written on every client, whether
                // or not they have been set. The loader reads each one only if its element exists.
                xwriter.WriteStartElement("InvoiceEDIAssembly");
                xwriter.WriteAttributeString("Value", client.InvoiceEDIAssembly);
                xwriter.WriteEndElement();

                xwriter.WriteStartElement("InvoiceEDIClass");
                xwriter.WriteAttributeString("Value", client.InvoiceEDIClass);
                xwriter.WriteEndElement();

                xwriter.WriteStartElement("InvoiceEDIPath");
                xwriter.WriteAttributeString("Value", client.InvoiceEDIPath);
                xwriter.WriteEndElement();

                // Order Acknowledgment EDI.
                xwriter.WriteStartElement("OrderAckEDIAssembly");
                xwriter.WriteAttributeString("Value", client.OrderAckEDIAssembly);
                xwriter.WriteEndElement();

                xwriter.WriteStartElement("OrderAckEDIClass");
                xwriter.WriteAttributeString("Value", client.OrderAckEDIClass);
                xwriter.WriteEndElement();

                xwriter.WriteStartElement("OrderAckEDIDirectory");
                xwriter.WriteAttributeString("Value", client.OrderAckEDIDirectory);
                xwriter.WriteEndElement();

                // Order Integration.
                xwriter.WriteStartElement("OrderIntegrationAssembly");
                xwriter.WriteAttributeString("Value", client.OrderIntegrationAssembly);
                xwriter.WriteEndElement();

                xwriter.WriteStartElement("OrderIntegrationClass");
                xwriter.WriteAttributeString("Value", client.OrderIntegrationClass);
                xwriter.WriteEndElement();

                xwriter.WriteStartElement("OrderIntegrationCaption");
                xwriter.WriteAttributeString("Value", client.OrderIntegrationCaption);
                xwriter.WriteEndElement();

                // Written only when true, so a false value and a missing element mean the same
                // thing on load.
                if ( client.TwoStep )
                {
                    xwriter.WriteStartElement("TwoStep");
                    xwriter.WriteAttributeString("Value",client.TwoStep.ToString());
                    xwriter.WriteEndElement();
                }

                // Guid.Empty is never written. The loader keeps Guid.Empty whenever the element is
                // missing.
                if ( client.ParentID != Guid.Empty )
                {
                    xwriter.WriteStartElement("ParentID");
                    xwriter.WriteAttributeString("Value",client.ParentID.ToString());
                    xwriter.WriteEndElement();
                }

                xwriter.WriteStartElement("AutoInvoice");
                xwriter.WriteAttributeString("Value", client.AutoInvoice.ToString());
                xwriter.WriteEndElement();

                xwriter.WriteStartElement("AutoSendInvoice");
                xwriter.WriteAttributeString("Value", client.AutoSendInvoice.ToString());
                xwriter.WriteEndElement();

                // WriteElementString places the value in element text. This element and the next
                // one are read back through InnerText, not through GetAttrValue.
                xwriter.WriteElementString("AllowTwoStepCompanyDiscounts", client.AllowTwoStepCompanyDiscounts.ToString());

                xwriter.WriteElementString("EnableAutoGenerateSentQuoteXMLFile", client.EnableAutoGenerateSentQuoteXMLFile.ToString());

                xwriter.WriteStartElement("AutoAddNewBrands");
                xwriter.WriteAttributeString("Value", client.AutoAddNewBrands.ToString());
                xwriter.WriteEndElement();

                // Closes this client before the next iteration opens a new one.
                xwriter.WriteEndElement(); // </client>
            }
            xwriter.WriteEndElement(); // </clients>
            xwriter.WriteEndElement(); // </UserManagement>

            // Flush pushes any buffered output into strb before Close and before the builder is
            // read. Without it the returned string could miss the closing tags.
            xwriter.Flush();
            xwriter.Close();
            return strb.ToString();
        }
        /// <summary>
        /// Passing false means every non-empty card number in the list is treated as plaintext and
        /// encrypted.
        /// </summary>
        public string GetSerialization(ClientDataList sqlResult)
        {
            return GetSerialization(sqlResult, false);
        }
        /// <summary>
        /// Parses text shaped like GetSerialization output into a new ClientDataList; this instance
        /// is used only for its extra-field count and for Decrypt. Elements read without a null
        /// check must be present in every client, or a NullReferenceException stops the whole load.
        /// Elements guarded by a null check fall back to the constructor defaults of the new
        /// ClientData. With bDecryptSensitiveData false, card numbers keep their stored ciphertext.
        /// </summary>
        public ClientDataList LoadSerialization(string serialized, bool bDecryptSensitiveData)
        {
            ClientDataList set = new ClientDataList();

            XmlDocument objX = new XmlDocument();
            // LoadXml throws XmlException on malformed text, before any client is built.
            objX.LoadXml(serialized);

            IFormatProvider iFormatProvider = System.Globalization.CultureInfo.InvariantCulture;
            // This is the clients element. XmlDocument drops insignificant whitespace by default,
            // so the indentation GetSerialization writes does not become a text node in front of
            // it.
            XmlNode objAttrs = objX.DocumentElement.FirstChild;
            XmlNode n;
            // An optional CultureInfo attribute on clients switches number parsing to that
            // culture. Any exception here, such as an unknown culture name, is swallowed and
            // leaves the invariant culture in place.
            try
            {
                for (int i = 0; (i < objAttrs.Attributes.Count); i++)
                {
                    if (objAttrs.Attributes[i].Name == "CultureInfo")
                        iFormatProvider = new System.Globalization.CultureInfo(objAttrs.Attributes[i].Value, true);
                }
            }
            catch
            {
            }

            // Each child of the clients element is treated as one client.
            foreach (XmlNode objClientNode in objX.DocumentElement.ChildNodes[0] )
            {
                // A fresh object, so every optional element that is missing keeps the
                // constructor's default.
                ClientData client = new ClientData();

                n = objClientNode.SelectSingleNode("clientid");
                // The Guid constructor throws FormatException on malformed text, which ends the
                // whole load.
                client.ClientID = new Guid(GetAttrValue(n, 0));

                n = objClientNode.SelectSingleNode("clientname");
                // Convert.ToString on a string returns it unchanged. The call only passes the
                // attribute text through.
                client.ClientName = Convert.ToString(GetAttrValue(n, 0));

                n = objClientNode.SelectSingleNode("billname");
                client.BillName = Convert.ToString(GetAttrValue(n, 0));

                n = objClientNode.SelectSingleNode("billto");
                client.BillTo = Convert.ToString(GetAttrValue(n, 0));

                n = objClientNode.SelectSingleNode("integrationid");
                client.IntegrationID = Convert.ToString(GetAttrValue(n, 0));

                n = objClientNode.SelectSingleNode("status");
                // Convert.ToInt32(string) parses with the current culture and throws
                // FormatException on non-numeric text.
                client.Status = Convert.ToInt32(GetAttrValue(n, 0));

                n = objClientNode.SelectSingleNode("billcounty");
                // Guarded, so client text without a billcounty element keeps the empty default.
                if (n != null)
                    client.BillCounty = Convert.ToString(GetAttrValue(n, 0));

                n = objClientNode.SelectSingleNode("billaddress1");
                client.BillAddress1 = Convert.ToString(GetAttrValue(n, 0));

                n = objClientNode.SelectSingleNode("billaddress2");
                client.BillAddress2 = Convert.ToString(GetAttrValue(n, 0));

                n = objClientNode.SelectSingleNode("billaddress3");
                client.BillAddress3 = Convert.ToString(GetAttrValue(n, 0));

                n = objClientNode.SelectSingleNode("billcity");
                client.BillCity = Convert.ToString(GetAttrValue(n, 0));

                n = objClientNode.SelectSingleNode("billstate");
                client.BillState = Convert.ToString(GetAttrValue(n, 0));

                n = objClientNode.SelectSingleNode("billzip");
                client.BillZip = Convert.ToString(GetAttrValue(n, 0));

                n = objClientNode.SelectSingleNode("billcountry");
                // Assigned only when present, which mirrors the writer's rule of skipping an empty
                // country.
                if (n != null)
                    client.BillCountry = GetAttrValue(n, 0);

                n = objClientNode.SelectSingleNode("billphone");
                client.BillPhone = Convert.ToString(GetAttrValue(n, 0));

                n = objClientNode.SelectSingleNode("billmobilephone");
                if (n != null)
                    client.BillMobilePhone = Convert.ToString(GetAttrValue(n, 0));

                n = objClientNode.SelectSingleNode("billfax");
                client.BillFax = Convert.ToString(GetAttrValue(n, 0));

                n = objClientNode.SelectSingleNode("extradata");
                // InnerText returns the unescaped text content. A missing extradata element makes
                // n null, so this element is required.
                client.ExtraData = n.InnerText;

                // The loop bound comes from this instance's array while the values go into the new
                // client's array. For a default instance that means ExtraField1 through
                // ExtraField25 are looked up, and any that are missing stay empty.
                for (int i = 0; i < m_sExtraFields.Length; i++)
                {
                    n = objClientNode.SelectSingleNode("ExtraField" + (i + 1).ToString());
                    if (null != n)
                        client.m_sExtraFields[i] = n.InnerText;
                }

                n = objClientNode.SelectSingleNode("minmarkuppct");
                // Parsed with the chosen format provider, so "0.15" reads as 0.15 under the
                // invariant culture.
                client.MinMarkupPct = Convert.ToSingle(GetAttrValue(n, 0), iFormatProvider);

                n = objClientNode.SelectSingleNode("maxmarkuppct");
                client.MaxMarkupPct = Convert.ToSingle(GetAttrValue(n, 0), iFormatProvider);

                n = objClientNode.SelectSingleNode("minmarkupamt");
                client.MinMarkupAmt = Convert.ToSingle(GetAttrValue(n, 0), iFormatProvider);

                n = objClientNode.SelectSingleNode("maxmarkupamt");
                client.MaxMarkupAmt = Convert.ToSingle(GetAttrValue(n, 0), iFormatProvider);

                n = objClientNode.SelectSingleNode("tax1");
                client.Tax1 = Convert.ToDouble(GetAttrValue(n, 0), iFormatProvider);

                n = objClientNode.SelectSingleNode("tax2");
                client.Tax2 = Convert.ToDouble(GetAttrValue(n, 0), iFormatProvider);

                n = objClientNode.SelectSingleNode("clientsecurityxml");
                // The security XML and the comment and terms elements that follow are required
                // text elements.
                client.clientSecurityXML = n.InnerText;

                n = objClientNode.SelectSingleNode("comment");
                client.Comment = n.InnerText;

                n = objClientNode.SelectSingleNode("clientterms");
                client.ClientTerms = n.InnerText;

                n = objClientNode.SelectSingleNode("credithold");
                // Boolean.Parse accepts "True" or "False" in any case, ignoring surrounding
                // whitespace. Any other text throws FormatException.
                client.CreditHold = Boolean.Parse(n.InnerText);

                n = objClientNode.SelectSingleNode("prepaystatus");
                client.PrepayStatus = Boolean.Parse(n.InnerText);

                n = objClientNode.SelectSingleNode("needsattention");
                client.NeedsAttention = Boolean.Parse(n.InnerText);

                n = objClientNode.SelectSingleNode("UsedForTesting");
                // Guarded, so a missing UsedForTesting element keeps the default false.
                if (n != null)
                    client.UsedForTesting = Boolean.Parse(n.InnerText);

                n = objClientNode.SelectSingleNode("creditlimit");
                // Parsed as element text with the chosen provider; GetSerialization wrote it with
                // the invariant culture.
                client.CreditLimit = Double.Parse(n.InnerText, iFormatProvider);

                n = objClientNode.SelectSingleNode("hascreditlimit");
                client.ClientHasCreditLimit = Boolean.Parse(n.InnerText);

                n = objClientNode.SelectSingleNode("productionpriority");
                // int.Parse on element text. The priority, currency code and markup type are all
                // required.
                client.ProductionPriority = int.Parse(n.InnerText);

                n = objClientNode.SelectSingleNode("currencycode");
                client.CurrencyCode = int.Parse(n.InnerText);

                n = objClientNode.SelectSingleNode("email");
                client.Email = n.InnerText;

                n = objClientNode.SelectSingleNode("markuptype");
                client.MarkupType = int.Parse(n.InnerText);

                n = objClientNode.SelectSingleNode("clienttaxcodeid");
                // Optional, so a missing element leaves the tax code ID at 0.
                if (n != null)
                    client.ClientTaxCodeID = int.Parse(n.InnerText);

                n = objClientNode.SelectSingleNode("DefaultShipAddressID");
                // A missing element keeps Guid.Empty.
                if (n != null)
                    client.DefaultShipAddressID = new Guid(GetAttrValue(n, 0));

                n = objClientNode.SelectSingleNode("ContractAdjustments");
                // Convert.ToBoolean(string) accepts the same text as Boolean.Parse. These four
                // flags and the integers around them are required.
                client.ContractAdjustments = Convert.ToBoolean(GetAttrValue(n, 0));

                n = objClientNode.SelectSingleNode("PORequired");
                client.PORequired = Convert.ToBoolean(GetAttrValue(n, 0));

                n = objClientNode.SelectSingleNode("Installation");
                client.Installation = Convert.ToBoolean(GetAttrValue(n, 0));

                n = objClientNode.SelectSingleNode("CustomUpcharge");
                // A float parsed with the chosen provider, mirroring the invariant formatting used
                // on write.
                client.CustomUpcharge = Convert.ToSingle(GetAttrValue(n, 0), iFormatProvider);

                n = objClientNode.SelectSingleNode("ReleaseScreensOption");
                client.ReleaseScreensOption = Convert.ToInt32(GetAttrValue(n, 0));

                n = objClientNode.SelectSingleNode("RequireQuoteVerification");
                client.RequireQuoteVerification = Convert.ToBoolean(GetAttrValue(n, 0));

                n = objClientNode.SelectSingleNode("DealerClientType");
                client.DealerClientType = Convert.ToInt32(GetAttrValue(n, 0));

                n = objClientNode.SelectSingleNode("CreditCardType");
                // Optional, so a missing element leaves the card type at 0.
                if (n != null)
                    client.CreditCardType = Convert.ToInt32(GetAttrValue(n, 0));

                // This branch has three outcomes. A missing element leaves the empty default. An
                // empty Value gives "". A non-empty Value is either decrypted or kept as stored
                // text. Loading with decryption off and later saving with
                // bSensitiveDataAlreadyEncrypted true writes the same ciphertext back unchanged.
                n = objClientNode.SelectSingleNode("CreditCardNumber");
                if (n != null)
                {
                    String sEncrypted = GetAttrValue(n, 0);
                    if (sEncrypted.Length > 0)
                    {
                        if (bDecryptSensitiveData)
                        {
                            // Decrypt throws FormatException for text that is not Base64, and
                            // CryptographicException when the decrypted padding does not check
                            // out.
                            client.CreditCardNumber = Decrypt(sEncrypted);
                        }
                        else
                            client.CreditCardNumber = sEncrypted;
                    }
                    else
                        client.CreditCardNumber = "";
                }

                n = objClientNode.SelectSingleNode("CreditCardExpirationDate");
                // The remaining card fields are plain attribute text and are optional.
                if (n != null)
                    client.CreditCardExpirationDate = GetAttrValue(n, 0);

                n = objClientNode.SelectSingleNode("CreditCardNameOnCard");
                if (n != null)
                    client.CreditCardNameOnCard = GetAttrValue(n, 0);

                n = objClientNode.SelectSingleNode("CreditCardStreetAddress");
                if (n != null)
                    client.CreditCardStreetAddress = GetAttrValue(n, 0);

                n = objClientNode.SelectSingleNode("CreditCardZipCode");
                if (n != null)
                    client.CreditCardZipCode = GetAttrValue(n, 0);

                n = objClientNode.SelectSingleNode("CompanyData");
                // Fills the Company object the constructor created, using the raw inner XML that
                // GetSerialization embedded.
                if (n != null)
                    client.Company.LoadSerialization(n.InnerXml);

                // Lists of BrandIDs and WarrantyIDs.
                n = objClientNode.SelectSingleNode("BrandIDs");
                if ( n != null )
                {
                    foreach ( XmlNode nodeChild in n )
                    {
                        int iBrandID;
                        // Each child is parsed with TryParse. Text that is not an integer is
                        // skipped, and so is a repeated ID. For example, children 7, 7 and x give
                        // the list [7].
                        if ( int.TryParse(nodeChild.InnerText, out iBrandID) && !client.BrandIDs.Contains(iBrandID) )
                            client.BrandIDs.Add(iBrandID);
                    }
                }

                n = objClientNode.SelectSingleNode("WarrantyIDs");
                if ( n != null )
                {
                    foreach ( XmlNode nodeChild in n )
                    {
                        int iWarrantyID;
                        // Same skip and dedupe rule as for brands.
                        if ( int.TryParse(nodeChild.InnerText, out iWarrantyID) && !client.WarrantyIDs.Contains(iWarrantyID) )
                            client.WarrantyIDs.Add(iWarrantyID);
                    }
                }

                n = objClientNode.SelectSingleNode("CurrencyID");
                // Optional, leaving 0 when missing.
                if (n != null)
                    client.CurrencyID = Convert.ToInt32(GetAttrValue(n, 0));

                n = objClientNode.SelectSingleNode("UseCustomerListPriceCodes");
                if (n != null)
                    client.UseCustomerListPriceCodes = Convert.ToBoolean(GetAttrValue(n, 0));

                n = objClientNode.SelectSingleNode("SerializedQuotingPreferences");
                // Stays null when the element is missing, matching the writer's rule of omitting
                // null or empty preferences.
                if (n != null)
                    client.SerializedQuotingPreferences = GetAttrValue(n, 0);

                n = objClientNode.SelectSingleNode("QuoteClientMarkupSetupCharge");
                if (n != null)
                    client.QuoteClientMarkupSetupCharge = Convert.ToDouble(GetAttrValue(n, 0), iFormatProvider);

                n = objClientNode.SelectSingleNode("SalesTerritoryID");
                if (n != null)
                    client.SalesTerritoryID = Convert.ToInt32(GetAttrValue(n, 0));

                n = objClientNode.SelectSingleNode("CreditBalance");
                if (n != null)
                    client.CreditBalance = Convert.ToDouble(GetAttrValue(n, 0), iFormatProvider);

                n = objClientNode.SelectSingleNode("IntegrationGroup");
                // Only present when the writer had non-empty text, so absence means the empty
                // default.
                if (n != null)
                    client.IntegrationGroup = Convert.ToString(GetAttrValue(n, 0));

                // Not guarded. A client without a ClientContacts element throws
                // NullReferenceException here.
                client.ClientContacts.LoadSerialization(objClientNode.SelectSingleNode("ClientContacts").InnerXml);

                n = objClientNode.SelectSingleNode("SalesRepID");
                // The Guid constructor throws FormatException on malformed text.
                if (n != null)
                    client.SalesRepID = new Guid(GetAttrValue(n, 0));

                n = objClientNode.SelectSingleNode("RequiresRetention");
                if (n != null)
                    client.RequiresRetention = Convert.ToBoolean(GetAttrValue(n, 0));

                n = objClientNode.SelectSingleNode("DefaultRetentionPct");
                // A float parsed with the chosen provider.
                if (n != null)
                    client.DefaultRetentionPct = Convert.ToSingle(GetAttrValue(n, 0), iFormatProvider);

                n = objClientNode.SelectSingleNode("DefaultHeldItemDeliveryMethod");
                if (n != null)
                    client.DefaultHeldItemDeliveryMethod = Convert.ToInt32(GetAttrValue(n, 0));

                n = objClientNode.SelectSingleNode("RetentionBillDateTimespan");
                if (n != null)
                    client.RetentionBillDateTimespan = Convert.ToInt32(GetAttrValue(n, 0));

                n = objClientNode.SelectSingleNode("InvoiceEDIAssembly");
                // ToString on the attribute string returns it unchanged. Each EDI and integration
                // value is optional.
                if (n != null)
                    client.InvoiceEDIAssembly = GetAttrValue(n, 0).ToString();

                n = objClientNode.SelectSingleNode("InvoiceEDIClass");
                if (n != null)
                    client.InvoiceEDIClass = GetAttrValue(n, 0).ToString();

                n = objClientNode.SelectSingleNode("InvoiceEDIPath");
                if (n != null)
                    client.InvoiceEDIPath = GetAttrValue(n, 0).ToString();

                // Order Acknowledgment EDI.
                n = objClientNode.SelectSingleNode("OrderAckEDIAssembly");
                if ( n != null )
                    client.OrderAckEDIAssembly = GetAttrValue(n, 0).ToString();
                n = objClientNode.SelectSingleNode("OrderAckEDIClass");
                if ( n != null )
                    client.OrderAckEDIClass = GetAttrValue(n, 0).ToString();
                n = objClientNode.SelectSingleNode("OrderAckEDIDirectory");
                if ( n != null )
                    client.OrderAckEDIDirectory = GetAttrValue(n, 0).ToString();

                n = objClientNode.SelectSingleNode("OrderIntegrationAssembly");
                if ( n != null )
                    client.OrderIntegrationAssembly = GetAttrValue(n, 0).ToString();
                n = objClientNode.SelectSingleNode("OrderIntegrationClass");
                if ( n != null )
                    client.OrderIntegrationClass = GetAttrValue(n, 0).ToString();
                n = objClientNode.SelectSingleNode("OrderIntegrationCaption");
                if ( n != null )
                    client.OrderIntegrationCaption = GetAttrValue(n, 0).ToString();

                n = objClientNode.SelectSingleNode("ParentID");
                // Present only when the writer had a non-empty Guid.
                if ( n != null )
                    client.ParentID = new Guid(GetAttrValue(n, 0)); 

                n = objClientNode.SelectSingleNode("TwoStep");
                // Present only when the writer had true, so a missing element means false.
                if ( n != null )
                    client.TwoStep = Convert.ToBoolean(GetAttrValue(n, 0));

                n = objClientNode.SelectSingleNode("AutoInvoice");
                // Convert.ToBoolean accepts "True" or "False" in any case.
                if (n != null)
                    client.AutoInvoice = Convert.ToBoolean(GetAttrValue(n, 0).ToString());

                n = objClientNode.SelectSingleNode("AutoSendInvoice");
                if (n != null)
                    client.AutoSendInvoice = Convert.ToBoolean(GetAttrValue(n, 0).ToString());

                n = objClientNode.SelectSingleNode("AllowTwoStepCompanyDiscounts");
                // Element text, because the writer used WriteElementString for this value.
                if (n != null)
                    client.AllowTwoStepCompanyDiscounts = Convert.ToBoolean(n.InnerText);

                n = objClientNode.SelectSingleNode("EnableAutoGenerateSentQuoteXMLFile");
                if (n != null)
                    client.EnableAutoGenerateSentQuoteXMLFile = Convert.ToBoolean(n.InnerText);

                n = objClientNode.SelectSingleNode("AutoAddNewBrands");
                // Optional. A missing element keeps the default false.
                if (n != null)
                    client.AutoAddNewBrands = Convert.ToBoolean(GetAttrValue(n, 0).ToString());

                // Add the newly entreprised Client into the ClienTDataList-ish thing.
                set.Add(client);
            } // foreach (XmlNode objClientNode in objX.DocumentElement.ChildNodes[0] )

            // Clients appear in the same order as their elements in the input.
            return set;
        }
        /// <summary>
        /// Passing false keeps card numbers as stored ciphertext, which pairs with
        /// GetSerialization(list, true) to write them back unchanged.
        /// </summary>
        public ClientDataList LoadSerialization(string serialized)
        {
            return LoadSerialization(serialized, false);
        }

        /// <summary>
        /// Reads an attribute by position, not by name. For example, status Value="2" gives "2". A
        /// null node, a node with no attributes, or an index past the end throws.
        /// </summary>
        private string GetAttrValue(XmlNode node, int Count)
        {
            return node.Attributes.Item(Count).Value;
        }

        // Placeholder key material; supply the real values.
        static byte[] m_EncryptionKey = {1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12, 13, 14, 15, 16, 17, 18, 19, 20, 21, 22, 23, 24 };
        /// <summary>
        /// The key and IV are static and shared by every instance, so any ClientData can decrypt
        /// what another one encrypted. Changing either value makes previously stored card
        /// ciphertext fail to decrypt. The key array holds 24 bytes, the three-key size for
        /// TripleDES.
        /// </summary>
        static byte[] m_EncryptionIV = {24, 23, 22, 21, 20, 19, 18, 17, 16, 15, 14, 13, 12, 11, 10, 9, 8, 7, 6, 5, 4, 3, 2, 1 };
        
        /// <summary>
        /// Given some data, encrypt it using TripleDES
        /// </summary>
        /// <param name="Data"></param>
        /// <returns></returns>
        private byte[] Encrypt(String Data)
        {
            // A new provider is created on each call. Its defaults are CBC mode with PKCS7
            // padding, and the key and IV are passed explicitly to CreateEncryptor.
            TripleDESCryptoServiceProvider m_Crypto = new TripleDESCryptoServiceProvider();
            // Each character becomes one byte. Convert.ToByte(char) throws OverflowException for
            // any character above 255, so only text in that range can be encrypted.
            char[] dataArray = Data.ToCharArray();
            MemoryStream stream = new MemoryStream();
            // In write mode the encryptor sits in front of the memory stream, so ciphertext
            // collects in stream as plaintext bytes are written.
            CryptoStream cStream = new CryptoStream(stream, m_Crypto.CreateEncryptor(m_EncryptionKey, m_EncryptionIV), CryptoStreamMode.Write);

            for (int i = 0; i < Data.Length; ++i)
            {
                cStream.WriteByte((System.Convert.ToByte(dataArray[i])));
            }
            // FlushFinalBlock pads and writes the last block, and must come before ToArray.
            // Without it the final 8-byte block would be missing: a 16-character input would yield
            // 16 bytes instead of the full 24.
            cStream.FlushFinalBlock();

            // ToArray copies the ciphertext out before Close disposes the streams.
            byte[] array = stream.ToArray();
            stream.Flush();
            cStream.Close();

            return array;
        }

        /// <summary>
        /// Given some encrypted data, decrypt it using TripleDES
        /// </summary>
        /// <param name="Data"></param>
        /// <returns></returns>
        private string Decrypt(string Data)
        {
            // FromBase64String throws FormatException on text that is not valid Base64.
            Byte[] byte_data = Convert.FromBase64String(Data);
            TripleDESCryptoServiceProvider m_Crypto = new TripleDESCryptoServiceProvider();
            MemoryStream stream = new MemoryStream();
            // In write mode the decryptor sits in front of the memory stream, so plaintext
            // collects in stream as ciphertext bytes are written.
            CryptoStream cStream = new CryptoStream(stream, m_Crypto.CreateDecryptor(m_EncryptionKey, m_EncryptionIV), CryptoStreamMode.Write);

            for (int i = 0; i < byte_data.GetLength(0); ++i)
            {
                cStream.WriteByte(byte_data[i]);
            }
            // Removes the padding added by Encrypt, and throws CryptographicException when the
            // padding is invalid.
            cStream.FlushFinalBlock();

            byte[] array = stream.ToArray();
            StringBuilder sb = new StringBuilder(array.Length);

            for (int i = 0; i < array.Length; i++)
            {
                // Maps each byte back to one character, the inverse of the one-byte-per-character
                // step in Encrypt. For example, byte 52 becomes the character '4'.
                sb.Append (System.Convert.ToChar(array[i]));
            }
            string s = sb.ToString();
            stream.Flush();
            cStream.Close();
            return s;
        }
    }
}
