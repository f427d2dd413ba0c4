/*
 * Holds one priced charge: dealer and customer prices, markups, four tax amounts, override flags
 * and the customer and dealer installation material, labor and quantity settings, with no pricing
 * arithmetic of its own. A charge starts from the constructor's fixed defaults and is then filled
 * from another charge (CopyTo through Clone, or SetCharge), from an InstallationCharge template
 * via UpdateInstallationChargeValues, or by loading XML or binary data. The XML path writes named
 * elements and leaves out many zero or default values; the loader keeps the current value wherever
 * an element is absent, so loading into a freshly constructed instance is what restores those
 * defaults. The binary path writes a version tag and then a fixed positional field sequence that
 * must be read back in exactly the same order. ChargeName and CategoryName prefer the Original
 * names when those are non-empty, and every copy and serializer reads through those getters.
 */
using WeltaRia.WebCommon;
using ZALDETIA.CommonLibrary.NameValue;
using System;
using System.Text;
using System.Xml;
using System.Globalization;

namespace ZALDETIA.CommonLibrary.Quotation
{
    /// <summary>
    /// Charge class is a data class representing a priced charge on a quotation.
    /// </summary>
    public class Charge : WELLERIABinarySerialization, IPriceFields
    {
        #region Charge Member Variables
        /// <summary>
        /// Version tag written first by GetBinarySerialization. LoadBinarySerialization throws when
        /// the stored tag differs, so binary data carrying any other number is rejected instead of
        /// being misread. A change to the field sequence in GetBaseBinarySerialization and
        /// LoadBaseBinarySerialization goes together with this number.
        /// </summary>
        protected const short m_iBinarySerializeVersion = 1;
        /// <summary>
        /// Backing field for ChargeID. LoadSerialization parses straight into it with
        /// Int32.TryParse, so a ChargeID element holding non-numeric text sets it to 0.
        /// </summary>
        private int m_iChargeID;
        /// <summary>
        /// Name as last given to the ChargeName setter. The getter returns it only while
        /// OriginalChargeName is null or empty.
        /// </summary>
        private string m_sChargeName;
        /// <summary>
        /// Category as last given to the CategoryName setter. The getter returns it only while
        /// OriginalCategoryName is null or empty.
        /// </summary>
        private string m_sCategoryName;
        private ChargePriceType m_oPriceType;
        private bool m_bIsOverrideCharge;
        private DateTime m_dtCreateDate;
        private DateTime m_dtLastEditDate;
        private InstallationTaxSelections m_oDealerTaxSelection;
        private InstallationTaxSelections m_oCustomerTaxSelection;
        private bool m_bApplyMarkups;
        private bool m_bApplyDealerMarkups;
        /// <summary>
        /// The totals are stored values. This class never computes them from the unit prices or the
        /// quantity; callers or the loaders set them.
        /// </summary>
        private double m_dTotalDealerPrice;
        private double m_dTotalCustomerPrice;
        private bool m_bNeedsIntegration;
        private bool m_bDeleted;
        /// <summary>
        /// Cleared by the constructor and by SetCharge, and set to true on each charge produced by
        /// CopyTo. Otherwise it changes only through callers or through loading serialized data,
        /// which restores the saved flag.
        /// </summary>
        private bool m_bDirty;
        private bool m_bDiscountable;
        private double m_dListPrice;
        private double m_dDealerPrice;
        private double m_dCustomerPrice;
        private double m_dMarkupPct;
        private double m_dMarkupAmt;
        private double m_dDealerMarkupPct;
        private double m_dDealerMarkupAmt;
        private double m_dTax1;
        private double m_dTax2;
        private double m_dTax3;
        private double m_dTax4;
        private bool m_bOverrideDealerPrice;
        private bool m_bOverrideCustomerPrice;
        private double m_dOverriddenDealerPrice;
        private double m_dOverriddenCustomerPrice;
        private double m_dDealerExtendedPrice;
        private double m_dCustomerExtendedPrice;
        /// <summary>
        /// The constructor sets this to 1, which is also the value the XML writer treats as the
        /// default and leaves out.
        /// </summary>
        private float m_fQuantity;
        private bool m_bCustomerIsTaxable;
        private bool m_bDealerIsTaxable;
        /// <summary>
        /// Both serializers store this as its integer value. The constructor starts it at
        /// UserContexts.DCP.
        /// </summary>
        private UserContexts m_iUserContext;
        private bool m_bInvoiceable;
        #endregion

