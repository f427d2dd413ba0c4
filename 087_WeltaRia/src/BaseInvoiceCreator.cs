/*
 * Holds the working state of an invoice creator that packages one quote or a list of quotes. Most
 * of the class is protected fields that carry header, dealer, client, job, line-item, pricing and
 * drawing values between the steps that write them. The public entry points first store a drawing
 * resolution, taken either from an application configuration or from explicit width and height
 * values, and then pass the rest of their arguments to the four-argument PackageQuote or
 * PackageQuotes overload. Because of that order, the delegated call can rely on m_iResWidth and
 * m_iResHeight holding the caller's values rather than the defaults of 100.
 */
using System;
using System.Collections.Generic;
using ZALDETIA.CommonLibrary;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.DealerVendor;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.IInvoiceCreator;
using ResourceSchedulingClassLibrary;

namespace WeltaRia
{
    public partial class BaseInvoiceCreator : ZALDETIA.IInvoiceCreator.IInvoiceCreator
    {
        /// <summary>
        /// Backing field for the ViewPhotoDownloader property. It stays null until a caller assigns
        /// the property, so code that uses it must allow for null.
        /// </summary>
        protected IViewPhotoDownloader _viewPhotoDownloader;
        /// <summary>
        /// Scaling sizes for images. Like every float field, they start at 0 until assigned, so any
        /// division by them needs a non-zero value first.
        /// </summary>
        protected float ImageScalingHeight;
        protected float ImageScalingWidth;
        /// <summary>
        /// Private flag that is false by default. Derived classes cannot read it, unlike
        /// ShowUnitConfig next to it, which is protected.
        /// </summary>
        private bool ShowQA;
        protected bool ShowUnitConfig;
        /// <summary>
        /// Public flag, false by default. Callers outside the class can set it directly because it
        /// is a field and not a property.
        /// </summary>
        public bool bScaledThumbnails;

        /// <summary>
        /// Application object reference. It starts null and is not assigned by the constructor.
        /// </summary>
        protected clsApplicationObject m_oAppObject;

        /// <summary>
        /// Public picture size and no-scale flag. They default to 0, 0 and false and can be set
        /// directly by any caller.
        /// </summary>
        public float fPictureWidth;
        public float fPictureHeight;
        public bool bNoScale;


        /// <summary>
        /// Backing field for Silent, false unless a caller sets the property.
        /// </summary>
        private bool m_Silent;

        /// <summary>
        /// By default, should we write special Raw extra fields?
        /// </summary>
        protected virtual bool ShouldWriteRawExtraField(ZALDETIA.CommonLibrary.NameValue.clsNameValue extraField)
        {
            // Returns false for every field without reading the argument, so this base class
            // writes no raw extra fields and a null argument is harmless. Because the method is
            // virtual, a derived class can override it to opt in per field.
            return false;
        }

        /// <summary>
        /// User and data-access references used by the packaging code. The overloads shown here
        /// receive a user and a data-access object as parameters but do not assign these fields
        /// themselves.
        /// </summary>
        protected ZALDETIA.User.clsUser UserObject;
        protected ZALDETIA.IDataAccess.IDataAccess DataAccessObject;
        /// <summary>
        /// Private flags that stay false until this class's own code changes them. Derived classes
        /// cannot see them.
        /// </summary>
        private bool m_bShowCost;
        private bool m_bHideLinesForInaccessibleBrands;


        /// <summary>
        /// Configuration last given to a configuration-taking overload. The width-and-height
        /// overloads do not touch it, so after one of those it still holds whatever an earlier call
        /// stored, or null if there was none.
        /// </summary>
        protected ZALDETIA.ApplicationConfiguration.clsApplicationConfiguration m_oAppConfig;
        /// <summary>
        /// Brand list reference. It starts null.
        /// </summary>
        protected ZALDETIA.CommonLibrary.Brands.CPBrandList m_alAllBrands;

        /// <summary>
        /// Backing field for DealerPrintHeader. It is null until the property is set.
        /// </summary>
        private ZALDETIA.CommonLibrary.QuotePrintHeader m_oPrintHeader;

        /// <summary>
        /// Creates the two client extra-field lists so they start empty instead of null, which lets
        /// code add to them without a null check. Other collections such as LIExtraFields and
        /// PriceModsCalc are created at their declarations. The remaining reference fields start
        /// null.
        /// </summary>
        public BaseInvoiceCreator()
        {
            m_lstClientExtraFields = new List<string>();
            m_lstClientShippingExtraFields = new List<string>();
        }

        #region Properties

        /// <summary>
        /// Wraps m_Silent with no extra logic. Reading it returns exactly what was last written,
        /// false by default.
        /// </summary>
        public bool Silent
        {
            get { return m_Silent; }
            set { m_Silent = value; }
        }

        /// <summary>
        /// Plain wrapper over a private flag that starts false. The three TBD flags are
        /// independent: setting one here does not change either of the others.
        /// </summary>
        public bool QuoteHasAnyTBDLines
        {
            get
            {
                return m_bQuoteHasAnyTBDLines;
            }

            set
            {
                m_bQuoteHasAnyTBDLines = value;
            }
        }

