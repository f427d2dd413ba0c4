/*
 * Holds an optional set of customer and dealer price edits, applies them to price-bearing items,
 * and saves and restores them as XML. A field left null, or an enum left at NoChange, means "leave
 * this value alone". HaveChanges reports whether anything is set, and most apply methods check it
 * first. GetSerialization writes only the set fields under a PriceChanges element, and
 * LoadSerialization reads them back by element name. The apply methods copy set values onto
 * IPriceFields items, install charges or setup charges, and record changed line items and setup
 * charges in the two lists.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Xml;
using System.Globalization;
using ZALDETIA.CommonLibrary.Quotation;

namespace ZALDETIA.CommonLibrary.Quotation
{    
    #region PriceChanges.cs

    /// <summary>
    /// Instances are mutable and not tied to one item. One instance can be applied to many items in
    /// turn, adding each changed line item or setup charge to its lists as it goes.
    /// </summary>
    public class PriceChanges
    {                
        #region Constructor
        /// <summary>
        /// Every pricing field starts unset (null) and every three-state enum starts at NoChange. A
        /// new instance therefore gives false from HaveChanges and serializes to an empty
        /// PriceChanges element. Both lists are created here so the apply methods can add to them
        /// without null checks.
        /// </summary>
        public PriceChanges()
        {
            this.DealerMarkupPercentage = null;
            this.DealerMarkupAmt = null;
            this.MarkupPercentage = null;
            this.MarkupAmt = null;
            this.TwoStepMarkupPercentage = null;
            this.TwoStepMarkupAmt = null;
            this.Tax1 = null;
            this.Tax2 = null;
            this.FreightAmt = null;
            this.FreightPct = null;
            this.LaborPct = null;
            this.LaborAmt = null;
            this.RetentionPct = null;
            this.DealerPrice = null;
            this.DealerDiscount = null;
            this.LaborTaxable = null;
            this.FreightTaxable = null;
            // CustomerIsTaxable and DealerIsTaxable are not nullable. NoChange takes the place
            // null has for the other fields, and a taxable flag is written only for Yes or No.
            this.CustomerIsTaxable = TaxExemptChanges.NoChange;
            this.DealerIsTaxable = TaxExemptChanges.NoChange;
            this.DealerTax1 = null;
            this.DealerTax2 = null;
            this.DealerShippingCharge = null;
            this.DealerHandlingCharge = null;
            this.DealerMiscCharge = null;
            this.DealerShippingTaxable = null;
            this.DealerHandlingTaxable = null;
            this.DealerMiscTaxable = null;
            // Like the taxable enums, LockPrices uses NoChange as its unset value. HaveChanges and
            // GetSerialization both test against it.
            this.LockPrices = LockPricesTypes.NoChange;
            this.LIsWithDealerPriceChange = new List<clsLineItem>();
            this.SCWithDealerPriceChange = new SetupChargeList();
            this.CustomerPricingOption = null;
        }
        #endregion

        /// <summary>
        /// Copies every scalar field to a new instance but not the two change-tracking lists. The
        /// clone keeps the empty lists its constructor creates, so items recorded here are not
        /// carried over, and later applies on the clone record into separate lists.
        /// </summary>
        public PriceChanges Clone()
        {
            PriceChanges pc = new PriceChanges()
            {
                DealerMarkupPercentage = this.DealerMarkupPercentage,
                DealerMarkupAmt = this.DealerMarkupAmt,
                MarkupPercentage = this.MarkupPercentage,
                MarkupAmt = this.MarkupAmt, 
                Tax1 = this.Tax1,
                Tax2 = this.Tax2,
                FreightAmt = this.FreightAmt,
                FreightPct = this.FreightPct,
                LaborAmt = this.LaborAmt,
                LaborPct = this.LaborPct,
                TwoStepMarkupAmt = this.TwoStepMarkupAmt,
                TwoStepMarkupPercentage = this.TwoStepMarkupPercentage,
                DealerPrice = this.DealerPrice,
                DealerDiscount = this.DealerDiscount,
                LaborTaxable = this.LaborTaxable,
                FreightTaxable = this.FreightTaxable,
                DealerTax1 = this.DealerTax1,
                DealerTax2 = this.DealerTax2,
                DealerShippingCharge = this.DealerShippingCharge,
                DealerHandlingCharge = this.DealerHandlingCharge,
                DealerMiscCharge = this.DealerMiscCharge,
                DealerShippingTaxable = this.DealerShippingTaxable,
                DealerHandlingTaxable = this.DealerHandlingTaxable,
                DealerMiscTaxable = this.DealerMiscTaxable,
                LockPrices = this.LockPrices,
                CustomerIsTaxable = this.CustomerIsTaxable,
                DealerIsTaxable = this.DealerIsTaxable,
                CustomerPricingOption = this.CustomerPricingOption,
                RetentionPct = this.RetentionPct
            };

            return pc;
        }

        #region Properties
        #region Cusotmer Price Fields
        public float? DealerMarkupPercentage { get; set; }
        public float? DealerMarkupAmt { get; set; }
        public float? MarkupPercentage { get; set; }
        public float? MarkupAmt { get; set; }
        public float? TwoStepMarkupPercentage { get; set; }
        public float? TwoStepMarkupAmt { get; set; }
        public double? Tax1 { get; set; }
        public double? Tax2 { get; set; }
        public double? FreightAmt { get; set; }
        public float? FreightPct { get; set; }
        public float? LaborPct { get; set; }
        public double? LaborAmt { get; set; }
        public bool? LaborTaxable { get; set; }
        public bool? FreightTaxable { get; set; }
        /// <summary>
        /// Serialized as its integer value rather than its name, and applied only to items that are
        /// clsLineItem.
        /// </summary>
        public CustomerPricingOptions? CustomerPricingOption { get; set; }
        public float? RetentionPct { get; set; }
        public TaxExemptChanges CustomerIsTaxable { get; set; }
        #endregion

        #region Dealer Fields
        /// <summary>
        /// Dealer-side fields, applied through ApplyChangesToCommonDealerFields and the dealer
        /// price paths. ApplyChangesToCommonDealerFields ignores negative dealer taxes and charges.
        /// </summary>
        public TaxExemptChanges DealerIsTaxable { get; set; }
        public double? DealerPrice { get; set; }
        public double? DealerDiscount { get; set; }
        public double? DealerTax1 { get; set; }
        public double? DealerTax2 { get; set; }
        public float? DealerShippingCharge { get; set; }
        public float? DealerHandlingCharge { get; set; }
        public float? DealerMiscCharge { get; set; }
        public TaxCalculationTypes? DealerShippingTaxable { get; set; }
        public TaxCalculationTypes? DealerHandlingTaxable { get; set; }
        public TaxCalculationTypes? DealerMiscTaxable { get; set; }
        #endregion

        /// <summary>
        /// Holds the List of LineItems that have been modified with Dealer Price Changes.  useful for displaying
        /// which LineItems have been modified and with which Modifer
        /// </summary>        
        public List<clsLineItem> LIsWithDealerPriceChange { get; set; }        

        /// <summary>
        /// Holds the List of SetupCharges that have modifed with Dealer Price Changes. useful for displaying
        /// which SetupCharges have been modified and with which Modifer
        /// </summary>
        public SetupChargeList SCWithDealerPriceChange { get; set; }        

        /// <summary>
        /// Locks and unlocks Parts. Unlock Parts are Override when an Auto Parts is added
        /// Locked Parts are retained even when auto Parts are Added
        /// </summary>
        public LockPricesTypes LockPrices { get; set; }
        #endregion

        #region Methods        

        /// <summary>
        /// Returns true when any scalar field is set or any of the three enums differs from
        /// NoChange. The two change-tracking lists are not checked, so an instance whose lists hold
        /// items but whose fields are all unset still reports no changes.
        /// </summary>
        public bool HaveChanges()
        {
            if (this.DealerMarkupPercentage != null ||
                this.DealerMarkupAmt != null ||
                this.MarkupPercentage != null ||
                this.MarkupAmt != null ||
                this.TwoStepMarkupPercentage != null ||
                this.TwoStepMarkupAmt != null ||
                this.Tax1 != null ||
                this.Tax2 != null ||
                this.FreightAmt != null ||
                this.FreightPct != null ||
                this.LaborPct != null ||
                this.LaborAmt != null ||
                this.RetentionPct != null ||
                this.DealerPrice != null ||
                this.DealerDiscount != null ||
                this.LaborTaxable != null ||
                this.FreightTaxable != null ||
                this.DealerTax1 != null ||
                this.DealerTax2 != null ||
                this.DealerShippingCharge != null ||
                this.DealerHandlingCharge != null ||
                this.DealerMiscCharge != null ||
                this.DealerShippingTaxable != null ||
                this.DealerHandlingTaxable != null ||
                this.DealerMiscTaxable != null ||
                this.CustomerPricingOption != null ||
                this.CustomerIsTaxable != TaxExemptChanges.NoChange ||
                this.DealerIsTaxable != TaxExemptChanges.NoChange ||
                this.LockPrices != LockPricesTypes.NoChange)
            {
                return true;
            }

            return false;
        }

        #region Serialization Methods

        /// <summary>
        /// Builds an XML string with one PriceChanges element that has a child for each set field.
        /// Unset fields produce no element, which is how LoadSerialization tells "not set" apart
        /// from a value such as zero. Several element names differ from the property names:
        /// DealerMarkupAmt is written as DealerMarkupAmount, FreightPct as FreightPercentage and
        /// RetentionPct as RetentionPercentage. LoadSerialization expects the written names.
        /// </summary>
        public string GetSerialization()
        {
            System.Text.StringBuilder sb = new System.Text.StringBuilder();

            using (XmlWriter writer = XmlWriter.Create(sb, XmlSettingHelper.GetSettings()))
            {
                // Numbers use the invariant culture, so the decimal separator is always a period.
                // For example, 12.5 is written as "12.5" even where the machine culture uses a
                // comma. LoadSerialization parses with the same culture.
                IFormatProvider format = CultureInfo.InvariantCulture;

                writer.WriteStartElement("PriceChanges");
                                
                // The dealer markups are written before the customer markups. Element order does
                // not matter to LoadSerialization, which matches by name.
                if (this.DealerMarkupPercentage.HasValue)
                {
                    writer.WriteElementString("DealerMarkupPercentage", this.DealerMarkupPercentage.Value.ToString(format));
                }

                if (this.DealerMarkupAmt.HasValue)
                {
                    writer.WriteElementString("DealerMarkupAmount", this.DealerMarkupAmt.Value.ToString(format));
                }

                if (this.MarkupPercentage.HasValue)
                {
                    writer.WriteElementString("MarkupPercentage", this.MarkupPercentage.Value.ToString(format));
                }

                if (this.MarkupAmt.HasValue)
                {
                    writer.WriteElementString("MarkupAmount", this.MarkupAmt.Value.ToString(format));
                }

                if (this.Tax1.HasValue)
                {
                    writer.WriteElementString("Tax1", this.Tax1.Value.ToString(format));
                }

                if (this.Tax2.HasValue)
                {
                    writer.WriteElementString("Tax2", this.Tax2.Value.ToString(format));
                }

                if (this.FreightAmt.HasValue)
                {
                    writer.WriteElementString("FreightAmount", this.FreightAmt.Value.ToString(format));
                }

                if (this.FreightPct.HasValue)
                {
                    writer.WriteElementString("FreightPercentage", this.FreightPct.Value.ToString(format));
                }

                if (this.LaborAmt.HasValue)
                {
                    writer.WriteElementString("LaborAmount", this.LaborAmt.Value.ToString(format));
                }

                if (this.LaborPct.HasValue)
                {
                    writer.WriteElementString("LaborPercentage", this.LaborPct.Value.ToString(format));
                }

                if (this.TwoStepMarkupAmt.HasValue)
                {
                    writer.WriteElementString("TwoStepMarkupAmount", this.TwoStepMarkupAmt.Value.ToString(format));
                }

                if (this.TwoStepMarkupPercentage.HasValue)
                {
                    writer.WriteElementString("TwoStepMarkupPercentage", this.TwoStepMarkupPercentage.Value.ToString(format));
                }

                if (this.DealerPrice.HasValue)
                {
                    writer.WriteElementString("DealerPrice", this.DealerPrice.Value.ToString(format));
                }

                if (this.DealerDiscount.HasValue)
                {
                    writer.WriteElementString("DealerDiscount", this.DealerDiscount.Value.ToString(format));
                }

                // bool values are written as "True" or "False", which bool.Parse reads back when
                // loading.
                if (this.LaborTaxable.HasValue)
                {
                    writer.WriteElementString("LaborTaxable", this.LaborTaxable.Value.ToString(format));
                }

                if (this.FreightTaxable.HasValue)
                {
                    writer.WriteElementString("FreightTaxable", this.FreightTaxable.Value.ToString(format));
                }

                if (this.DealerTax1.HasValue)
                {
                    writer.WriteElementString("DealerTax1", this.DealerTax1.Value.ToString(format));
                }

                if (this.DealerTax2.HasValue)
                {
                    writer.WriteElementString("DealerTax2", this.DealerTax2.Value.ToString(format));
                }

                if (this.DealerShippingCharge.HasValue)
                {
                    writer.WriteElementString("DealerShippingCharge", this.DealerShippingCharge.Value.ToString(format));
                }

                if (this.DealerHandlingCharge.HasValue)
                {
                    writer.WriteElementString("DealerHandlingCharge", this.DealerHandlingCharge.Value.ToString(format));
                }

                if (this.DealerMiscCharge.HasValue)
                {
                    writer.WriteElementString("DealerMiscCharge", this.DealerMiscCharge.Value.ToString(format));
                }

                // These enum values are written by name and read back with Enum.Parse. Renaming an
                // enum member therefore stops previously saved strings from loading.
                if (this.DealerShippingTaxable.HasValue)
                {
                    writer.WriteElementString("DealerShippingTaxable", this.DealerShippingTaxable.Value.ToString());
                }

                if (this.DealerHandlingTaxable.HasValue)
                {
                    writer.WriteElementString("DealerHandlingTaxable", this.DealerHandlingTaxable.Value.ToString());
                }

                if (this.DealerMiscTaxable.HasValue)
                {
                    writer.WriteElementString("DealerMiscTaxable", this.DealerMiscTaxable.ToString());
                }

                // The three non-nullable enums are written only when they differ from NoChange,
                // matching the test in HaveChanges.
                if (this.LockPrices != LockPricesTypes.NoChange)
                {
                    writer.WriteElementString("LockPrices", this.LockPrices.ToString());
                }

                if (this.CustomerIsTaxable != TaxExemptChanges.NoChange)
                {
                    writer.WriteElementString("CustomerIsTaxable", this.CustomerIsTaxable.ToString());
                }

                if (this.DealerIsTaxable != TaxExemptChanges.NoChange)
                {
                    writer.WriteElementString("DealerIsTaxable", this.DealerIsTaxable.ToString());
                }

                // Written as the enum's integer value rather than its name. LoadSerialization
                // casts the parsed int straight back, so changing the enum's numeric values
                // changes the meaning of saved data.
                if (this.CustomerPricingOption != null)
                {
                    writer.WriteElementString("CustomerPricingOption", 
                        Convert.ToInt32(this.CustomerPricingOption).ToString(format));
                }

                if (this.RetentionPct != null)
                {
                    writer.WriteElementString("RetentionPercentage", this.RetentionPct.Value.ToString(format));
                }

                writer.WriteEndElement();
                writer.Flush();
            }

            // The using block disposes the writer before this line, so all output is already in
            // the StringBuilder when it is read.
            return sb.ToString();
        }

        /// <summary>
        /// Reads the element children of root by name and sets the matching field. Text nodes,
        /// comments and unknown element names are skipped, and the root element's own name is not
        /// checked. A field with no element keeps its current value, so loading into an instance
        /// that already holds changes merges rather than replaces. A malformed value makes its
        /// Parse call throw, and fields read before it stay assigned.
        /// </summary>
        public void LoadSerialization(XmlNode root)
        {
            IFormatProvider format = CultureInfo.InvariantCulture;

            foreach (XmlNode childNode in root.ChildNodes)
            {
                if (childNode.NodeType == XmlNodeType.Element)
                {
                    // Names are matched case-sensitively and must be the names GetSerialization
                    // writes. If an element appears twice, the later one wins.
                    switch (childNode.Name)
                    {
                        case "MarkupPercentage":
                            // Numbers are parsed with the invariant culture to match
                            // GetSerialization. A comma decimal such as "12,5" is not read as
                            // twelve and a half.
                            this.MarkupPercentage = (float)float.Parse(childNode.InnerText, format);
                            break;
                        case "MarkupAmount":
                            this.MarkupAmt = (float)float.Parse(childNode.InnerText, format);
                            break;
                        case "TwoStepMarkupAmount":
                            this.TwoStepMarkupAmt = (float)float.Parse(childNode.InnerText, format);
                            break;
                        case "TwoStepMarkupPercentage":
                            this.TwoStepMarkupPercentage = (float)float.Parse(childNode.InnerText, format);
                            break;
                        case "FreightAmount":
                            this.FreightAmt = (double)double.Parse(childNode.InnerText, format);
                            break;
                        case "FreightPercentage":
                            this.FreightPct = (float)float.Parse(childNode.InnerText, format);
                            break;
                        case "LaborAmount":
                            this.LaborAmt = (double)double.Parse(childNode.InnerText, format);
                            break;
                        case "LaborPercentage":
                            this.LaborPct = (float)float.Parse(childNode.InnerText, format);
                            break;
                        case "Tax1":
                            this.Tax1 = (double)double.Parse(childNode.InnerText, format);
                            break;
                        case "Tax2":
                            this.Tax2 = (double)double.Parse(childNode.InnerText, format);
                            break;
                        // Enum.Parse here is case-sensitive and also accepts a numeric string in
                        // place of a member name.
                        case "CustomerIsTaxable":
                            this.CustomerIsTaxable = (TaxExemptChanges)Enum.Parse(typeof(TaxExemptChanges), childNode.InnerText);
                            break;
                        // bool.Parse accepts "True" or "False" in any letter case and throws on
                        // other text such as "1".
                        case "FreightTaxable":
                            this.FreightTaxable = (bool)bool.Parse(childNode.InnerText);
                            break;
                        case "LaborTaxable":
                            this.LaborTaxable = (bool)bool.Parse(childNode.InnerText);
                            break;
                        case "CustomerPricingOption":
                            // The text is parsed as an int and cast directly to the enum, matching
                            // the integer form GetSerialization writes.
                            this.CustomerPricingOption = (CustomerPricingOptions)int.Parse(childNode.InnerText, format);
                            break;
                        case "RetentionPercentage":
                            this.RetentionPct = (float)float.Parse(childNode.InnerText, format);
                            break;
                        case "DealerMarkupPercentage":
                            this.DealerMarkupPercentage = (float)float.Parse(childNode.InnerText, format);
                            break;
                        case "DealerMarkupAmount":
                            this.DealerMarkupAmt = (float)float.Parse(childNode.InnerText, format);
                            break;
                        case "DealerPrice":
                            this.DealerPrice = (double)double.Parse(childNode.InnerText, format);
                            break;
                        case "DealerDiscount":
                            this.DealerDiscount = (double)double.Parse(childNode.InnerText, format);
                            break;
                        case "DealerShippingCharge":
                            this.DealerShippingCharge = (float)float.Parse(childNode.InnerText, format);
                            break;
                        case "DealerHandlingCharge":
                            this.DealerHandlingCharge = (float)float.Parse(childNode.InnerText, format);
                            break;
                        case "DealerMiscCharge":
                            this.DealerMiscCharge = (float)float.Parse(childNode.InnerText, format);
                            break;
                        case "DealerTax1":
                            this.DealerTax1 = (double)double.Parse(childNode.InnerText, format);
                            break;
                        case "DealerTax2":
                            this.DealerTax2 = (double)double.Parse(childNode.InnerText, format);
                            break;
                        case "DealerIsTaxable":
                            this.DealerIsTaxable = (TaxExemptChanges)Enum.Parse(typeof(TaxExemptChanges), childNode.InnerText);
                            break;
                        case "DealerShippingTaxable":
                            this.DealerShippingTaxable = (TaxCalculationTypes)Enum.Parse(typeof(TaxCalculationTypes), childNode.InnerText);
                            break;
                        case "DealerHandlingTaxable":
                            this.DealerHandlingTaxable = (TaxCalculationTypes)Enum.Parse(typeof(TaxCalculationTypes), childNode.InnerText);
                            break;
                        case "DealerMiscTaxable":
                            this.DealerMiscTaxable = (TaxCalculationTypes)Enum.Parse(typeof(TaxCalculationTypes), childNode.InnerText);
                            break;
                        case "LockPrices":
                            this.LockPrices = (LockPricesTypes)Enum.Parse(typeof(LockPricesTypes), childNode.InnerText);
                            break;
                        default:
                            break;
                    }
                }
            }
        }

        /// <summary>
        /// This overload of LoadSerialization deserializes an XML node formatted as:
        /// <![CDATA[<PriceChanges> <MarkupPercentage> ??? </MarkupPercentage> ...]]>
        /// </summary>
        public void LoadSerialization(string serializedData)
        {
            // The whole string must be one well-formed XML document, or LoadXml throws. Only the
            // document element is passed on, so output from GetSerialization can be loaded here
            // directly.
            XmlDocument document = new XmlDocument();
            document.LoadXml(serializedData);
            LoadSerialization(document.DocumentElement);
        }

        /// <summary>
        /// Utilizes the set Markup Types to Markup the setup charge that is
        /// passed in the argument.
        /// </summary>
        public bool ApplyChangesToSetupCharge(SetupCharge setupCharge, MarkupTypes markupType)
        {
            bool results = false;

            try
            {
                // Three steps run in order: customer fields, then common dealer fields, then
                // dealer price and markup through the general-item path with cumulative markups.
                // Any exception in these steps is caught and turned into false, and fields already
                // written by earlier steps stay written on the setup charge.
                if (this.HaveChanges())
                {
                    results = true;

                    //apply customer changes. These do not need the LockPricing lock or the 
                    //readOnly lock for LineItems.
                    results = this.ApplyCustomerPriceChanges(setupCharge);

                    //apply changes on the dealer side as usual.
                    results |= this.ApplyChangesToCommonDealerFields(setupCharge);

                    // The setup charge goes into SCWithDealerPriceChange only when the dealer
                    // price or markup step changed something. Changes made only by the customer or
                    // common dealer steps do not record it.
                    if (this.ApplyDealerPriceChangesToGeneralItem(
                        setupCharge, markupType, true))
                    {
                        this.SCWithDealerPriceChange.Add(setupCharge);

                        results = true;
                    }
                }
            }
            catch
            {
                results = false;
            }

            return results;
        }
        #endregion

        /// <summary>
        /// This method should not be called individually, it is primarily used by 
        /// other Global PriceChanges methods.
        /// </summary>
        /// <returns>False if there are no changes to apply.</returns>
        public bool ApplyCustomerPriceChanges(IPriceFields priceItem)
        {
            bool results = false;

            // Returns true whenever HaveChanges is true, even when only dealer fields are set and
            // nothing on priceItem is touched. The result says the change set is non-empty, not
            // that this item changed.
            if (HaveChanges())
            {
                if (this.MarkupAmt != null)
                {
                    // The float reaches double through its string form. So 1.1f becomes 1.1 rather
                    // than 1.100000023841858, the value a direct widening cast would give.
                    // FreightAmt and LaborAmt take the same string round trip.
                    priceItem.MarkupAmt = double.Parse(this.MarkupAmt.Value.ToString());
                }

                if (this.MarkupPercentage != null)
                {
                    priceItem.MarkupPct = double.Parse(this.MarkupPercentage.Value.ToString());
                }                

                if (this.FreightAmt != null)
                {
                    priceItem.FreightCharge = double.Parse(this.FreightAmt.Value.ToString());
                }                

                if (this.FreightPct != null)
                {
                    // FreightPct and LaborPct are assigned directly, without the string round trip
                    // used for the markup and amount fields.
                    priceItem.FreightPct = this.FreightPct.Value;
                }                

                if (this.LaborAmt != null)
                {
                    priceItem.LaborBucketAmt = double.Parse(this.LaborAmt.Value.ToString());
                }                

                if (this.LaborPct != null)
                {
                    priceItem.LaborBucketPct = this.LaborPct.Value;
                }            

                // The customer taxable flag is skipped when the item has locked it. Yes sets true,
                // No sets false, and NoChange leaves it alone.
                if (!priceItem.CustomerTaxableLocked && this.CustomerIsTaxable != TaxExemptChanges.NoChange)
                {
                    priceItem.CustomerIsTaxable = (this.CustomerIsTaxable == TaxExemptChanges.Yes) ? true : false;
                }                

                if (this.FreightTaxable != null)
                {
                    priceItem.FreightTaxable = this.FreightTaxable.Value;
                }                

                if (this.LaborTaxable != null)
                {
                    priceItem.LaborTaxable= this.LaborTaxable.Value;
                }                

                if (this.Tax1 != null)
                {
                    priceItem.Tax1 = this.Tax1.Value;
                }                

                if (this.Tax2 != null)
                {
                    priceItem.Tax2 = this.Tax2.Value;
                }

                if (this.TwoStepMarkupAmt != null)
                {
                    priceItem.TwoStepMarkupAmt = this.TwoStepMarkupAmt.Value;
                }

                if (this.TwoStepMarkupPercentage != null)
                {
                    priceItem.TwoStepMarkupPct = this.TwoStepMarkupPercentage.Value;
                }

                // Retention is set through the item's SetRetentionPercentage method rather than a
                // property assignment.
                if (this.RetentionPct != null)
                {
                    priceItem.SetRetentionPercentage(this.RetentionPct.Value);
                }

                // Only line items take a pricing option. For any other IPriceFields the value is
                // ignored.
                if (this.CustomerPricingOption != null && priceItem is clsLineItem)
                {
                    (priceItem as clsLineItem).CustomerPricingOption = this.CustomerPricingOption.Value;
                }

                results = true;
            }

            return results;
        }

        /// <summary>
        /// Used when the PriceChanges are called to change the Quote
        /// </summary>
        public void ApplyCustomerPriceChangesToCharges(ChargeList installCharges, 
            UserContexts userContext, MarkupTypes markupType, bool applyMarkups)
        {
            // A null list means there is nothing to do.
            if (installCharges == null)
            {
                return;
            }

            foreach (Charge priceItem in installCharges)
            {
                // Deleted charges and charges belonging to another user context are skipped.
                if (!priceItem.Deleted && priceItem.UserContext == userContext)
                {
                    int summter;
                    // summter flips the sign of the markup values for discounts. With
                    // MarkupTypes.Discount and MarkupPercentage 10, MarkupPct becomes -10; any
                    // other markup type keeps +10.
                    if (markupType == MarkupTypes.Discount)
                    {
                        summter = -1;
                    }
                    else
                    {
                        summter = 1;
                    }

                    // ApplyMarkups is set on every matching charge, even when this change set
                    // holds no markup value.
                    priceItem.ApplyMarkups = applyMarkups;

                    if (this.MarkupAmt != null)
                    {
                        priceItem.MarkupAmt = this.MarkupAmt.Value * summter;
                    }

                    if (this.MarkupPercentage != null)
                    {
                        priceItem.MarkupPct = this.MarkupPercentage.Value * summter;
                    }

                    // Customer taxes are copied only onto charges already marked customer-taxable.
                    // This method never changes CustomerIsTaxable itself.
                    if (priceItem.CustomerIsTaxable)
                    {
                        if (this.Tax1 != null)
                        {
                            priceItem.Tax1 = this.Tax1.Value;
                        }
                        if (this.Tax2 != null)
                        {
                            priceItem.Tax2 = this.Tax2.Value;
                        }
                    }

                    // Every matching charge is marked Dirty, whether or not any of its values
                    // changed.
                    priceItem.Dirty = true;                    
                }
            }
        }

        /// <summary>
        /// Used when the PriceChanges are called to change the Quote
        /// </summary>
        public void ApplyDealerPriceChangesToCharges(ChargeList installCharges,
            UserContexts userContext, MarkupTypes markupType, bool applyDealerMarkups)
        {
            if (installCharges == null)
            {
                return;
            }

            foreach (Charge priceItem in installCharges)
            {
                if (!priceItem.Deleted && priceItem.UserContext == userContext)
                {
                    int summter;
                    if (markupType == MarkupTypes.Discount)
                    {
                        summter = -1;
                    }
                    else
                    {
                        summter = 1;
                    }

                    // Mirrors the customer charge method for dealer markups, with the same sign
                    // flip for discounts. For example, DealerMarkupAmt 5 with a Discount type
                    // becomes -5.
                    priceItem.ApplyDealerMarkups = applyDealerMarkups;

                    if (this.DealerMarkupAmt != null)
                    {
                        priceItem.DealerMarkupAmt = this.DealerMarkupAmt.Value * summter;
                    }

                    if (this.DealerMarkupPercentage != null)
                    {
                        priceItem.DealerMarkupPct = this.DealerMarkupPercentage.Value * summter;
                    }

                    // Dealer taxes go to Tax3 and Tax4 divided by 100, so DealerTax1 8.25 becomes
                    // 0.0825. ApplyChangesToCommonDealerFields copies the same value onto Tax3
                    // unchanged. Only charges already dealer-taxable receive the taxes.
                    if (priceItem.DealerIsTaxable == true)
                    {
                        if (this.DealerTax1 != null)
                        {
                            priceItem.Tax3 = this.DealerTax1.Value / 100;
                        }
                        if (this.DealerTax2 != null)
                        {
                            priceItem.Tax4 = this.DealerTax2.Value / 100;
                        }
                    }

                    priceItem.Dirty = true;
                }
            }
        }

        /// <summary>
        /// This method should not be called individually, it is primarily used by 
        /// other Global PriceChanges methods.
        /// </summary>
        public bool ApplyChangesToDealerFields(IPriceFields priceItem, MarkupTypes markupType, 
            bool applyDealerMarkupsCumulatively, bool applyDealerMarkupsEvenThoughOverriddenDealerPrice,
            PriceModOverrideType modType = PriceModOverrideType.Unknown, float? quoteDiscount = null,
            bool canUpdateQuoteDiscount = false, bool quoteDiscountIncludesUserEnteredParts = false)
        {
            bool results = false;

            // Common dealer fields are applied to every item. Line items then take the
            // Pricing-based path, which checks ManufacturerPricingLocked and passes on the
            // quote-discount arguments. Any other item takes the general path, which uses only
            // markupType and the cumulative flag. The result is true if either step wrote
            // anything.
            if (this.HaveChanges())
            {
                results = this.ApplyChangesToCommonDealerFields(priceItem);

                if (priceItem is clsLineItem)
                {
                    results |= this.ApplyDealerPriceChangesToLineItem(priceItem as clsLineItem, markupType,
                        applyDealerMarkupsCumulatively, applyDealerMarkupsEvenThoughOverriddenDealerPrice,
                        modType, quoteDiscount, canUpdateQuoteDiscount, quoteDiscountIncludesUserEnteredParts);
                }
                else
                {
                    results |= this.ApplyDealerPriceChangesToGeneralItem(
                        priceItem, markupType, applyDealerMarkupsCumulatively);
                }
            }

            return results;
        }

        /// <summary>
        /// Copies the dealer taxable flag, dealer taxes, and dealer shipping, handling and misc
        /// charges with their taxable types onto priceItem. Returns true if any of them was
        /// written. ManufacturerPricingLocked is not checked here, so these fields reach line items
        /// even when the line-item price path is skipped.
        /// </summary>
        private bool ApplyChangesToCommonDealerFields(IPriceFields priceItem)
        {
            bool results = false;

            // An item with DealerTaxableLocked keeps its flag for both Yes and No.
            if (this.DealerIsTaxable == TaxExemptChanges.Yes && !priceItem.DealerTaxableLocked)
            {
                priceItem.DealerIsTaxable = true;
                results = true;
            }
            else if (this.DealerIsTaxable == TaxExemptChanges.No && !priceItem.DealerTaxableLocked)
            {
                priceItem.DealerIsTaxable = false;
                results = true;
            }

            // A null or negative value fails this check, so null or -1 leaves the item's value in
            // place, while 0 sets it to zero. The same rule holds for Tax4 and the three dealer
            // charges below.
            if (this.DealerTax1 != null && this.DealerTax1 >= 0)
            {
                priceItem.Tax3 = this.DealerTax1.Value;
                results = true;
            }

            if (this.DealerTax2 != null && this.DealerTax2 >= 0)
            {
                priceItem.Tax4 = this.DealerTax2.Value;
                results = true;
            }

            if (this.DealerShippingCharge != null && this.DealerShippingCharge >= 0)
            {
                priceItem.DealerFreight = this.DealerShippingCharge.Value;
                results = true;
            }

            if (this.DealerHandlingCharge != null && this.DealerHandlingCharge >= 0)
            {
                priceItem.DealerHandling = this.DealerHandlingCharge.Value;
                results = true;
            }

            if (this.DealerMiscCharge != null && this.DealerMiscCharge >= 0)
            {
                priceItem.DealerMisc = this.DealerMiscCharge.Value;
                results = true;
            }

            // The taxable-type fields have no lock or range check. Any set value is copied.
            if (this.DealerShippingTaxable != null)
            {
                priceItem.DealerFreightTaxable = this.DealerShippingTaxable.Value;
                results = true;
            }

            if (this.DealerHandlingTaxable != null)
            {
                priceItem.DealerHandlingTaxable = this.DealerHandlingTaxable.Value;
                results = true;
            }

            if (this.DealerMiscTaxable != null)
            {
                priceItem.DealerMiscTaxable = this.DealerMiscTaxable.Value;
                results = true;
            }

            return results;
        }

        private bool ApplyDealerPriceChangesToLineItem(clsLineItem priceItem, MarkupTypes markupType, 
            bool applyDealerMarkupsCumulatively, bool applyDealerMarkupsEvenThoughOverriddenDealerPrice,
            PriceModOverrideType modType = PriceModOverrideType.Unknown, float? quoteDiscount = null,
            bool canUpdateQuoteDiscount = false, bool quoteDiscountIncludesUserEnteredParts = false)
        {
            bool results = false;

            // A line item with ManufacturerPricingLocked gets no dealer price, discount or markup
            // change, and the method returns false for it.
            if (!priceItem.ManufacturerPricingLocked)
            {
                //The dealer Price Cannot be less then Zero.
                if (this.DealerPrice != null && this.DealerPrice >= 0)
                {
                    // A negative DealerPrice is ignored. Otherwise the price and the
                    // quote-discount arguments go to Pricing.ApplyDealerPriceOverride.
                    results = Pricing.ApplyDealerPriceOverride(priceItem, this.DealerPrice,
                        quoteDiscount, canUpdateQuoteDiscount, quoteDiscountIncludesUserEnteredParts);
                }

                // DealerDiscount has no range check on this path. The general-item path, by
                // contrast, ignores negative discounts.
                if (this.DealerDiscount != null)
                {
                    results |= Pricing.ApplyDealerDiscountOverride(priceItem, this.DealerDiscount, 
                        applyDealerMarkupsEvenThoughOverriddenDealerPrice, modType, 
                        quoteDiscount, canUpdateQuoteDiscount, quoteDiscountIncludesUserEnteredParts);
                }
                                
                // Markups run after the price and discount overrides, on the same item object
                // those steps modified. The float values are widened to double?, and null stays
                // null.
                if (this.DealerMarkupPercentage != null || this.DealerMarkupAmt != null)
                {
                    results |= Pricing.ApplyDealerMarkups(priceItem, markupType,
                        this.DealerMarkupPercentage == null ? null : (double?)this.DealerMarkupPercentage, 
                        this.DealerMarkupAmt == null ? null : (double?)this.DealerMarkupAmt, applyDealerMarkupsCumulatively, 
                        applyDealerMarkupsEvenThoughOverriddenDealerPrice,
                        quoteDiscount, canUpdateQuoteDiscount, quoteDiscountIncludesUserEnteredParts);
                }

                // The item is recorded only when some step reported a change. List.Add keeps
                // duplicates, so applying changes to the same item twice records it twice.
                if (results)
                {
                    this.LIsWithDealerPriceChange.Add(priceItem);
                }
            }

            return results;
        }

        private bool ApplyDealerPriceChangesToGeneralItem(IPriceFields priceItem, MarkupTypes markupType, 
            bool applyDealerMarkupsCumulatively)
        {
            bool results = false;

            // The discount is a percentage taken off ListPrice. For example, ListPrice 200 with
            // DealerDiscount 15 gives 200 - 200 * 0.15 = 170. Negative discounts are ignored.
            if (this.DealerDiscount != null && this.DealerDiscount >= 0)
            {
                priceItem.DealerPrice = 
                    (priceItem.ListPrice - ((priceItem.ListPrice * (this.DealerDiscount.Value / 100d))));
                results = true;
            }

            // An explicit DealerPrice is applied after the discount, so it wins when both are set.
            // In the example above, a DealerPrice of 180 replaces 170.
            if (this.DealerPrice != null && this.DealerPrice >= 0)
            {
                priceItem.DealerPrice = this.DealerPrice.Value;
                results = true;
            }

            if (this.DealerMarkupPercentage != null || this.DealerMarkupAmt != null)
            {
                // Markups are computed last, from the item as it now stands. The returned tuple
                // holds the new dealer price, markup percentage and markup amount in that order,
                // and all three overwrite the item's values.
                Tuple<double, double, double> newDealerValues =
                    Pricing.CalculateNewDealerMarkupValues(priceItem, markupType,
                    this.DealerMarkupPercentage == null ? null : (double?)this.DealerMarkupPercentage,
                    this.DealerMarkupAmt == null ? null : (double?)this.DealerMarkupAmt, applyDealerMarkupsCumulatively);

                priceItem.DealerPrice = newDealerValues.Item1;
                priceItem.DealerMarkupPct = newDealerValues.Item2;
                priceItem.DealerMarkupAmt = newDealerValues.Item3;

                results = true;
            }

            return results;
        }        
        #endregion
    }
    #endregion
}