        #region IPriceFields implementation
        /// <summary>
        /// Clone(true) leaves this at the constructor's 0 instead of copying it. SetCharge and
        /// UpdateInstallationChargeValues overwrite it from their source.
        /// </summary>
        public int ChargeID
        {
            get { return m_iChargeID; }
            set { m_iChargeID = value; }
        }
        /// <summary>
        /// Returns Guid.Empty for every instance. ChargeID is the identifier that copying and both
        /// serializers carry.
        /// </summary>
        public Guid ID
        {
            get { return Guid.Empty; }
        }
        public bool Discountable
        {
            get { return m_bDiscountable; }
            set { m_bDiscountable = value; }
        }
        public double ListPrice
        {
            get { return m_dListPrice; }
            set { m_dListPrice = value; }
        }
        public double DealerPrice
        {
            get { return m_dDealerPrice; }
            set { m_dDealerPrice = value; }
        }
        public double CustomerPrice
        {
            get { return m_dCustomerPrice; }
            set { m_dCustomerPrice = value; }
        }
        public double MarkupPct
        {
            get { return m_dMarkupPct; }
            set { m_dMarkupPct = value; }
        }
        public double MarkupAmt
        {
            get { return m_dMarkupAmt; }
            set { m_dMarkupAmt = value; }
        }
        public double DealerMarkupPct
        {
            get { return m_dDealerMarkupPct; }
            set { m_dDealerMarkupPct = value; }
        }
        public double DealerMarkupAmt
        {
            get { return m_dDealerMarkupAmt; }
            set { m_dDealerMarkupAmt = value; }
        }
        /// <summary>
        /// Tax1 through Tax4 are plain stored amounts. The XML writer rounds each to four decimal
        /// places and leaves it out when zero, while the binary writer stores the full double.
        /// </summary>
        public double Tax1
        {
            get { return m_dTax1; }
            set { m_dTax1 = value; }
        }
        public double Tax2
        {
            get { return m_dTax2; }
            set { m_dTax2 = value; }
        }
        public double Tax3
        {
            get { return m_dTax3; }
            set { m_dTax3 = value; }
        }
        public double Tax4
        {
            get { return m_dTax4; }
            set { m_dTax4 = value; }
        }
        /// <summary>
        /// The overridden amounts are stored independently of the OverrideDealerPrice and
        /// OverrideCustomerPrice flags; nothing in this class links a flag to its amount.
        /// </summary>
        public double OverriddenDealerPrice
        {
            get { return m_dOverriddenDealerPrice; }
            set { m_dOverriddenDealerPrice = value; }
        }
        public double OverriddenCustomerPrice
        {
            get { return m_dOverriddenCustomerPrice; }
            set { m_dOverriddenCustomerPrice = value; }
        }
        public double DealerExtendedPrice
        {
            get { return m_dDealerExtendedPrice; }
            set { m_dDealerExtendedPrice = value; }
        }
		/// <summary>
		/// Neither quote-discount value is set by the constructor, copied by CopyTo or SetCharge,
		/// or written by either serializer. Each starts at 0 on a new or cloned charge and is not
		/// restored by loading.
		/// </summary>
		public decimal DealerExtendedPriceQuoteDiscount { get; set; }
        public double CustomerExtendedPrice
        {
            get { return m_dCustomerExtendedPrice; }
            set { m_dCustomerExtendedPrice = value; }
        }
		public decimal CustomerExtendedPriceQuoteDiscount { get; set; }
        /// <summary>
        /// Quantity is a float, while the installation charge quantities are decimal. The XML
        /// writer does not round it and leaves it out when it equals exactly 1.
        /// </summary>
        public float Quantity
        {
            get { return m_fQuantity; }
            set { m_fQuantity = value; }
        }
        public bool CustomerIsTaxable
        {
            get { return m_bCustomerIsTaxable; }
            set { m_bCustomerIsTaxable = value; }
        }
        public bool DealerIsTaxable
        {
            get { return m_bDealerIsTaxable; }
            set { m_bDealerIsTaxable = value; }
        }
        public UserContexts UserContext
        {
            get { return m_iUserContext; }
            set { m_iUserContext = value; }
        }
        /// <summary>
        /// Reading prefers OriginalChargeName, while writing only updates m_sChargeName. With
        /// m_sChargeName "Install" and OriginalChargeName "Setup", the getter returns "Setup".
        /// Because CopyTo and both serializers read this getter and then write the setter, the
        /// target's stored name and its OriginalChargeName both end up as "Setup".
        /// </summary>
        public string ChargeName
        {
            get
            {
                if (string.IsNullOrEmpty(OriginalChargeName))
                    return m_sChargeName;
                else
                    return OriginalChargeName;
            }
            set { m_sChargeName = value; }
        }
        /// <summary>
        /// Same rule as ChargeName: a non-empty OriginalCategoryName wins on read, and the setter
        /// only changes m_sCategoryName.
        /// </summary>
        public string CategoryName
        {
            get
            {
                if (string.IsNullOrEmpty(OriginalCategoryName))
                    return m_sCategoryName;
                else
                    return OriginalCategoryName;
            }
            set { m_sCategoryName = value; }
        }
        /// <summary>
        /// Null until set. A null or empty value makes the ChargeName getter fall back to
        /// m_sChargeName.
        /// </summary>
        public string OriginalChargeName
        {
            get;
            set;
        }
        public string OriginalCategoryName
        {
            get;
            set;
        }
        /// <summary>
        /// The constructor default is ChargePriceType.flat. Both serialized forms store it as its
        /// integer value.
        /// </summary>
        public ChargePriceType PriceType
        {
            get { return m_oPriceType; }
            set { m_oPriceType = value; }
        }
        public bool IsOverrideCharge
        {
            get { return m_bIsOverrideCharge; }
            set { m_bIsOverrideCharge = value; }
        }
        /// <summary>
        /// Both dates start at DateTime.Now, in local time, at construction. The XML form writes
        /// them with DateTime.ToString under the given provider, whose general pattern drops
        /// fractional seconds, so a date reloaded from XML can differ from the original by less
        /// than a second. The binary form passes the DateTime value itself.
        /// </summary>
        public DateTime CreateDate
        {
            get { return m_dtCreateDate; }
            set { m_dtCreateDate = value; }
        }
        public DateTime LastEditDate
        {
            get { return m_dtLastEditDate; }
            set { m_dtLastEditDate = value; }
        }
        /// <summary>
        /// The constructor does not assign either tax selection, so both start at the enum's zero
        /// value until they are copied, loaded or taken from an InstallationCharge.
        /// </summary>
        public InstallationTaxSelections DealerTaxSelection
        {
            get { return m_oDealerTaxSelection; }
            set { m_oDealerTaxSelection = value; }
        }
        public InstallationTaxSelections CustomerTaxSelection
        {
            get { return m_oCustomerTaxSelection; }
            set { m_oCustomerTaxSelection = value; }
        }
        /// <summary>
        /// UpdateInstallationChargeValues sets these two flags from the template's
        /// CustomerApplyMarkupsDiscounts and DealerApplyMarkupsDiscounts.
        /// </summary>
        public bool ApplyMarkups
        {
            get { return m_bApplyMarkups; }
            set { m_bApplyMarkups = value; }
        }
        public bool ApplyDealerMarkups
        {
            get { return m_bApplyDealerMarkups; }
            set { m_bApplyDealerMarkups = value; }
        }
        /// <summary>
        /// Unlike the unit prices, both totals are always written to XML, even when zero, rounded
        /// to four decimals.
        /// </summary>
        public double TotalDealerPrice
        {
            get { return m_dTotalDealerPrice; }
            set { m_dTotalDealerPrice = value; }
        }
        public double TotalCustomerPrice
        {
            get { return m_dTotalCustomerPrice; }
            set { m_dTotalCustomerPrice = value; }
        }
        /// <summary>
        /// The constructor sets this to an empty string. The XML writer leaves it out when it is
        /// null or empty; the binary writer always writes it.
        /// </summary>
        public string Description { get; set; }
        /// <summary>
        /// Defaults to true. Apart from ChargeUsesImperialUnits, this is the only boolean the
        /// constructor turns on.
        /// </summary>
        public bool Invoiceable
        {
            get { return m_bInvoiceable; }
            set { m_bInvoiceable = value; }
        }
        public bool NeedsIntegration
        {
            get { return m_bNeedsIntegration; }
            set { m_bNeedsIntegration = value; }
        }
        /// <summary>
        /// Deleted is only a flag. A deleted charge is still copied and serialized, and nothing in
        /// this class acts on it.
        /// </summary>
        public bool Deleted
        {
            get { return m_bDeleted; }
            set { m_bDeleted = value; }
        }
        public bool Dirty
        {
            get => m_bDirty;
            set => m_bDirty = value;
        }
        /// <summary>
        /// The constructor creates both range lists. CopyTo and all four serialization paths
        /// dereference them without null checks, so assigning null makes those calls throw
        /// NullReferenceException.
        /// </summary>
        public InstallationRangeList MaterialRanges { get; set; }
        public InstallationRangeList LaborRanges { get; set; }
        /// <summary>
        /// The Customer and Dealer groups below mirror each other field for field. CopyTo,
        /// SetCharge, UpdateInstallationChargeValues and both serializers carry them as a set, so a
        /// field added to one group needs the matching change in each of those places.
        /// </summary>
        public InstallationChargeTypes CustomerChargeType { get; set; }
        public InstallationMaterialTypes CustomerMaterialType { get; set; }
        public decimal CustomerMaterialPrice { get; set; }
        public decimal CustomerMaterialPercent { get; set; }
        public bool CustomerMaterialUsesChargeQty { get; set; }
        public InstallationLaborTypes CustomerLaborType { get; set; }
        public decimal CustomerLaborPrice { get; set; }
        public decimal CustomerLaborPercent { get; set; }
        public bool CustomerLaborUsesChargeQty { get; set; }
        public InstallationQuantityTypes CustomerQuantityType { get; set; }
        public decimal CustomerChargeQuantity { get; set; }
        public InstallationChargeTypes DealerChargeType { get; set; }
        public InstallationMaterialTypes DealerMaterialType { get; set; }
        public decimal DealerMaterialPrice { get; set; }
        public decimal DealerMaterialPercent { get; set; }
        public bool DealerMaterialUsesChargeQty { get; set; }
        public InstallationLaborTypes DealerLaborType { get; set; }
        public decimal DealerLaborPrice { get; set; }
        public decimal DealerLaborPercent { get; set; }
        public bool DealerLaborUsesChargeQty { get; set; }
        public InstallationQuantityTypes DealerQuantityType { get; set; }
        public decimal DealerChargeQuantity { get; set; }
        /// <summary>
        /// Defaults to true. It is copied, serialized and loaded together with the installation
        /// fields.
        /// </summary>
        public bool ChargeUsesImperialUnits { get; set; }
        /// <summary>
        /// Apart from OverrideDealerPrice and OverrideCustomerPrice, the properties from here to
        /// the end of the region are not copied by CopyTo or SetCharge and are not written by
        /// either serializer. Of these, the constructor gives a value only to
        /// TwoStepCompanyDiscounts, so on a clone the rest hold their type defaults, including null
        /// for the lists.
        /// </summary>
        public double OriginalDealerPrice { get; set; }
        public bool ApplyDiscToOverriddenDealerPrice { get; set; }
        public double FreightCharge { get; set; }
        public float FreightPct { get; set; }
        public double LaborBucketAmt { get; set; }
        public float LaborBucketPct { get; set; }
        public bool LaborTaxable { get; set; }
        public bool FreightTaxable { get; set; }
        public float TwoStepMarkupPct { get; set; }
        public float TwoStepMarkupAmt { get; set; }
        public double TwoStepPrice { get; set; }
        public bool Tax3Frozen { get; set; }
        public bool Tax4Frozen { get; set; }
        /// <summary>
        /// Unlike the auto-properties around it, OverrideDealerPrice and OverrideCustomerPrice are
        /// backed by fields and are carried by CopyTo, SetCharge and both serializers.
        /// </summary>
        public bool OverrideDealerPrice
        {
            get { return m_bOverrideDealerPrice; }
            set { m_bOverrideDealerPrice = value; }
        }
        public bool OverrideDealerDiscount { get; set; }
        public double DealerFreight { get; set; }
        public double DealerHandling { get; set; }
        public double DealerMisc { get; set; }
        public bool OverrideCustomerPrice
        {
            get { return m_bOverrideCustomerPrice; }
            set { m_bOverrideCustomerPrice = value; }
        }
        public clsNameValueVisibleList Discounts { get; set; }
        public double ManufacturerExtendedPrice { get; set; }
        public double ManufacturerExtendedCost { get; set; }
        public double TwoStepExtendedPrice { get; set; }
        public double ManufacturerPrice { get; set; }
        public double ManufacturerCost { get; set; }
        public ConfiguratorTypes ConfiguratorType { get; set; }
        public string ProductCode { get; set; }
        public bool SpecialOrderUnit { get; set; }
        public clsNameValueVisibleList PricingModifiersCustomer { get; set; }
        public double CustomerListPrice { get; set; }
        public double CustomerListPriceService { get; set; }
        public float PriceAdjustmentFactor { get; set; }
        public TaxCalculationTypes DealerFreightTaxable { get; set; }
        public TaxCalculationTypes DealerHandlingTaxable { get; set; }
        public TaxCalculationTypes DealerMiscTaxable { get; set; }
        public decimal TotalSurtaxAmt { get; set; }
        public bool ManufacturerPricingLocked { get; set; }
        public bool CustomerTaxableLocked { get; set; }
        public bool DealerTaxableLocked { get; set; }
        public bool IndependentCustomerPrice { get; set; }
        public int Tax1ClientsTaxCodeID { get; set; }
        public int Tax2ClientsTaxCodeID { get; set; }
        public int Tax3ClientsTaxCodeID { get; set; }
        public int Tax4ClientsTaxCodeID { get; set; }
        public clsNameValueVisibleList TwoStepCompanyDiscounts { get; set; }
        public double OriginalCustomerPrice { get; set; }
        public AppliedCustomerPromotionList AppliedCustomerPromotions { get; set; }
        #endregion