        /// <summary>
        /// Same pattern as QuoteHasAnyTBDLines, over its own private flag.
        /// </summary>
        public bool LIMHasAnyTBDLines
        {
            get
            {
                return m_bLIMHasAnyTBDLines;
            }

            set
            {
                m_bLIMHasAnyTBDLines = value;
            }
        }

        /// <summary>
        /// Same pattern again. This line-level flag is kept apart from the quote-level and
        /// LIM-level flags.
        /// </summary>
        public bool LineHasAnyTBDLines
        {
            get
            {
                return m_bLineHasAnyTBDLines;
            }

            set
            {
                m_bLineHasAnyTBDLines = value;
            }
        }

        /// <summary>
        /// Exposes the private print header so callers and derived classes can set the dealer's
        /// header before packaging.
        /// </summary>
        public ZALDETIA.CommonLibrary.QuotePrintHeader DealerPrintHeader
        {
            get { return m_oPrintHeader; }
            set { m_oPrintHeader = value; }
        }

        /// <summary>
        /// Lets a caller supply the photo downloader. The getter returns the same reference that
        /// was set, or null.
        /// </summary>
        public IViewPhotoDownloader ViewPhotoDownloader
        {
            get
            {
                return _viewPhotoDownloader;
            }
            set
            {
                _viewPhotoDownloader = value;
            }
        }

        /// <summary>
        /// Auto-property with no initializer, so it is null until assigned. Code that enumerates it
        /// must allow for null.
        /// </summary>
        public List<SignedDocumentSignature> Signatures { get; set; }

        #endregion	


        /// <summary>
        /// Copies the configuration into m_oAppConfig and then reads its ResolutionWidth and
        /// ResolutionHeight. A null oConfig therefore throws NullReferenceException on the next
        /// line, before any packaging starts. For example, a configuration with 800 by 600 leaves
        /// m_iResWidth at 800 and m_iResHeight at 600 before the four-argument PackageQuote runs.
        /// </summary>
        public virtual void PackageQuote(string Path, ZALDETIA.CommonLibrary.Quotation.clsQuotation QuoteData, ZALDETIA.User.clsUser User,  ZALDETIA.IDataAccess.IDataAccess DA, ZALDETIA.ApplicationConfiguration.clsApplicationConfiguration oConfig)
        {
            m_oAppConfig = oConfig;
            m_iResWidth = m_oAppConfig.ResolutionWidth;
            m_iResHeight = m_oAppConfig.ResolutionHeight;
            // Delegates only after both resolution fields are written, so the delegated overload
            // sees the configured size instead of the default 100 by 100.
            PackageQuote(Path, QuoteData, User, DA);
        }
        /// <summary>
        /// List counterpart of the configuration overload above. It has the same null rule for
        /// oConfig and the same order: store the configuration, copy the resolution, then delegate
        /// to the four-argument PackageQuotes.
        /// </summary>
        public virtual void PackageQuotes(string Path, System.Collections.Generic.List<ZALDETIA.CommonLibrary.Quotation.clsQuotation> Quotes, ZALDETIA.User.clsUser User, ZALDETIA.IDataAccess.IDataAccess DA, ZALDETIA.ApplicationConfiguration.clsApplicationConfiguration oConfig)
        {
            m_oAppConfig = oConfig;
            m_iResWidth = m_oAppConfig.ResolutionWidth;
            m_iResHeight = m_oAppConfig.ResolutionHeight;
            PackageQuotes(Path, Quotes, User, DA);
        }
        /// <summary>
        /// Sets the resolution straight from the arguments and leaves m_oAppConfig unchanged. No
        /// range check is made, so 0 or negative sizes pass through to the delegated call as given.
        /// </summary>
        public virtual void PackageQuote(string Path, ZALDETIA.CommonLibrary.Quotation.clsQuotation QuoteData, ZALDETIA.User.clsUser User, ZALDETIA.IDataAccess.IDataAccess DA, int ResWidth, int ResHeight)
        {
            m_iResWidth = ResWidth;
            m_iResHeight = ResHeight;
            // Delegates after the resolution is set. With ResWidth 1024 and ResHeight 768, the
            // four-argument overload runs with m_iResWidth 1024 and m_iResHeight 768.
            PackageQuote(Path, QuoteData, User, DA);
        }
        /// <summary>
        /// List counterpart of the width-and-height overload. It has the same unchecked values and
        /// also leaves m_oAppConfig as it was.
        /// </summary>
        public virtual void PackageQuotes(string Path, System.Collections.Generic.List<ZALDETIA.CommonLibrary.Quotation.clsQuotation> Quotes, ZALDETIA.User.clsUser User, ZALDETIA.IDataAccess.IDataAccess DA, int ResWidth, int ResHeight)
        {
            m_iResWidth = ResWidth;
            m_iResHeight = ResHeight;
            // Resolution fields are instance state, so after this call they remain at these values
            // for any later call that does not set them again.
            PackageQuotes(Path, Quotes, User, DA);
        }