        #region Lifetime
        /// <summary>
        /// Default constructor
        /// </summary>
        public Charge()
        {
            // Init the member variables
            ChargeID = 0;
            // Most assignments below only restate zero or false. The ones that matter for
            // round-tripping are Quantity and the two charge quantities set to 1, because the XML
            // writer leaves those values out when they equal 1 and relies on a new instance to
            // supply them.
            Discountable = false;
            ListPrice = 0;
            DealerPrice = 0;
            CustomerPrice = 0;
            MarkupPct = 0;
            MarkupAmt = 0;
            DealerMarkupPct = 0;
            DealerMarkupAmt = 0;
            Tax1 = 0;
            Tax2 = 0;
            Tax3 = 0;
            Tax4 = 0;
            OverrideDealerPrice = false;
            OverrideCustomerPrice = false;
            OverriddenDealerPrice = 0;
            OverriddenCustomerPrice = 0;
            DealerExtendedPrice = 0;
            CustomerExtendedPrice = 0;
            Quantity = 1f;
            CustomerIsTaxable = false;
            DealerIsTaxable = false;
            UserContext = UserContexts.DCP;
            PriceType = ChargePriceType.flat;
            IsOverrideCharge = false;
            // Both dates use local time at construction. LoadSerialization and SetCharge overwrite
            // them, and CopyTo gives a clone the source's dates instead of its own.
            m_dtCreateDate = DateTime.Now;
            m_dtLastEditDate = DateTime.Now;
            ApplyMarkups = false;
            ApplyDealerMarkups = false;
            TotalDealerPrice = 0;
            TotalCustomerPrice = 0;
            Description = string.Empty;
            Invoiceable = true;
            NeedsIntegration = false;
            Deleted = false;
            Dirty = false;
            // Among the list properties that are not persisted, only this one is created here.
            // Discounts, PricingModifiersCustomer and AppliedCustomerPromotions stay null until a
            // caller sets them.
            TwoStepCompanyDiscounts = new clsNameValueVisibleList();

            // Customer fields
            CustomerChargeType = InstallationChargeTypes.Labor;
            // Both loaders fill these same list instances in place instead of replacing them, so
            // these objects are the ones that receive loaded ranges.
            MaterialRanges = new InstallationRangeList();
            LaborRanges = new InstallationRangeList();
            CustomerMaterialType = InstallationMaterialTypes.FixedPrice;
            CustomerMaterialPrice = 0;
            CustomerMaterialPercent = 0;
            CustomerMaterialUsesChargeQty = false;
            CustomerLaborType = InstallationLaborTypes.FixedPrice;
            CustomerLaborPrice = 0;
            CustomerLaborPercent = 0;
            CustomerLaborUsesChargeQty = false;
            CustomerQuantityType = InstallationQuantityTypes.Static;
            // Starts at 1 to match the value the XML writer leaves out.
            CustomerChargeQuantity = 1;

            // Dealer fields
            DealerMaterialType = InstallationMaterialTypes.FixedPrice;
            // DealerChargeType has no assignment here, unlike CustomerChargeType, so it starts at
            // the enum's zero value.
            DealerMaterialPrice = 0;
            DealerMaterialPercent = 0;
            DealerMaterialUsesChargeQty = false;
            DealerLaborType = InstallationLaborTypes.FixedPrice;
            DealerLaborPrice = 0;
            DealerLaborPercent = 0;
            DealerLaborUsesChargeQty = false;
            DealerQuantityType = InstallationQuantityTypes.Static;
            DealerChargeQuantity = 1;
            ChargeUsesImperialUnits = true;
        }

        /// <summary>
        /// Copies every field CopyTo handles, ChargeID included, into a freshly constructed charge.
        /// The copy is marked Dirty, and its range lists are separate clones, so editing them
        /// leaves this charge's lists as they were.
        /// </summary>
        public Charge Clone()
        {
            return CopyTo(new Charge(), false);
        }

        /// <summary>
        /// With ResetID true, the copy keeps the constructor's ChargeID of 0. With false, it
        /// behaves exactly like Clone().
        /// </summary>
        public Charge Clone(bool ResetID)
        {
            return CopyTo(new Charge(), ResetID);
        }
        #endregion

        #region IPriceFields properties and methods
        //These methods aren't supported in quotations
        public bool GetRetentionPercentage(out float fRetentionPct)
        {
            // Retention is not tracked: the getter always reports 0 with a false result.
            fRetentionPct = 0;
            return false;
        }

        /// <summary>
        /// Discards its argument, so a later GetRetentionPercentage still returns false with 0.
        /// </summary>
        public void SetRetentionPercentage(float fRetentionPct)
        {
        }
        #endregion
        
        /// <summary>
        /// Copies onto TargetCharge field by field and returns that same object, so Clone can pass
        /// a new instance and return the result directly. Properties not assigned here keep
        /// whatever the target already holds, which for Clone are the constructor defaults. The
        /// method is protected and virtual, so an override can extend the copy.
        /// </summary>
        protected virtual Charge CopyTo(Charge TargetCharge, bool ResetID)
        {
            // When ResetID is true, ChargeID is skipped and the target keeps its own ID.
            if (!ResetID)
                TargetCharge.ChargeID = this.ChargeID;
            TargetCharge.Discountable = this.Discountable;
            TargetCharge.ListPrice = this.ListPrice;
            TargetCharge.DealerPrice = this.DealerPrice;
            TargetCharge.CustomerPrice = this.CustomerPrice;
            TargetCharge.MarkupPct = this.MarkupPct;
            TargetCharge.MarkupAmt = this.MarkupAmt;
            TargetCharge.DealerMarkupPct = this.DealerMarkupPct;
            TargetCharge.DealerMarkupAmt = this.DealerMarkupAmt;
            TargetCharge.Tax1 = this.Tax1;
            TargetCharge.Tax2 = this.Tax2;
            TargetCharge.Tax3 = this.Tax3;
            TargetCharge.Tax4 = this.Tax4;
            // The override flags and the overridden amounts are copied separately, so a clone
            // keeps both the flag and the amount exactly as they were.
            TargetCharge.OverrideDealerPrice = this.OverrideDealerPrice;
            TargetCharge.OverrideCustomerPrice = this.OverrideCustomerPrice;
            TargetCharge.OverriddenDealerPrice = this.OverriddenDealerPrice;
            TargetCharge.m_dOverriddenCustomerPrice = this.m_dOverriddenCustomerPrice;
            TargetCharge.DealerExtendedPrice = this.DealerExtendedPrice;
            TargetCharge.CustomerExtendedPrice = this.CustomerExtendedPrice;
            TargetCharge.Quantity = this.Quantity;
            TargetCharge.CustomerIsTaxable = this.CustomerIsTaxable;
            TargetCharge.DealerIsTaxable = this.DealerIsTaxable;
            TargetCharge.UserContext = this.UserContext;
            // The names are read through the getters and written through the setters, so the
            // target's stored names receive the effective names, the Original ones when those are
            // non-empty.
            TargetCharge.ChargeName = this.ChargeName;
            TargetCharge.CategoryName = this.CategoryName;
            TargetCharge.PriceType = this.PriceType;
            TargetCharge.IsOverrideCharge = this.IsOverrideCharge;
            TargetCharge.CreateDate = this.CreateDate;
            TargetCharge.LastEditDate = this.LastEditDate;
            TargetCharge.DealerTaxSelection = this.DealerTaxSelection;
            TargetCharge.CustomerTaxSelection = this.CustomerTaxSelection;
            TargetCharge.ApplyMarkups = this.ApplyMarkups;
            TargetCharge.ApplyDealerMarkups = this.ApplyDealerMarkups;
            TargetCharge.TotalDealerPrice = this.TotalDealerPrice;
            TargetCharge.TotalCustomerPrice = this.TotalCustomerPrice;
            TargetCharge.Description = this.Description;
            TargetCharge.Invoiceable = this.Invoiceable;
            TargetCharge.NeedsIntegration = this.NeedsIntegration;
            TargetCharge.Deleted = this.Deleted;
            // The copy is always marked Dirty, whatever the source's flag, so it reads as changed
            // until a caller or SetCharge clears the flag.
            TargetCharge.Dirty = true;
            // The ranges are cloned rather than shared, so the source and the copy can be edited
            // independently. A null range list on this charge makes the copy throw here.
            TargetCharge.MaterialRanges = this.MaterialRanges.Clone();
            TargetCharge.LaborRanges = this.LaborRanges.Clone();
            TargetCharge.CustomerChargeType = this.CustomerChargeType;
            TargetCharge.CustomerMaterialType = this.CustomerMaterialType;
            TargetCharge.CustomerMaterialPrice = this.CustomerMaterialPrice;
            TargetCharge.CustomerMaterialPercent = this.CustomerMaterialPercent;
            TargetCharge.CustomerMaterialUsesChargeQty = this.CustomerMaterialUsesChargeQty;
            TargetCharge.CustomerLaborType = this.CustomerLaborType;
            TargetCharge.CustomerLaborPrice = this.CustomerLaborPrice;
            TargetCharge.CustomerLaborPercent = this.CustomerLaborPercent;
            TargetCharge.CustomerLaborUsesChargeQty = this.CustomerLaborUsesChargeQty;
            TargetCharge.CustomerQuantityType = this.CustomerQuantityType;
            TargetCharge.CustomerChargeQuantity = this.CustomerChargeQuantity;
            TargetCharge.DealerChargeType = this.DealerChargeType;
            TargetCharge.DealerMaterialType = this.DealerMaterialType;
            TargetCharge.DealerMaterialPrice = this.DealerMaterialPrice;
            TargetCharge.DealerMaterialPercent = this.DealerMaterialPercent;
            TargetCharge.DealerMaterialUsesChargeQty = this.DealerMaterialUsesChargeQty;
            TargetCharge.DealerLaborType = this.DealerLaborType;
            TargetCharge.DealerLaborPrice = this.DealerLaborPrice;
            TargetCharge.DealerLaborPercent = this.DealerLaborPercent;
            TargetCharge.DealerLaborUsesChargeQty = this.DealerLaborUsesChargeQty;
            TargetCharge.DealerQuantityType = this.DealerQuantityType;
            TargetCharge.DealerChargeQuantity = this.DealerChargeQuantity;
            TargetCharge.ChargeUsesImperialUnits = this.ChargeUsesImperialUnits;
            // The Original names come after ChargeName and CategoryName. Because those were read
            // through the getters, the target's stored names and Original names already agree
            // whenever the originals are non-empty.
            TargetCharge.OriginalCategoryName = this.OriginalCategoryName;
            TargetCharge.OriginalChargeName = this.OriginalChargeName;

            return TargetCharge;
        }