        #region Variables
        /// <summary>
        /// Quote header values kept as strings, so amounts and dates are held as text rather than
        /// as numbers. They are null until assigned.
        /// </summary>
        protected string QuoteID;
        protected string ProjectName;
        protected string QuoteName;
        protected string CustomerQuoteNumber;
        protected string Status;
        protected string PONumber;
        protected string DealerPONumber;
        protected string TrackingNumber;
        protected string QuoteIntegrationID;
        protected string StateSalesTax;
        protected string LocalSalesTax;
        protected string LaborBucket;
        protected string LaborBucketTaxable;
        protected string Carrier;
        protected string Terms;
        protected string PromotionName;
        protected string QuoteNumberOfTimesOrdered;

        /// <summary>
        /// Quote-level totals, also kept as strings, so any arithmetic on them needs parsing first.
        /// </summary>
        protected string Labor;
        protected string Freight;
        protected string SalesTax;
        protected string TotalTax1;         // tax with reference to truetax
        protected string TotalTax2;         // additional tax.
        protected string SubTotal;
        protected string SubTotalCustomer;
        protected string TotalList;
        protected string TotalDiscount;
        protected string TotalExtended;
        protected string TotalCustomer;
        protected string TotalCustomerPrice;
        protected string CashDeposit;
        protected string PreSavingsTotal;
        protected string TotalSaving;
        protected string TotalSurTaxAmt;
        protected string ExpirationDate;
        protected string CreationDate;
        protected string DateRequested;
        protected string OrderDate;
        protected string ShipDate;
        protected string PriceLockExpiration;
        protected string DealerDisclaimer;
        protected string TotalDealerFreight;
        protected string TotalDealerMisc;
        protected string TotalDealerTax1;
        protected string TotalDealerHandling;
        protected string TotalDealerTax2;
        protected string TotalDealerPrice;
        protected string PayTermCode;
        protected string PayTerm;
        protected string SalesPerson;
        protected string FirstOrderDate;
        protected string LastServerUpdate;
        protected string ChildType;
        protected string Token;
        protected string Rush;
        protected string FOB;
        protected string CompletionDate;
        protected string LoadDate;
        protected string Discount;     
        protected string CustomDiscount;
        protected string DropNumber;
        protected string ShippingZone;
        protected string ShippingBranch;
        protected string SalesTerms;
        protected string OrderComment;
        /// <summary>
        /// Notes data object for the quote, null until assigned.
        /// </summary>
        protected QuoteNotesData m_oQuoteNotesData;
        protected string QuoteHeaderExpandableFieldValue;
        protected string PriceBookName;
        protected string TemplateID;
        protected string TemplateName;
        protected ZALDETIA.CommonLibrary.TemplateInfo TemplateInfoObject;
        protected ZALDETIA.CommonLibrary.ShippingBranch ShippingBranchObject;
        /// <summary>
        /// Report data object for the client, null until assigned.
        /// </summary>
        protected ClientReportData ClientReportData;

        /// <summary>
        /// Stored as a float, unlike most totals here, so it starts at 0 rather than null.
        /// </summary>
        protected float TotalWeight;
        protected string TotalRetention;
        protected string TotalCustomerQuoteDiscount;
        protected string TotalDealerQuoteDiscount;
        protected string TotalCustomerQuoteDiscountWithCharges;
        protected string TotalDealerQuoteDiscountWithCharges;
        protected string TotalCustomerPriceWithoutDiscount;
        protected string TotalDealerPriceWithoutDiscount;
        
        //Dealer Variables
        protected string Username;
        protected string QuoteUserName;
        protected string Firstname;
        protected string Lastname;
        protected string UserID;
        protected string EmailAddress;
        protected string CompanyName;
        protected string CompanyAddress1;
        protected string CompanyAddress2;
        protected string CompanyAddress3;
        protected string CompanyCity;
        protected string CompanyState;
        protected string CompanyZip;
        protected string CompanyEmail;
        protected string CompanyFax;
        protected string CompanyPhone;
        protected string sUserFullName;


        //Dealer Brand Abbreviation
        protected string DBAIntegrationID;
        protected string DBADealerID;
        protected string DBADealerName;
        protected string DBAName;
        protected string DBAAddress1;
        protected string DBAAddress2;
        protected string DBAAddress3;
        protected string DBACity;
        protected string DBAState;
        protected string DBAZip;
        protected string DBAPhone;
        protected string DBAFax;
        protected string DBACurrencyCode;
        protected string DBADealerTax1;
        protected string DBADealerTax2;
        protected string DBAMobilePhone;
        protected string DBAEmail;
        protected string DBAIntegrationID2;
        protected string DBAIntegrationID3;


        //Client Variables
        protected string sClientNotes;
        protected string sClientTerms;
        protected string sClientComments;
        /// <summary>
        /// List created by the constructor, so it is empty rather than null on a fresh instance.
        /// </summary>
        protected List<string> m_lstClientExtraFields;
        protected string TeamMember;
        protected string ClientSalesTerritoryID;
        protected string ClientCurrencyID;