        /// <summary>
        /// Replace what can be replaced in this charge
        /// </summary>
        /// <param name="MasterCharge"></param>
        public void SetCharge(Charge MasterCharge)
        {
            // Takes the master's ID, pricing, flags, dates, tax settings and installation fields.
            // It leaves ChargeName, CategoryName, Description and both Original names untouched,
            // so this charge keeps its own wording while adopting the master's values.
            this.ChargeID = MasterCharge.ChargeID;
            this.UserContext = MasterCharge.UserContext;
            this.PriceType = MasterCharge.PriceType;
            this.IsOverrideCharge = MasterCharge.IsOverrideCharge;
            this.Discountable = MasterCharge.Discountable;
            this.ListPrice = MasterCharge.ListPrice;
            this.DealerPrice = MasterCharge.DealerPrice;
            this.CustomerPrice = MasterCharge.CustomerPrice;
            this.MarkupPct = MasterCharge.MarkupPct;
            this.MarkupAmt = MasterCharge.MarkupAmt;
            this.DealerMarkupPct = MasterCharge.DealerMarkupPct;
            this.DealerMarkupAmt = MasterCharge.DealerMarkupAmt;
            this.Tax1 = MasterCharge.Tax1;
            this.Tax2 = MasterCharge.Tax2;
            this.Tax3 = MasterCharge.Tax3;
            this.Tax4 = MasterCharge.Tax4;
            this.OverrideDealerPrice = MasterCharge.OverrideDealerPrice;
            this.OverrideCustomerPrice = MasterCharge.OverrideCustomerPrice;
            this.OverriddenDealerPrice = MasterCharge.OverriddenDealerPrice;
            this.OverriddenCustomerPrice = MasterCharge.OverriddenCustomerPrice;
            this.DealerExtendedPrice = MasterCharge.DealerExtendedPrice;
            this.CustomerExtendedPrice = MasterCharge.CustomerExtendedPrice;
            this.CustomerIsTaxable = MasterCharge.CustomerIsTaxable;
            this.DealerIsTaxable = MasterCharge.DealerIsTaxable;
            this.Quantity = MasterCharge.Quantity;
            // The dates are taken from the master, not refreshed to the current time.
            this.LastEditDate = MasterCharge.LastEditDate;
            this.CreateDate = MasterCharge.CreateDate;
            this.DealerTaxSelection = MasterCharge.DealerTaxSelection;
            this.CustomerTaxSelection = MasterCharge.CustomerTaxSelection;
            this.ApplyMarkups = MasterCharge.ApplyMarkups;
            this.ApplyDealerMarkups = MasterCharge.ApplyDealerMarkups;
            this.TotalDealerPrice = MasterCharge.TotalDealerPrice;
            this.TotalCustomerPrice = MasterCharge.TotalCustomerPrice;
            this.Invoiceable = MasterCharge.Invoiceable;
            this.NeedsIntegration = MasterCharge.NeedsIntegration;
            this.Deleted = MasterCharge.Deleted;
            // Unlike CopyTo, this clears Dirty, so the refreshed charge reads as unchanged.
            this.Dirty = false;
            // The master's range lists are cloned. A null list on the master throws
            // NullReferenceException here, after the earlier fields have already been overwritten,
            // which leaves this charge partly updated.
            this.MaterialRanges = MasterCharge.MaterialRanges.Clone();
            this.LaborRanges = MasterCharge.LaborRanges.Clone();
            this.CustomerChargeType = MasterCharge.CustomerChargeType;
            this.CustomerMaterialType = MasterCharge.CustomerMaterialType;
            this.CustomerMaterialPrice = MasterCharge.CustomerMaterialPrice;
            this.CustomerMaterialPercent = MasterCharge.CustomerMaterialPercent;
            this.CustomerMaterialUsesChargeQty = MasterCharge.CustomerMaterialUsesChargeQty;
            this.CustomerLaborType = MasterCharge.CustomerLaborType;
            this.CustomerLaborPrice = MasterCharge.CustomerLaborPrice;
            this.CustomerLaborPercent = MasterCharge.CustomerLaborPercent;
            this.CustomerLaborUsesChargeQty = MasterCharge.CustomerLaborUsesChargeQty;
            this.CustomerQuantityType = MasterCharge.CustomerQuantityType;
            this.CustomerChargeQuantity = MasterCharge.CustomerChargeQuantity;
            this.DealerChargeType = MasterCharge.DealerChargeType;
            this.DealerMaterialType = MasterCharge.DealerMaterialType;
            this.DealerMaterialPrice = MasterCharge.DealerMaterialPrice;
            this.DealerMaterialPercent = MasterCharge.DealerMaterialPercent;
            this.DealerMaterialUsesChargeQty = MasterCharge.DealerMaterialUsesChargeQty;
            this.DealerLaborType = MasterCharge.DealerLaborType;
            this.DealerLaborPrice = MasterCharge.DealerLaborPrice;
            this.DealerLaborPercent = MasterCharge.DealerLaborPercent;
            this.DealerLaborUsesChargeQty = MasterCharge.DealerLaborUsesChargeQty;
            this.DealerQuantityType = MasterCharge.DealerQuantityType;
            this.DealerChargeQuantity = MasterCharge.DealerChargeQuantity;
            this.ChargeUsesImperialUnits = MasterCharge.ChargeUsesImperialUnits;
        }

        /// <summary>
        /// Refreshes the installation settings from an InstallationCharge template: name, ID, both
        /// range lists, both material, labor and quantity groups, the markup flags, the tax
        /// selections and Invoiceable. Prices, taxes, Quantity, the override flags, CategoryName,
        /// the dates and Dirty stay as they are.
        /// </summary>
        public void UpdateInstallationChargeValues(InstallationCharge installCharge)
        {
            // This goes through the setter, so while OriginalChargeName is non-empty the getter
            // keeps returning the original name instead of the template's.
            ChargeName = installCharge.ChargeName;
            ChargeID = installCharge.ChargeID;
            // The template's ranges are cloned, so later edits to the template do not reach this
            // charge.
            MaterialRanges = installCharge.MaterialRanges.Clone();
            LaborRanges = installCharge.LaborRanges.Clone();
            CustomerChargeType = installCharge.CustomerChargeType;
            CustomerMaterialType = installCharge.CustomerMaterialType;
            CustomerMaterialPrice = installCharge.CustomerMaterialPercent;
            CustomerMaterialPrice = installCharge.CustomerMaterialPrice;
            CustomerMaterialPercent = installCharge.CustomerMaterialPercent;
            CustomerMaterialUsesChargeQty = installCharge.CustomerMaterialUsesChargeQty;
            CustomerLaborType = installCharge.CustomerLaborType;
            CustomerLaborPrice = installCharge.CustomerLaborPrice;
            CustomerLaborPercent = installCharge.CustomerLaborPercent;
            CustomerLaborUsesChargeQty = installCharge.CustomerLaborUsesChargeQty;
            CustomerQuantityType = installCharge.CustomerQuantityType;
            CustomerChargeQuantity = installCharge.CustomerChargeQuantity;
            // The template's CustomerApplyMarkupsDiscounts drives ApplyMarkups. The dealer side
            // follows the same pattern further down.
            ApplyMarkups = installCharge.CustomerApplyMarkupsDiscounts;
            CustomerTaxSelection = installCharge.CustomerTaxSelection;
            DealerChargeType = installCharge.DealerChargeType;
            DealerMaterialType = installCharge.DealerMaterialType;
            DealerMaterialPrice = installCharge.DealerMaterialPercent;
            DealerMaterialPrice = installCharge.DealerMaterialPrice;
            DealerMaterialPercent = installCharge.DealerMaterialPercent;
            DealerMaterialUsesChargeQty = installCharge.DealerMaterialUsesChargeQty;
            DealerLaborType = installCharge.DealerLaborType;
            DealerLaborPrice = installCharge.DealerLaborPrice;
            DealerLaborPercent = installCharge.DealerLaborPercent;
            DealerLaborUsesChargeQty = installCharge.DealerLaborUsesChargeQty;
            DealerQuantityType = installCharge.DealerQuantityType;
            DealerChargeQuantity = installCharge.DealerChargeQuantity;
            ApplyDealerMarkups = installCharge.DealerApplyMarkupsDiscounts;
            DealerTaxSelection = installCharge.DealerTaxSelection;
            Invoiceable = installCharge.Invoiceable;
        }

        #region XML serialization members
        /// <summary>
        /// Uses InvariantCulture, the culture LoadSerialization parses with, so numbers and dates
        /// from this overload parse back correctly.
        /// </summary>
        public virtual string GetSerialization()
        {
            return GetSerialization(System.Globalization.CultureInfo.InvariantCulture);
        }

        /// <summary>
        /// Builds one Charge element in a StringBuilder, using writer settings from
        /// XmlSettingHelper. oFormat shapes the doubles, decimals, float and dates, but
        /// LoadSerialization always parses with InvariantCulture. A value written as "12,5" under a
        /// culture with a decimal comma is read back by Double.Parse as 125, because the invariant
        /// culture treats the comma as a group separator.
        /// </summary>
        public virtual string GetSerialization(IFormatProvider oFormat)
        {
            StringBuilder builder = new StringBuilder();
            XmlWriter writer = System.Xml.XmlWriter.Create(builder, XmlSettingHelper.GetSettings());

            writer.WriteStartElement("Charge");
            GetBaseSerialization(writer, oFormat);
            writer.WriteEndElement();
            // Flush and Close run before builder.ToString, because the writer buffers its output;
            // reading the builder earlier can return an incomplete document.
            writer.Flush();
            writer.Close();

            return builder.ToString();
        }

        /// <summary>
        /// Writes the charge's child elements, in a fixed order, into an element the caller has
        /// already opened. It is protected so that derived code can reuse it. Many values are left
        /// out when they equal the constructor default, and those come back only when the document
        /// is loaded into a new Charge.
        /// </summary>
        protected void GetBaseSerialization(XmlWriter oWriter, IFormatProvider oformat)
        {
            // ChargeID, the booleans and the enum integers use the parameterless ToString rather
            // than oformat.
            oWriter.WriteStartElement("ChargeID");
            oWriter.WriteString(ChargeID.ToString());
            oWriter.WriteEndElement();

            oWriter.WriteStartElement("Discountable");
            oWriter.WriteString(Discountable.ToString());
            oWriter.WriteEndElement();

            // Each price below is rounded to four decimals and is left out entirely when it is
            // exactly zero. For example, 12.345678 is written as "12.3457", and 0.00001 is written
            // as "0", because the zero test happens before rounding.
            if (ListPrice != 0)
            {
                oWriter.WriteStartElement("ListPrice");
                oWriter.WriteString(Math.Round(ListPrice, 4).ToString(oformat));
                oWriter.WriteEndElement();
            }
            if (DealerPrice != 0)
            {
                oWriter.WriteStartElement("DealerPrice");
                oWriter.WriteString(Math.Round(DealerPrice, 4).ToString(oformat));
                oWriter.WriteEndElement();
            }
            if (CustomerPrice != 0)
            {
                oWriter.WriteStartElement("CustomerPrice");
                oWriter.WriteString(Math.Round(CustomerPrice, 4).ToString(oformat));
                oWriter.WriteEndElement();
            }
            if (MarkupPct != 0)
            {
                oWriter.WriteStartElement("MarkupPct");
                oWriter.WriteString(Math.Round(MarkupPct, 4).ToString(oformat));
                oWriter.WriteEndElement();
            }
            if (MarkupAmt != 0)
            {
                oWriter.WriteStartElement("MarkupAmt");
                oWriter.WriteString(Math.Round(MarkupAmt, 4).ToString(oformat));
                oWriter.WriteEndElement();
            }
            if (DealerMarkupPct != 0)
            {
                oWriter.WriteStartElement("DealerMarkupPct");
                oWriter.WriteString(Math.Round(DealerMarkupPct, 4).ToString(oformat));
                oWriter.WriteEndElement();
            }
            if (DealerMarkupAmt != 0)
            {
                oWriter.WriteStartElement("DealerMarkupAmt");
                oWriter.WriteString(Math.Round(DealerMarkupAmt, 4).ToString(oformat));
                oWriter.WriteEndElement();
            }
            if (Tax1 != 0)
            {
                oWriter.WriteStartElement("Tax1");
                oWriter.WriteString(Math.Round(Tax1, 4).ToString(oformat));
                oWriter.WriteEndElement();
            }
            if (Tax2 != 0)
            {
                oWriter.WriteStartElement("Tax2");
                oWriter.WriteString(Math.Round(Tax2, 4).ToString(oformat));
                oWriter.WriteEndElement();
            }
            if (Tax3 != 0)
            {
                oWriter.WriteStartElement("Tax3");
                oWriter.WriteString(Math.Round(Tax3, 4).ToString(oformat));
                oWriter.WriteEndElement();
            }
            if (Tax4 != 0)
            {
                oWriter.WriteStartElement("Tax4");
                oWriter.WriteString(Math.Round(Tax4, 4).ToString(oformat));
                oWriter.WriteEndElement();
            }

            // Boolean flags use bool.ToString, which gives "True" or "False". The loader reads
            // them back case-insensitively, with Boolean.TryParse or Convert.ToBoolean.
            oWriter.WriteStartElement("OverrideDealerPrice");
            oWriter.WriteString(OverrideDealerPrice.ToString());
            oWriter.WriteEndElement();

            oWriter.WriteStartElement("OverrideCustomerPrice");
            oWriter.WriteString(OverrideCustomerPrice.ToString());
            oWriter.WriteEndElement();


            if (OverriddenDealerPrice != 0)
            {
                oWriter.WriteStartElement("OverriddenDealerPrice");
                oWriter.WriteString(Math.Round(OverriddenDealerPrice, 4).ToString(oformat));
                oWriter.WriteEndElement();
            }
            if (OverriddenCustomerPrice != 0)
            {
                oWriter.WriteStartElement("OverriddenCustomerPrice");
                oWriter.WriteString(Math.Round(OverriddenCustomerPrice, 4).ToString(oformat));
                oWriter.WriteEndElement();
            }
            if (DealerExtendedPrice != 0)
            {
                oWriter.WriteStartElement("DealerExtendedPrice");
                oWriter.WriteString(Math.Round(DealerExtendedPrice, 4).ToString(oformat));
                oWriter.WriteEndElement();
            }
            if (CustomerExtendedPrice != 0)
            {
                oWriter.WriteStartElement("CustomerExtendedPrice");
                oWriter.WriteString(Math.Round(CustomerExtendedPrice, 4).ToString(oformat));
                oWriter.WriteEndElement();
            }
            // Quantity is left out when it is exactly 1, the constructor's value. It is written
            // unrounded, so 2.5f becomes "2.5".
            if (Quantity != 1)
            {
                oWriter.WriteStartElement("Quantity");
                oWriter.WriteString(Quantity.ToString(oformat));
                oWriter.WriteEndElement();
            }
            oWriter.WriteStartElement("CustomerIsTaxable");
            oWriter.WriteString(CustomerIsTaxable.ToString());
            oWriter.WriteEndElement();

            oWriter.WriteStartElement("DealerIsTaxable");
            oWriter.WriteString(DealerIsTaxable.ToString());
            oWriter.WriteEndElement();

            // UserContext and the other enums are written as integers, so renumbering an enum
            // member changes what stored data loads as.
            oWriter.WriteStartElement("UserContext");
            oWriter.WriteString(((int)UserContext).ToString());
            oWriter.WriteEndElement();

            // ChargeName is read through the getter, so the effective name is what gets written.
            // An empty effective name leaves the element out. A null name is not equal to
            // String.Empty, so it still produces an element, one with no text.
            if (ChargeName != String.Empty)
            {
                oWriter.WriteStartElement("ChargeName");
                oWriter.WriteString(ChargeName);
                oWriter.WriteEndElement();
            }
            if (CategoryName != String.Empty)
            {
                oWriter.WriteStartElement("CategoryName");
                oWriter.WriteString(CategoryName);
                oWriter.WriteEndElement();
            }
            oWriter.WriteStartElement("PriceType");
            oWriter.WriteString(((int)PriceType).ToString());
            oWriter.WriteEndElement();

            // IsOverrideCharge appears only when true. A missing element leaves the loading
            // instance's current value, which is false on a new Charge.
            if (IsOverrideCharge == true)
            {
                oWriter.WriteStartElement("IsOverrideCharge");
                oWriter.WriteString(IsOverrideCharge.ToString());
                oWriter.WriteEndElement();
            }

            // Dates equal to DateTime.MinValue are skipped. Under an invariant provider, the
            // general pattern writes month/day/year with whole seconds only.
            if (CreateDate != DateTime.MinValue)
            {
                oWriter.WriteStartElement("CreateDate");
                oWriter.WriteString(CreateDate.ToString(oformat));
                oWriter.WriteEndElement();
            }
            if (LastEditDate != DateTime.MinValue)
            {
                oWriter.WriteStartElement("LastEditDate");
                oWriter.WriteString(LastEditDate.ToString(oformat));
                oWriter.WriteEndElement();
            }
            oWriter.WriteStartElement("DealerTaxSelection");
            oWriter.WriteString(((int)DealerTaxSelection).ToString());
            oWriter.WriteEndElement();

            oWriter.WriteStartElement("CustomerTaxSelection");
            oWriter.WriteString(((int)CustomerTaxSelection).ToString());
            oWriter.WriteEndElement();

            oWriter.WriteStartElement("ApplyMarkups");
            oWriter.WriteString(ApplyMarkups.ToString());
            oWriter.WriteEndElement();

            oWriter.WriteStartElement("ApplyDealerMarkups");
            oWriter.WriteString(ApplyDealerMarkups.ToString());
            oWriter.WriteEndElement();

            // The totals are written even when zero, rounded to four decimals like the unit
            // prices.
            oWriter.WriteStartElement("TotalDealerPrice");
            oWriter.WriteString(Math.Round(TotalDealerPrice, 4).ToString(oformat));
            oWriter.WriteEndElement();

            oWriter.WriteStartElement("TotalCustomerPrice");
            oWriter.WriteString(Math.Round(TotalCustomerPrice, 4).ToString(oformat));
            oWriter.WriteEndElement();

            // Description is skipped when it is null or empty. A missing element leaves the
            // loading instance's value, which is an empty string on a new Charge.
            if (!string.IsNullOrEmpty(Description))
            {
                oWriter.WriteStartElement("Description");
                oWriter.WriteString(Description);
                oWriter.WriteEndElement();
            }
            oWriter.WriteStartElement("Invoiceable");
            oWriter.WriteString(Invoiceable.ToString());
            oWriter.WriteEndElement();

            oWriter.WriteStartElement("NeedsIntegration");
            oWriter.WriteString(NeedsIntegration.ToString());
            oWriter.WriteEndElement();

            oWriter.WriteStartElement("Deleted");
            oWriter.WriteString(Deleted.ToString());
            oWriter.WriteEndElement();

            // Dirty is persisted, so a charge loaded from XML comes back with whatever flag it had
            // when it was written.
            oWriter.WriteStartElement("Dirty");
            oWriter.WriteString(Dirty.ToString());
            oWriter.WriteEndElement();

            oWriter.WriteStartElement("CustomerChargeType");
            oWriter.WriteString(((int)CustomerChargeType).ToString());
            oWriter.WriteEndElement();

            oWriter.WriteStartElement("CustomerMaterialType");
            oWriter.WriteString(((int)CustomerMaterialType).ToString());
            oWriter.WriteEndElement();

            // The decimal installation amounts are written unrounded with oformat. Unlike the
            // double prices, they are written even when zero.
            oWriter.WriteStartElement("CustomerMaterialPrice");
            oWriter.WriteString(CustomerMaterialPrice.ToString(oformat));
            oWriter.WriteEndElement();

            oWriter.WriteStartElement("CustomerMaterialPercent");
            oWriter.WriteString(CustomerMaterialPercent.ToString(oformat));
            oWriter.WriteEndElement();

            oWriter.WriteStartElement("CustomerMaterialUsesChargeQty");
            oWriter.WriteString(CustomerMaterialUsesChargeQty.ToString());
            oWriter.WriteEndElement();

            oWriter.WriteStartElement("CustomerLaborType");
            oWriter.WriteString(((int)CustomerLaborType).ToString());
            oWriter.WriteEndElement();

            oWriter.WriteStartElement("CustomerLaborPrice");
            oWriter.WriteString(CustomerLaborPrice.ToString(oformat));
            oWriter.WriteEndElement();

            oWriter.WriteStartElement("CustomerLaborPercent");
            oWriter.WriteString(CustomerLaborPercent.ToString(oformat));
            oWriter.WriteEndElement();

            oWriter.WriteStartElement("CustomerLaborUsesChargeQty");
            oWriter.WriteString(CustomerLaborUsesChargeQty.ToString());
            oWriter.WriteEndElement();

            oWriter.WriteStartElement("CustomerQuantityType");
            oWriter.WriteString(((int)CustomerQuantityType).ToString());
            oWriter.WriteEndElement();

            // A charge quantity equal to 1 is skipped, matching the constructor default of 1.
            if (CustomerChargeQuantity != 1)
            {
                oWriter.WriteStartElement("CustomerChargeQuantity");
                oWriter.WriteString(CustomerChargeQuantity.ToString(oformat));
                oWriter.WriteEndElement();
            }

            oWriter.WriteStartElement("DealerChargeType");
            oWriter.WriteString(((int)DealerChargeType).ToString());
            oWriter.WriteEndElement();

            oWriter.WriteStartElement("DealerMaterialType");
            oWriter.WriteString(((int)DealerMaterialType).ToString());
            oWriter.WriteEndElement();

            oWriter.WriteStartElement("DealerMaterialPrice");
            oWriter.WriteString(DealerMaterialPrice.ToString(oformat));
            oWriter.WriteEndElement();

            oWriter.WriteStartElement("DealerMaterialPercent");
            oWriter.WriteString(DealerMaterialPercent.ToString(oformat));
            oWriter.WriteEndElement();

            oWriter.WriteStartElement("DealerMaterialUsesChargeQty");
            oWriter.WriteString(DealerMaterialUsesChargeQty.ToString());
            oWriter.WriteEndElement();

            oWriter.WriteStartElement("DealerLaborType");
            oWriter.WriteString(((int)DealerLaborType).ToString());
            oWriter.WriteEndElement();

            oWriter.WriteStartElement("DealerLaborPrice");
            oWriter.WriteString(DealerLaborPrice.ToString(oformat));
            oWriter.WriteEndElement();

            oWriter.WriteStartElement("DealerLaborPercent");
            oWriter.WriteString(DealerLaborPercent.ToString(oformat));
            oWriter.WriteEndElement();

            oWriter.WriteStartElement("DealerLaborUsesChargeQty");
            oWriter.WriteString(DealerLaborUsesChargeQty.ToString());
            oWriter.WriteEndElement();

            oWriter.WriteStartElement("DealerQuantityType");
            oWriter.WriteString(((int)DealerQuantityType).ToString());
            oWriter.WriteEndElement();

            // Same rule as the customer quantity: 1 is left out and is supplied by a new
            // instance's default.
            if (DealerChargeQuantity != 1)
            {
                oWriter.WriteStartElement("DealerChargeQuantity");
                oWriter.WriteString(DealerChargeQuantity.ToString(oformat));
                oWriter.WriteEndElement();
            }

            oWriter.WriteStartElement("ChargeUsesImperialUnits");
            oWriter.WriteString(ChargeUsesImperialUnits.ToString());
            oWriter.WriteEndElement();

            // Whatever string the range list produces is written as element text, escaped as
            // needed. LoadSerialization reads it back through InnerText, which unescapes it before
            // passing it to the list's loader.
            oWriter.WriteStartElement("MaterialRanges");
            oWriter.WriteString(this.MaterialRanges.GetSerialization());
            oWriter.WriteEndElement();

            oWriter.WriteStartElement("LaborRanges");
            oWriter.WriteString(this.LaborRanges.GetSerialization());
            oWriter.WriteEndElement();


            // The Original names are written unconditionally. A null value gives an empty element,
            // which reloads as an empty string, and the name getters still fall back to the stored
            // names for it.
            oWriter.WriteStartElement("OriginalCategoryName");
            oWriter.WriteString(OriginalCategoryName);
            oWriter.WriteEndElement();

            oWriter.WriteStartElement("OriginalChargeName");
            oWriter.WriteString(OriginalChargeName);
            oWriter.WriteEndElement();
        }