        //Client Shipping Info
        protected string DSAIntegrationID;
        protected string DSADealerID;
        protected string DSADealerName;
        protected string DSAName;
        protected string DSAAddress1;
        protected string DSAAddress2;
        protected string DSAAddress3;
        protected string DSACity;
        protected string DSAState;
        protected string DSAZip;
        protected string DSAPhone;
        protected string DSAFax;
        protected string DSACountry;
        protected string DSAInstructions;
        protected string DSAMobilePhone;
        protected string DSAEmail;
        /// <summary>
        /// Also created by the constructor, so a new instance starts with an empty list here as
        /// well.
        /// </summary>
        protected List<string> m_lstClientShippingExtraFields;

        /// <summary>
        /// Ship-address list that is not created by the constructor and starts null.
        /// </summary>
        protected ClientAddressList m_lClientShipAddresses;

        /// <summary>
        /// Fields with the DCBA prefix: name, address, phone and fax, ten numbered fields, customer
        /// info, country, an integration identifier, mobile phone and email.
        /// </summary>
        protected string DCBAName;
        protected string DCBAAddress1;
        protected string DCBAAddress2;
        protected string DCBAAddress3;
        protected string DCBACity;
        protected string DCBAState;
        protected string DCBAZip;
        protected string DCBAPhone;
        protected string DCBAFax;
        protected string DCBAField1;
        protected string DCBAField2;
        protected string DCBAField3;
        protected string DCBAField4;
        protected string DCBAField5;
        protected string DCBAField6;
        protected string DCBAField7;
        protected string DCBAField8;
        protected string DCBAField9;
        protected string DCBAField10;
        protected string DCBACustomerInfo;
        protected string DCBACountry;
        protected string DCBACustomerIntegrationID;

        protected string DCBAMobilePhone;
        protected string DCBAEmail;

        /// <summary>
        /// Fields with the DCSA prefix, parallel to the DCBA group. This group also has first and
        /// last name, lot, and separate DCSACounty and DCSACountry fields, which hold different
        /// values.
        /// </summary>
        protected string DCSAName;
        protected string DCSAAddress1;
        protected string DCSAAddress2;
        protected string DCSAAddress3;
        protected string DCSACity;
        protected string DCSAState;
        protected string DCSAZip;
        protected string DCSAPhone;
        protected string DCSAFax;
        protected string DCSAField1;
        protected string DCSAField2;
        protected string DCSAField3;
        protected string DCSAField4;
        protected string DCSAField5;
        protected string DCSAField6;
        protected string DCSAField7;
        protected string DCSAField8;
        protected string DCSAField9;
        protected string DCSAField10;
        protected string DCSAFirstName;
        protected string DCSALastName;
        protected string DCSAEmail;
        protected string DCSACustomerInfo;
        protected string DCSACounty;
        protected string DCSACustomerIntegrationID;

        protected string DCSAMobilePhone;

        protected string DCSALot;
        protected string DCSACountry;


        /// <summary>
        /// Job-site details. The numbered JobField values and the second name and phone fields are
        /// separate strings, each null until assigned.
        /// </summary>
        protected string JobBidBy;
        protected string JobName;
        protected string JobAddress;
        protected string JobCity;
        protected string JobState;
        protected string JobZip;
        protected string JobPhone;
        protected string JobSiteInfo;
        protected string JobShipToJobSite;
        protected string JobComment;
        protected string JobAddress2;

        protected string JobCounty;
        protected string JobCountry;

        protected string JobField1;
        protected string JobField2;
        protected string JobField3;
        protected string JobField4;
        protected string JobField5;
        protected string JobField6;
        protected string JobField7;
        protected string JobField8;
        protected string JobField9;
        protected string JobField10;
        protected string JobLot;
        protected string JobBusinessPhone;
        protected string JobFax;

        protected string JobName2;
        protected string JobBusinessPhone2;
        protected string JobMobilePhone;
        protected string JobMobilePhone2;
        protected string JobEmail;

        /// <summary>
        /// Thirty numbered header fields, each an independent string.
        /// </summary>
        protected string HeadField1;
        protected string HeadField2;
        protected string HeadField3;
        protected string HeadField4;
        protected string HeadField5;
        protected string HeadField6;
        protected string HeadField7;
        protected string HeadField8;
        protected string HeadField9;
        protected string HeadField10;
        protected string HeadField11;
        protected string HeadField12;
        protected string HeadField13;
        protected string HeadField14;
        protected string HeadField15;
        protected string HeadField16;
        protected string HeadField17;
        protected string HeadField18;
        protected string HeadField19;
        protected string HeadField20;
        protected string HeadField21;
        protected string HeadField22;
        protected string HeadField23;
        protected string HeadField24;
        protected string HeadField25;
        protected string HeadField26;
        protected string HeadField27;
        protected string HeadField28;
        protected string HeadField29;
        protected string HeadField30;

        /// <summary>
        /// Header, custom-data and new-quote-question content, each held as XML text in a string.
        /// </summary>
        protected string HeadFieldXML;
        protected string CustomDataXML;
        protected string NewQuoteQuestionsXML;

        /// <summary>
        /// Terms-and-conditions and warranty texts, null until assigned.
        /// </summary>
        protected string ProposalTermsConditions;
        protected string ContractTermsConditions;
        protected string ManufacturerWarranty;
        protected string ClientWarranty;

        /// <summary>
        /// Setup-charge values. Prices, percentages and taxable flags are all kept as strings.
        /// </summary>
        protected string SetupChargeID;
        protected string SetupChargeName;
        protected string SetupChargeDescription;
        protected string SetupChargeListPrice;
        protected string SetupChargeDealerPrice;
        protected string SetupChargeCustomerPrice;
        protected string SetupChargeFreightCharge;
        protected string SetupChargeFreightPct;
        protected string SetupChargeLaborBucketAmt;
        protected string SetupChargeLaborBucketPct;
        protected string SetupChargeLaborTaxable;
        protected string SetupChargeFreightTaxable;
        protected string SetupChargeTwoStepPrice;
        protected string SetupChargeTax1;
        protected string SetupChargeTax2;
        protected string SetupChargeTax3;
        protected string SetupChargeTax4;
        protected string SetupChargeCustom;
        protected string SetupChargeDealerFreight;
        protected string SetupChargeDealerHandling;
        protected string SetupChargeDealerMisc;
        /// <summary>
        /// Initialised to Guid.Empty, so an unassigned vendor compares equal to Guid.Empty rather
        /// than being null.
        /// </summary>
        protected Guid SetupChargeDealerVendorID = Guid.Empty;

        /// <summary>
        /// Extended-warranty eligibility and terms, kept as strings.
        /// </summary>
        protected string QuoteEligibleForExtendedWarranty;
        protected string RetailExtendedWarrantyTerms;

        //LIM for line item
        protected string LIMDescription;
        protected string LIMTotalPrice;
        protected string LIMImageFilename;
        protected string LIMQTY;
        protected string LIMLeadtime;
        protected string LIMRoom;
        protected string LIMLineNumber;
        protected string LIMLineQuantity;
        protected string LIMField1;
        protected string LIMField2;
        protected string LIMField3;
        protected string LIMField4;
        protected string LIMField5;
        protected string LIMField6;
        protected string LIMField7;
        protected string LIMField8;
        protected string LIMField9;
        protected string LIMField10;

        /// <summary>
        /// Configurator and identifier values for the current LIM, plus its description as XML
        /// text.
        /// </summary>
        protected string ConfiguratorType;
        protected string LIMConfiguratorPKVersion;
        protected string LIMItemID;
        protected string LIMToken;
        protected string sLIMDescriptionXML;

        protected string sFromQuoteTemplate;
        protected string BrandID;
        protected string BrandName;
        /// <summary>
        /// LIM weight is a float and starts at 0. The LIM prices next to it are strings and start
        /// null.
        /// </summary>
        protected float LIMWeight;
        protected string LIMTotalGrossPrice;
        protected string LIMDealerNetPrice;
        protected string LIMCompanyNetPrice;
        protected string LIMCustomerNetPrice;
        protected string LIMClientSKUNumber;
        protected string LIMVendorName;
        protected string LIMVendorIndependentPricing;
        protected string PKVendorBackendName;
        protected string LIMPromoSavingsTotal;
        /// <summary>
        /// Array of extra drawings for a LIM. It is null until assigned, so it must be checked
        /// before indexing or enumerating.
        /// </summary>
        protected InvoiceDrawing[] LimAdditionalDrawings;

        //Line Items
        protected string LineItemNumber;
        protected string LineItemName;
        protected string LinePrice;
        protected string PictureFile;
        protected string LeadTime;
        protected string Description;
        protected string Room;
        protected string Quantity;
        protected string ProductCode;
        protected string MarkupPct;
        protected string MarkupAmt;
        protected string FreightCharge;            
        protected string ExtendedPrice;
        protected string CustomerPrice;
        protected string CustomerListPrice;
        protected string DiscountPrice;         
        protected string Cost;                   
        protected string ExtendedCost;
        protected string DealerExtendedPrice;     

        //Unit Dimensions Variables
        protected string Metric;
        protected string ImperialInchesDecimal;
        protected string ImperialFeetAndInchesDecimal;
        protected string ImperialFeetAndInchesFractions;
        protected string UValue;
        protected string DPRating;
        protected string Limitations;
        protected string UOM;
        protected string ShippingVolume;
        protected string LIConfiguratorPKVersion;
        protected string DPPositive;
        protected string DPNegative;

        /// <summary>
        /// Shipping, notes, sequence and install-price values for the current line, each a string.
        /// </summary>
        protected string PlannedShipDate;
        protected string PKNotes;
        protected string Comment;
        protected string SequenceID;
        protected string LINotes;
        protected string LIWeight;
        protected string CustomerInstallPrice;

        /// <summary>
        /// Package and promotion-savings values for the current line.
        /// </summary>
        protected string PackageNumber;
        protected string PackageName;
        protected string ExtendedPromoSavings;
        protected string SavingsPercentage;
        protected string CustomerPromoText;

        /// <summary>
        /// Each size is kept twice, as a display string and as a matching string with the Raw
        /// suffix.
        /// </summary>
        protected string RoughOpening;
        protected string RoughOpeningRaw;
        protected string OverallRO;
        protected string OverallRORaw;
        protected string OverallUnitSize;
        protected string OverallUnitSizeRaw;
        protected string FrameSize;
        protected string FrameSizeRaw; 
        protected string BrickmouldSize;
        protected string BrickmouldSizeRaw; 