        /// <summary>
        /// Parses the whole string as one XML document and loads from its root element, so the text
        /// must be a single well-formed element such as GetSerialization produces. Malformed text
        /// makes LoadXml throw before any field changes.
        /// </summary>
        public virtual void LoadSerialization(string serialization)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(serialization);
            LoadSerialization(doc.DocumentElement);
        }

        /// <summary>
        /// Reads each known child of node by name and assigns only those that are present. Absent
        /// elements leave the current values alone. For example, an existing Quantity of 3 survives
        /// a document that left out Quantity because it was 1, so exact round-tripping needs a
        /// freshly constructed Charge.
        /// </summary>
        public virtual void LoadSerialization(XmlNode node)
        {
            // Numbers and dates are always parsed with InvariantCulture, whatever provider the
            // writer used.
            IFormatProvider oformat = System.Globalization.CultureInfo.InvariantCulture;
            XmlNode returnNode;

            // TryParse assigns through its out argument even on failure. Unreadable text therefore
            // sets the field to 0 or false instead of keeping its old value, and no exception is
            // raised.
            returnNode = node.SelectSingleNode("ChargeID");
            if (returnNode != null)
                Int32.TryParse(returnNode.InnerText, out m_iChargeID);
            returnNode = node.SelectSingleNode("Discountable");
            if (returnNode != null)
                Boolean.TryParse(returnNode.InnerText, out m_bDiscountable);
            returnNode = node.SelectSingleNode("ListPrice");
            // Unlike the TryParse calls, Double.Parse throws FormatException on bad text. Fields
            // read before the failing element keep their new values, and the later ones stay
            // unchanged.
            if (returnNode != null)
                ListPrice = Double.Parse(returnNode.InnerText, oformat);
            returnNode = node.SelectSingleNode("DealerPrice");
            if (returnNode != null)
                DealerPrice = Double.Parse(returnNode.InnerText, oformat);
            returnNode = node.SelectSingleNode("CustomerPrice");
            if (returnNode != null)
                CustomerPrice = Double.Parse(returnNode.InnerText, oformat);
            returnNode = node.SelectSingleNode("MarkupPct");
            if (returnNode != null)
                MarkupPct = Double.Parse(returnNode.InnerText, oformat);
            returnNode = node.SelectSingleNode("MarkupAmt");
            if (returnNode != null)
                MarkupAmt = Double.Parse(returnNode.InnerText, oformat);
            returnNode = node.SelectSingleNode("DealerMarkupPct");
            if (returnNode != null)
                DealerMarkupPct = Double.Parse(returnNode.InnerText, oformat);
            returnNode = node.SelectSingleNode("DealerMarkupAmt");
            if (returnNode != null)
                DealerMarkupAmt = Double.Parse(returnNode.InnerText, oformat);
            returnNode = node.SelectSingleNode("Tax1");
            if (returnNode != null)
                Tax1 = Double.Parse(returnNode.InnerText, oformat);
            returnNode = node.SelectSingleNode("Tax2");
            if (returnNode != null)
                Tax2 = Double.Parse(returnNode.InnerText, oformat);
            returnNode = node.SelectSingleNode("Tax3");
            if (returnNode != null)
                Tax3 = Double.Parse(returnNode.InnerText, oformat);
            returnNode = node.SelectSingleNode("Tax4");
            if (returnNode != null)
                Tax4 = Double.Parse(returnNode.InnerText, oformat);
            returnNode = node.SelectSingleNode("OverrideDealerPrice");
            if (returnNode != null)
                Boolean.TryParse(returnNode.InnerText, out m_bOverrideDealerPrice);
            returnNode = node.SelectSingleNode("OverrideCustomerPrice");
            if (returnNode != null)
                Boolean.TryParse(returnNode.InnerText, out m_bOverrideCustomerPrice);
            returnNode = node.SelectSingleNode("OverriddenDealerPrice");
            if (returnNode != null)
                OverriddenDealerPrice = Double.Parse(returnNode.InnerText, oformat);
            returnNode = node.SelectSingleNode("OverriddenCustomerPrice");
            if (returnNode != null)
                OverriddenCustomerPrice = Double.Parse(returnNode.InnerText, oformat);
            returnNode = node.SelectSingleNode("DealerExtendedPrice");
            if (returnNode != null)
                DealerExtendedPrice = Double.Parse(returnNode.InnerText, oformat);
            returnNode = node.SelectSingleNode("CustomerExtendedPrice");
            if (returnNode != null)
                CustomerExtendedPrice = Double.Parse(returnNode.InnerText, oformat);
            returnNode = node.SelectSingleNode("Quantity");
            // Single.Parse with the invariant culture, mirroring the float written by the
            // serializer. Bad text throws FormatException.
            if (returnNode != null)
                Quantity = Single.Parse(returnNode.InnerText, oformat);
            returnNode = node.SelectSingleNode("CustomerIsTaxable");
            if (returnNode != null)
                Boolean.TryParse(returnNode.InnerText, out m_bCustomerIsTaxable);
            returnNode = node.SelectSingleNode("DealerIsTaxable");
            if (returnNode != null)
                Boolean.TryParse(returnNode.InnerText, out m_bDealerIsTaxable);
            returnNode = node.SelectSingleNode("UserContext");
            // The parsed integer is cast to the enum without a range check, so a number with no
            // matching member is stored as it is.
            if (returnNode != null)
                UserContext = (UserContexts)Int32.Parse(returnNode.InnerText);
            returnNode = node.SelectSingleNode("ChargeName");
            // The name goes through the setter into m_sChargeName. OriginalChargeName is loaded at
            // the end, and whenever it is non-empty the getter returns it instead.
            if (returnNode != null)
                ChargeName = returnNode.InnerText;
            returnNode = node.SelectSingleNode("CategoryName");
            if (returnNode != null)
                CategoryName = returnNode.InnerText;
            returnNode = node.SelectSingleNode("PriceType");
            if (returnNode != null)
                PriceType = (ChargePriceType)Int32.Parse(returnNode.InnerText);
            returnNode = node.SelectSingleNode("IsOverrideCharge");
            if (returnNode != null)
                Boolean.TryParse(returnNode.InnerText, out m_bIsOverrideCharge);
            returnNode = node.SelectSingleNode("CreateDate");
            // DateTime.Parse with the invariant culture reads the month/day/year text that the
            // invariant writer produced.
            if (returnNode != null)
                CreateDate = DateTime.Parse(returnNode.InnerText, oformat);
            returnNode = node.SelectSingleNode("LastEditDate");
            if (returnNode != null)
                LastEditDate = DateTime.Parse(returnNode.InnerText, oformat);
            returnNode = node.SelectSingleNode("DealerTaxSelection");
            if (returnNode != null)
                DealerTaxSelection = (InstallationTaxSelections)Int32.Parse(returnNode.InnerText);
            returnNode = node.SelectSingleNode("CustomerTaxSelection");
            if (returnNode != null)
                CustomerTaxSelection = (InstallationTaxSelections)Int32.Parse(returnNode.InnerText);
            returnNode = node.SelectSingleNode("ApplyMarkups");
            if (returnNode != null)
                Boolean.TryParse(returnNode.InnerText, out m_bApplyMarkups);
            returnNode = node.SelectSingleNode("ApplyDealerMarkups");
            if (returnNode != null)
                Boolean.TryParse(returnNode.InnerText, out m_bApplyDealerMarkups);
            returnNode = node.SelectSingleNode("TotalDealerPrice");
            if (returnNode != null)
                TotalDealerPrice = Double.Parse(returnNode.InnerText, oformat);
            returnNode = node.SelectSingleNode("TotalCustomerPrice");
            if (returnNode != null)
                TotalCustomerPrice = Double.Parse(returnNode.InnerText, oformat);
            returnNode = node.SelectSingleNode("Description");
            if (returnNode != null)
                Description = returnNode.InnerText;
            returnNode = node.SelectSingleNode("Invoiceable");
            if (returnNode != null)
                Boolean.TryParse(returnNode.InnerText, out m_bInvoiceable);
            returnNode = node.SelectSingleNode("NeedsIntegration");
            if (returnNode != null)
                Boolean.TryParse(returnNode.InnerText, out m_bNeedsIntegration);
            returnNode = node.SelectSingleNode("Deleted");
            if (returnNode != null)
                Boolean.TryParse(returnNode.InnerText, out m_bDeleted);
            returnNode = node.SelectSingleNode("Dirty");
            // Dirty comes back as it was saved rather than being cleared, unlike after SetCharge.
            if (returnNode != null)
                Boolean.TryParse(returnNode.InnerText, out m_bDirty);
            returnNode = node.SelectSingleNode("CustomerChargeType");
            // The installation fields use Convert instead of Parse. Convert.ToInt32 without a
            // provider uses the current culture, and Convert.ToBoolean throws FormatException on
            // any text other than True or False.
            if (returnNode != null)
                CustomerChargeType = (InstallationChargeTypes)Convert.ToInt32(returnNode.InnerText);
            returnNode = node.SelectSingleNode("CustomerMaterialType");
            if (returnNode != null)
                CustomerMaterialType = (InstallationMaterialTypes)Convert.ToInt32(returnNode.InnerText);
            returnNode = node.SelectSingleNode("CustomerMaterialPrice");
            // Convert.ToDecimal with the invariant provider throws FormatException on bad text,
            // which stops the load partway through.
            if (returnNode != null)
                CustomerMaterialPrice = Convert.ToDecimal(returnNode.InnerText, oformat);
            returnNode = node.SelectSingleNode("CustomerMaterialPercent");
            if (returnNode != null)
                CustomerMaterialPercent = Convert.ToDecimal(returnNode.InnerText, oformat);
            returnNode = node.SelectSingleNode("CustomerMaterialUsesChargeQty");
            if (returnNode != null)
                CustomerMaterialUsesChargeQty = Convert.ToBoolean(returnNode.InnerText);
            returnNode = node.SelectSingleNode("CustomerLaborType");
            if (returnNode != null)
                CustomerLaborType = (InstallationLaborTypes)Convert.ToInt32(returnNode.InnerText);
            returnNode = node.SelectSingleNode("CustomerLaborPrice");
            if (returnNode != null)
                CustomerLaborPrice = Convert.ToDecimal(returnNode.InnerText, oformat);
            returnNode = node.SelectSingleNode("CustomerLaborPercent");
            if (returnNode != null)
                CustomerLaborPercent = Convert.ToDecimal(returnNode.InnerText, oformat);
            returnNode = node.SelectSingleNode("CustomerLaborUsesChargeQty");
            if (returnNode != null)
                CustomerLaborUsesChargeQty = Convert.ToBoolean(returnNode.InnerText);
            returnNode = node.SelectSingleNode("CustomerQuantityType");
            if (returnNode != null)
                CustomerQuantityType = (InstallationQuantityTypes)Convert.ToInt32(returnNode.InnerText);
            returnNode = node.SelectSingleNode("CustomerChargeQuantity");
            if (returnNode != null)
                CustomerChargeQuantity = Convert.ToDecimal(returnNode.InnerText, oformat);
            returnNode = node.SelectSingleNode("DealerChargeType");
            if (returnNode != null)
                DealerChargeType = (InstallationChargeTypes)Convert.ToInt32(returnNode.InnerText);
            returnNode = node.SelectSingleNode("DealerMaterialType");
            if (returnNode != null)
                DealerMaterialType = (InstallationMaterialTypes)Convert.ToInt32(returnNode.InnerText);
            returnNode = node.SelectSingleNode("DealerMaterialPrice");
            if (returnNode != null)
                DealerMaterialPrice = Convert.ToDecimal(returnNode.InnerText, oformat);
            returnNode = node.SelectSingleNode("DealerMaterialPercent");
            if (returnNode != null)
                DealerMaterialPercent = Convert.ToDecimal(returnNode.InnerText, oformat);
            returnNode = node.SelectSingleNode("DealerMaterialUsesChargeQty");
            if (returnNode != null)
                DealerMaterialUsesChargeQty = Convert.ToBoolean(returnNode.InnerText);
            returnNode = node.SelectSingleNode("DealerLaborType");
            if (returnNode != null)
                DealerLaborType = (InstallationLaborTypes)Convert.ToInt32(returnNode.InnerText);
            returnNode = node.SelectSingleNode("DealerLaborPrice");
            if (returnNode != null)
                DealerLaborPrice = Convert.ToDecimal(returnNode.InnerText, oformat);
            returnNode = node.SelectSingleNode("DealerLaborPercent");
            if (returnNode != null)
                DealerLaborPercent = Convert.ToDecimal(returnNode.InnerText, oformat);
            returnNode = node.SelectSingleNode("DealerLaborUsesChargeQty");
            if (returnNode != null)
                DealerLaborUsesChargeQty = Convert.ToBoolean(returnNode.InnerText);
            returnNode = node.SelectSingleNode("DealerQuantityType");
            if (returnNode != null)
                DealerQuantityType = (InstallationQuantityTypes)Convert.ToInt32(returnNode.InnerText);
            returnNode = node.SelectSingleNode("DealerChargeQuantity");
            if (returnNode != null)
                DealerChargeQuantity = Convert.ToDecimal(returnNode.InnerText, oformat);
            returnNode = node.SelectSingleNode("ChargeUsesImperialUnits");
            if (returnNode != null)
                ChargeUsesImperialUnits = Convert.ToBoolean(returnNode.InnerText);

            returnNode = node.SelectSingleNode("MaterialRanges");
            // The element text goes to the existing list's own loader, so the list the constructor
            // created must still be present.
            if (returnNode != null)
                this.MaterialRanges.LoadSerialization(returnNode.InnerText);
            returnNode = node.SelectSingleNode("LaborRanges");
            if (returnNode != null)
                this.LaborRanges.LoadSerialization(returnNode.InnerText);

            // The Original names are read last. The getters apply the preference when they are
            // read, so this order does not change what ChargeName and CategoryName return.
            returnNode = node.SelectSingleNode("OriginalCategoryName");
            if (returnNode != null)
                OriginalCategoryName = returnNode.InnerText;
            returnNode = node.SelectSingleNode("OriginalChargeName");
            if (returnNode != null)
                OriginalChargeName = returnNode.InnerText;
            
        }