        /// <summary>
        /// Height and width values per opening type, stored separately from the combined size
        /// strings above.
        /// </summary>
        protected string BrickmouldHeight;
        protected string BrickmouldWidth;
        protected string MasonryHeight;
        protected string MasonryWidth;
        protected string RoughOpeningHeight;
        protected string RoughOpeningWidth;
        /// <summary>
        /// Description XML, node name and value, PO, project and special-order text for the current
        /// line.
        /// </summary>
        protected string sLIDescriptionXML;
        protected string NodeName;
        protected string NodeValue;
        protected string sLIPONumber;
        protected string sLIProjectName;
        protected string sSpecialOrderInstructions;
        protected string sLIFreightPct;
        protected string sLILaborAmount;
        protected string sLILaborPct;

        /// <summary>
        /// SKU number and override description for the client.
        /// </summary>
        protected string LIClientSKUNumber;
        protected string LIClientSKUOverrideDescription;

        /// <summary>
        /// Two-step prices and dealer charges kept as strings.
        /// </summary>
        protected string TwoStepPrice;
        protected string TwoStepExtendedPrice;
        protected string DealerFreight;
        protected string DealerHandling;
        protected string DealerMisc;
        protected string DealerPackingCharge;
        protected string TipToTiptype;

        /// <summary>
        /// Twenty numbered line-item fields plus the manufacturing branch value, each independent.
        /// </summary>
        protected string LIField1;
        protected string LIField2;
        protected string LIField3;
        protected string LIField4;
        protected string LIField5;
        protected string LIField6;
        protected string LIField7;
        protected string LIField8;
        protected string LIField9;
        protected string LIField10;
        protected string LIField11;
        protected string LIField12;
        protected string LIField13;
        protected string LIField14;
        protected string LIField15;
        protected string LIField16;
        protected string LIField17;
        protected string LIField18;
        protected string LIField19;
        protected string LIField20;
        protected string sLIManufacturingBranch;

        /// <summary>
        /// Promotion list and a separate boolean. The boolean is not derived from the list, so the
        /// two must be set together.
        /// </summary>
        protected AppliedCustomerPromotionList AppliedCustomerPromotionsList;
        protected bool HasAppliedCustomerPromotions;

        /// <summary>
        /// Line and LIM field XML, backorder text, a special-order flag and a custom text field.
        /// </summary>
        protected string LIFieldXML;
        protected string LIMFieldXML;
        protected string sLIBackorder;
        protected bool m_bSpecialOrderUnit;
        protected string m_sLICustomTextField1;

        /// <summary>
        /// Drawing array for the line, null until assigned, like LimAdditionalDrawings.
        /// </summary>
        protected InvoiceDrawing[] LIAdditionalDrawings;
        /// <summary>
        /// Modification lists kept next to their Parsable string forms. Changing a list does not
        /// update its string, and changing the string does not update its list.
        /// </summary>
        protected clsNameValueVisibleList PriceMods;
        protected clsNameValueVisibleList DiscountMods;
        protected List<clsNameValueVisible> CostMods;
        protected string PriceModParsable;
        protected string DiscountModParsable;
        protected string CostModsParsable;
        /// <summary>
        /// Created at its declaration, so it is an empty list, not null, on a new instance.
        /// </summary>
        protected List<string> LIExtraFields = new List<string>();
        /// <summary>
        /// Custom fields, warranty lists and a parsable warranty string. The string is not tied to
        /// the lists.
        /// </summary>
        protected clsNameValueLists CustomFields;
        protected LineItemWarrantyList LineItemWarranties;
        protected ZALDETIA.CommonLibrary.WarrantyList Warranties;
        protected string WarrantiesParsable;

        /// <summary>
        /// Warranty-length list, null until assigned.
        /// </summary>
        protected WarrantyLengthList WarrantyLengths;

        /// <summary>
        /// Long description text for the current line.
        /// </summary>
        protected string sLongDescription;

        protected bool LIMHideDimensions;                            //Ability to hide LIM line item dimensions
        protected bool LIMHideTextPrimes;                            //Ability to hide  primes  when printing LIM "Hidden" line item
        protected bool LIMWireOnly;                                  //Show only wire frame drawings
        protected bool LIMBlackOnWhite;                              //Show only Black and White Drawings

        protected bool LIHideDimensions;                             //Ability to hide line item dimensions
        protected bool LIHideTextPrimes;                             //Ability to hide  primes when printing "Hidden" line item
        protected bool LIWireOnly;                                   //Show only wire frame drawings
        protected bool LIBlackOnWhite;                               //Show only Black and White Drawings