        #endregion
    
        #region WELLERIABinarySerialization members

        /// <summary>
        /// Writes the version tag, then every persisted field through GetBaseBinarySerialization.
        /// It passes CalledFromParent through to SerializationWriter.ReturnData, which produces the
        /// returned array. LoadBinarySerialization expects this layout, version first.
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            // Version
            writer.WriteOptimized(m_iBinarySerializeVersion);

            // The Instance properties
            GetBaseBinarySerialization(writer);

            // Return the buffer
            return WeltaRia.WebCommon.SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        /// <summary>
        /// Writes every persisted field in a fixed positional order, with no names or markers.
        /// LoadBaseBinarySerialization reads the same types in the same order, so any insertion,
        /// removal or type change has to be made in both methods at the same position. Unlike the
        /// XML form, nothing is left out when it equals a default.
        /// </summary>
        protected void GetBaseBinarySerialization(SerializationWriter writer)
        {
            // The ID and the enum integers use WriteOptimized, which the reader pairs with
            // ReadOptimizedInt32. The decimals likewise pair WriteOptimized with
            // ReadOptimizedDecimal.
            writer.WriteOptimized(m_iChargeID);
            writer.Write(Discountable);
            writer.Write(ListPrice);
            writer.Write(DealerPrice);
            writer.Write(CustomerPrice);
            writer.Write(MarkupPct);
            writer.Write(MarkupAmt);
            writer.Write(DealerMarkupPct);
            writer.Write(DealerMarkupAmt);
            writer.Write(Tax1);
            writer.Write(Tax2);
            writer.Write(Tax3);
            writer.Write(Tax4);
            writer.Write(OverrideDealerPrice);
            writer.Write(OverrideCustomerPrice);
            writer.Write(OverriddenDealerPrice);
            writer.Write(OverriddenCustomerPrice);
            writer.Write(DealerExtendedPrice);
            writer.Write(CustomerExtendedPrice);
            // Several values are written straight from their fields. Those properties are plain
            // pass-throughs, so the bytes match what the properties would give.
            writer.Write(m_fQuantity);
            writer.Write(m_bCustomerIsTaxable);
            writer.Write(m_bDealerIsTaxable);
            writer.WriteOptimized((int)UserContext);
            // The names are written through the getters, so the effective ChargeName and
            // CategoryName are stored here, and the Original names follow at the very end.
            writer.Write(ChargeName);
            writer.Write(CategoryName);
            writer.WriteOptimized((int)PriceType);
            writer.Write(m_bIsOverrideCharge);
            writer.Write(CreateDate);
            writer.Write(LastEditDate);
            writer.WriteOptimized((int)DealerTaxSelection);
            writer.WriteOptimized((int)CustomerTaxSelection);
            writer.Write(m_bApplyMarkups);
            writer.Write(m_bApplyDealerMarkups);
            writer.Write(TotalDealerPrice);
            writer.Write(TotalCustomerPrice);
            writer.Write(Description);
            writer.Write(m_bInvoiceable);
            writer.Write(m_bNeedsIntegration);
            writer.Write(m_bDeleted);
            writer.Write(m_bDirty);
            writer.WriteOptimized((int)CustomerChargeType);
            writer.WriteOptimized((int)CustomerMaterialType);
            writer.WriteOptimized(CustomerMaterialPrice);
            writer.WriteOptimized(CustomerMaterialPercent);
            writer.Write(CustomerMaterialUsesChargeQty);
            writer.WriteOptimized((int)CustomerLaborType);
            writer.WriteOptimized(CustomerLaborPrice);
            writer.WriteOptimized(CustomerLaborPercent);
            writer.Write(CustomerLaborUsesChargeQty);
            writer.WriteOptimized((int)CustomerQuantityType);
            writer.WriteOptimized(CustomerChargeQuantity);
            writer.WriteOptimized((int)DealerChargeType);
            writer.WriteOptimized((int)DealerMaterialType);
            writer.WriteOptimized(DealerMaterialPrice);
            writer.WriteOptimized(DealerMaterialPercent);
            writer.Write(DealerMaterialUsesChargeQty);
            writer.WriteOptimized((int)DealerLaborType);
            writer.WriteOptimized(DealerLaborPrice);
            writer.WriteOptimized(DealerLaborPercent);
            writer.Write(DealerLaborUsesChargeQty);
            writer.WriteOptimized((int)DealerQuantityType);
            writer.WriteOptimized(DealerChargeQuantity);
            writer.Write(ChargeUsesImperialUnits);

            // Each range list writes itself into the same stream at this point, between
            // ChargeUsesImperialUnits and the Original names. The reader calls the lists at the
            // matching position.
            this.MaterialRanges.GetBinarySerialization(writer);
            this.LaborRanges.GetBinarySerialization(writer);

            writer.Write(OriginalCategoryName);
            writer.Write(OriginalChargeName);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            // The version is read as an optimized Int16, matching the short constant that
            // GetBinarySerialization wrote. Any value other than 1 throws before any field is
            // touched.
            Int16 ver = (Int16)reader.ReadOptimizedInt16();
            if (ver != m_iBinarySerializeVersion)
            {
                throw new Exception(WeltaRia.WebCommon.SerializationReader.GetVersionMismatchMessage());
            }

            LoadBaseBinarySerialization(reader);

            // The reader is closed only for a top-level load. When a parent object drives the
            // load, the reader stays open so the parent can keep reading whatever follows this
            // charge.
            if (!CalledFromParent)
                reader.Close();
        }

        /// <summary>
        /// Reads the fields back in exactly the order GetBaseBinarySerialization wrote them. A
        /// difference in order or type between the two methods shifts later values onto the wrong
        /// fields.
        /// </summary>
        protected void LoadBaseBinarySerialization(SerializationReader reader)
        {
            // The ID is assigned to the backing field directly, after casting the result of the
            // optimized Int32 read.
            m_iChargeID = (int)reader.ReadOptimizedInt32() ;
            Discountable = reader.ReadBoolean();
            ListPrice = reader.ReadDouble();
            DealerPrice = reader.ReadDouble();
            CustomerPrice = reader.ReadDouble();
            MarkupPct = reader.ReadDouble();
            MarkupAmt = reader.ReadDouble();
            DealerMarkupPct = reader.ReadDouble();
            DealerMarkupAmt = reader.ReadDouble();
            Tax1 = reader.ReadDouble();
            Tax2 = reader.ReadDouble();
            Tax3 = reader.ReadDouble();
            Tax4 = reader.ReadDouble();
            OverrideDealerPrice = reader.ReadBoolean();
            OverrideCustomerPrice = reader.ReadBoolean();
            OverriddenDealerPrice = reader.ReadDouble();
            OverriddenCustomerPrice = reader.ReadDouble();
            DealerExtendedPrice = reader.ReadDouble();
            CustomerExtendedPrice = reader.ReadDouble();
            Quantity = reader.ReadSingle();
            CustomerIsTaxable = reader.ReadBoolean();
            DealerIsTaxable = reader.ReadBoolean();
            UserContext = (UserContexts)reader.ReadOptimizedInt32();
            // The names go through the setters, so the effective names written earlier become the
            // stored names. The Original names restored at the end take precedence in the getters
            // again when they are non-empty.
            ChargeName = reader.ReadString();
            CategoryName = reader.ReadString();
            PriceType = (ChargePriceType)reader.ReadOptimizedInt32();
            IsOverrideCharge = reader.ReadBoolean();
            CreateDate = reader.ReadDateTime();
            LastEditDate = reader.ReadDateTime();
            DealerTaxSelection = (InstallationTaxSelections)reader.ReadOptimizedInt32();
            CustomerTaxSelection = (InstallationTaxSelections)reader.ReadOptimizedInt32();
            ApplyMarkups = reader.ReadBoolean();
            ApplyDealerMarkups = reader.ReadBoolean();
            TotalDealerPrice = reader.ReadDouble();
            TotalCustomerPrice = reader.ReadDouble();
            Description = reader.ReadString();
            Invoiceable = reader.ReadBoolean();
            NeedsIntegration = reader.ReadBoolean();
            Deleted = reader.ReadBoolean();
            // Dirty is restored from the stream, as in the XML loader, rather than being reset.
            Dirty = reader.ReadBoolean();
            CustomerChargeType = (InstallationChargeTypes)reader.ReadOptimizedInt32();
            CustomerMaterialType = (InstallationMaterialTypes)reader.ReadOptimizedInt32();
            CustomerMaterialPrice = reader.ReadOptimizedDecimal();
            CustomerMaterialPercent = reader.ReadOptimizedDecimal();
            CustomerMaterialUsesChargeQty = reader.ReadBoolean();
            CustomerLaborType = (InstallationLaborTypes)reader.ReadOptimizedInt32();
            CustomerLaborPrice = reader.ReadOptimizedDecimal();
            CustomerLaborPercent = reader.ReadOptimizedDecimal();
            CustomerLaborUsesChargeQty = reader.ReadBoolean();
            CustomerQuantityType = (InstallationQuantityTypes)reader.ReadOptimizedInt32();
            CustomerChargeQuantity = reader.ReadOptimizedDecimal();
            DealerChargeType = (InstallationChargeTypes)reader.ReadOptimizedInt32();
            DealerMaterialType = (InstallationMaterialTypes)reader.ReadOptimizedInt32();
            DealerMaterialPrice = reader.ReadOptimizedDecimal();
            DealerMaterialPercent = reader.ReadOptimizedDecimal();
            DealerMaterialUsesChargeQty = reader.ReadBoolean();
            DealerLaborType = (InstallationLaborTypes)reader.ReadOptimizedInt32();
            DealerLaborPrice = reader.ReadOptimizedDecimal();
            DealerLaborPercent = reader.ReadOptimizedDecimal();
            DealerLaborUsesChargeQty = reader.ReadBoolean();
            DealerQuantityType = (InstallationQuantityTypes)reader.ReadOptimizedInt32();
            DealerChargeQuantity = reader.ReadOptimizedDecimal();
            ChargeUsesImperialUnits = reader.ReadBoolean();

            // The range lists load in place from the shared reader and must consume what their
            // writer produced, so that the Original names read next line up.
            this.MaterialRanges.LoadBinarySerialization(reader);
            this.LaborRanges.LoadBinarySerialization(reader);

            OriginalCategoryName = reader.ReadString();
            OriginalChargeName = reader.ReadString();
        }
        #endregion
    }
}