        /// <summary>
        /// False unless set. Tax code, account number and the two tax labels follow as plain
        /// strings.
        /// </summary>
        protected bool m_bIncludeCanceledLines;
        protected string sTaxCode;
        protected string GreatPlainsAccountNumber;
        protected string sTaxOneLabel;
        protected string sTaxTwoLabel;
        /// <summary>
        /// Data-access field kept separately from DataAccessObject. Assigning one of them does not
        /// set the other.
        /// </summary>
        protected ZALDETIA.IDataAccess.IDataAccess m_oDataAccess;
        /// <summary>
        /// Extra-field list, null until assigned, unlike the string lists that are created up
        /// front.
        /// </summary>
        protected ZALDETIA.CommonLibrary.NameValue.clsNameValueList ExtraFields;
        /// <summary>
        /// Install modifications, additional charges, appointments and dealer vendors, each null
        /// until assigned.
        /// </summary>
        protected List<LineItemInstallLineModification> m_oLineItemInstallLineModifications;
        protected List<LineItemAdditionalCharge> m_oLineItemAdditionalCharges;
        protected List<AppointmentObject> m_oAppointments;
        protected DealerVendorDefinitionList m_lDealerVendors;

        /// <summary>
        /// Backing flags for the three TBD properties, each explicitly false at construction.
        /// </summary>
        private bool m_bQuoteHasAnyTBDLines = false;
        private bool m_bLIMHasAnyTBDLines = false;
        private bool m_bLineHasAnyTBDLines = false;

        /// <summary>
        /// Retention, held-item, installation-charge and payment collections, null until assigned.
        /// </summary>
        protected LineItemRetentionList LIRetentions;
        protected LineItemHeldItemList LIHeldItems;
        protected ZALDETIA.CommonLibrary.Quotation.ChargeList LIInstallationCharges;
        protected ZALDETIA.CommonLibrary.QuotePaymentList QuotePayments;
        
        /// <summary>
        /// Dealer markup, margin, multiplier and override prices kept as strings.
        /// </summary>
        protected string DealerMarkupPct;
        protected string DealerMarkupAmt;
        protected string GrossMargin;
        protected string Multiplier;
        protected string OverrideDealerPrice;
        protected string OverrideCustomerPrice;
        /// <summary>
        /// Enum value, so it starts at the enum's zero value rather than null.
        /// </summary>
        protected ZALDETIA.CommonLibrary.Quotation.CanceledStatus LineItemCancelled;
        
        /// <summary>
        /// Two-step user, two-step quote and the display flag, all false until set.
        /// </summary>
        protected bool m_bTwoStepUser;
        protected bool m_bTwoStepQuote;
        protected bool m_bShowTwoStepPriceAsCustomerPrice; //Save summary not showing discount;

        /// <summary>
        /// Installation-charge totals held as strings, split by line item or quote, dealer or
        /// customer, and material, labor or tax.
        /// </summary>
        protected string InstallationChargeLineItemWidth;
        protected string InstallationChargeLineItemHeight;
        protected string InstallChargesLIDealerMaterialTotal;
        protected string InstallChargesLIDealerLaborTotal;
        protected string InstallChargesLIDealerMaterialTaxTotal;
        protected string InstallChargesLIDealerLaborTaxTotal;
        protected string InstallChargesLIDealerTaxTotal;
        protected string InstallChargesLIDealerPreTaxTotal;
        protected string InstallChargesLIDealerTotal;
        protected string InstallChargesLIDealerQuoteDiscountTotal;
        protected string InstallChargesLICustomerQuoteDiscountTotal;
        protected string InstallChargesLICustomerMaterialTotal;
        protected string InstallChargesLICustomerLaborTotal;
        protected string InstallChargesLICustomerMaterialTaxTotal;
        protected string InstallChargesLICustomerLaborTaxTotal;
        protected string InstallChargesLICustomerTaxTotal;
        protected string InstallChargesLICustomerPreTaxTotal;
        protected string InstallChargesLICustomerTotal;
        protected string InstallChargesQuoteDealerLaborTotal;
        protected string InstallChargesQuoteDealerMaterialTotal;
        protected string InstallChargesQuoteDealerLaborTaxTotal;
        protected string InstallChargesQuoteDealerMaterialTaxTotal;
        protected string InstallChargesQuoteDealerTaxTotal;
        protected string InstallChargesQuoteDealerPreTaxTotal;
        protected string InstallChargesQuoteDealerTotal;
        protected string InstallChargesQuoteDealerDiscountTotal;
        protected string InstallChargesQuoteCustomerLaborTotal;
        protected string InstallChargesQuoteCustomerMaterialTotal;
        protected string InstallChargesQuoteCustomerLaborTaxTotal;
        protected string InstallChargesQuoteCustomerMaterialTaxTotal;
        protected string InstallChargesQuoteCustomerTaxTotal;
        protected string InstallChargesQuoteCustomerPreTaxTotal;
        protected string InstallChargesQuoteCustomerTotal;
        protected string InstallChargesQuoteCustomerDiscountTotal;
        /// <summary>
        /// Pricing-totals object, null until assigned.
        /// </summary>
        protected QuotePricingTotals m_oPricingTotals;

        /// <summary>
        /// Customer-system user details.
        /// </summary>
        protected string CustomerSystemUserID;
        protected string CustomerSystemUserFirstName;
        protected string CustomerSystemUserLastName;
        protected string CustomerSystemUserRole;
        /// <summary>
        /// Session-level customer-integration values, each a separate string.
        /// </summary>
        protected string SessionLevelCustomerIntegrationCustomerNumber;
        protected string SessionLevelCustomerIntegrationStoreNumber;
        protected string SessionLevelCustomerIntegrationStoreName;
        protected string SessionLevelCustomerIntegrationStoreAddressLine1;
        protected string SessionLevelCustomerIntegrationStoreAddressLine2;
        protected string SessionLevelCustomerIntegrationStoreCity;
        protected string SessionLevelCustomerIntegrationStoreState;
        protected string SessionLevelCustomerIntegrationStoreZipCode;
        protected string SessionLevelCustomerIntegrationCustomerFirstName;
        protected string SessionLevelCustomerIntegrationCustomerLastName;
        protected string SessionLevelCustomerIntegrationCustomerAddressLine1;
        protected string SessionLevelCustomerIntegrationCustomerAddressLine2;
        protected string SessionLevelCustomerIntegrationCustomerHomePhoneNumber;
        protected string SessionLevelCustomerIntegrationCustomerHomePhoneExtension;
        protected string SessionLevelCustomerIntegrationCustomerWorkPhoneNumber;
        protected string SessionLevelCustomerIntegrationCustomerWorkPhoneExtension;
        protected string SessionLevelCustomerIntegrationCustomerCity;
        protected string SessionLevelCustomerIntegrationCustomerState;
        protected string SessionLevelCustomerIntegrationCustomerZipCode;
        protected string SessionLevelCustomerIntegrationCustomerOrderNumber;
        protected string SessionLevelCustomerIntegrationDesignDescription;
        protected string SessionLevelCustomerIntegrationCustomerEmail;
        protected string SessionLevelCustomerIntegrationCustomerStorePhoneNumber;
        /// <summary>
        /// Extended-warranty eligibility, two special-order custom fields and A/B test XML, all
        /// strings.
        /// </summary>
        protected string LIEligibleForExtendedWarranty;
        protected string LISpecialOrderCustomField1;
        protected string LISpecialOrderCustomField2;
        protected string ABTestCodeXML;       
        #endregion

        #region Member Variables

        // Details about the drawing cache
        private IDisposable m_oDirect3DCache;
        /// <summary>
        /// Default resolution of 100 by 100. It is used only when no overload has supplied a size,
        /// because every overload shown overwrites both values.
        /// </summary>
        protected int m_iResWidth = 100;
        protected  int m_iResHeight = 100;
        /// <summary>
        /// Default size of 100 for additional drawings. Nothing here ties it to m_iResWidth or
        /// m_iResHeight.
        /// </summary>
        protected  int AdditionalDrawingWidth = 100;
        protected  int AdditionalDrawingHeight = 100;
        protected float Scale = .0416f;

        /// <summary>
        /// Created at construction, so it is not null unless something replaces it.
        /// </summary>
        protected ReportOptions m_oReportOptions = new ReportOptions();

        /// <summary>
        ///Gets or sets the Display Measurement Type Override value setting for this quote.
        /// </summary>
        public ManufacturerMeasurementTypes? DisplayMeasurementTypeOverride { get; set; }

        /// <summary>
        /// Starts as an empty string rather than null, so string methods can be called on it
        /// immediately.
        /// </summary>
        protected string sMeasurementDisplayPref = string.Empty;
        /// <summary>
        /// Default image density of 72. The two configuration-description strings after it also
        /// start empty rather than null.
        /// </summary>
        protected int ImagePPI = 72;
        protected string LongConfigDesc = string.Empty;
        protected string ShortConfigDesc = string.Empty;
        /// <summary>
        /// Gets or sets whether to include drawing primes or not.
        /// </summary>
        public bool bIncludeDrawingPrimes {get;set;}

        /// <summary>
        /// Created empty at declaration, like LIExtraFields, so adding to it needs no null check.
        /// </summary>
        protected List<PriceModCalculated> PriceModsCalc = new List<PriceModCalculated>();

        /// <summary>
        /// Remaining-time and touch-time totals as strings.
        /// </summary>
        protected string RemainingTime;
        protected string TouchTimes_TotalTime;
        protected string TouchTimes_TotalCost;
        /// <summary>
        /// Each array here is null until assigned, so each one needs its own null check before
        /// indexing.
        /// </summary>
        protected string[] Service;
        protected string[] ReasonCode;
        protected string[] Component;
        protected string[] Type;
        protected string[] Problem;
        protected string[] NoCharge;
        protected string[] CrewSize;
        protected string[] SkillLevel;
        protected string[] Qty;
        protected string[] MultiplybyLineQty;
        protected string[] EstimatedTime;
        protected string[] Complete;
        protected string[] TouchTime_Cost;
        protected string[] TouchTime_TotalTime;
        protected string[] TouchTime_TotalCost;
        /// <summary>
        /// Order type and business segment strings.
        /// </summary>
        protected string OrderType;
        protected string BusinessSegment;
        
        #endregion

        /// <summary>
        /// Cache from a string key to a list of promotions, created empty at construction. It is
        /// private, so only this class's own code reads it or fills it.
        /// </summary>
        private Dictionary<string, List<Promotion>> m_oPromotionCache = new Dictionary<string, List<Promotion>>();
    }
}
