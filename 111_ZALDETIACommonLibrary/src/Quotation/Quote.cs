/*
 * Selects tiered pricing promotions for a brand on a quotation and manages a quote's A/B test
 * codes, encoding downgrade and line-item queries, alongside small total, list and audit types.
 * The threshold helpers filter CustomerPriceItems by brand, the Tiered flag and a quantity or
 * extended-price threshold. GetBestTieredPromotion then prices each candidate with the calculator
 * for its discount type and keeps the one whose savings beat the brand's current savings.
 * BrandTotal carries the quantity and list and customer prices that drive those tests. The audit
 * class writes and reads its fields in a fixed, versioned binary order.
 */
namespace ZALDETIA.CommonLibrary.Quotation
{
    using ZALDETIA.CommonLibrary.ABTesting;
    using WeltaRia.WebCommon;
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.Data.SqlClient;
    using System.Runtime.InteropServices;

    public partial class clsQuotation : WELLERIABinarySerialization
    {
        public bool DoesTieredPricingExistForBrand(int brandID, CustomerPriceItem.TieredThresholdTypes thresholdType)
        {
            // Scans every price item and stops at the first one for the brand that carries the
            // Tiered flag with the requested threshold type; an empty CustomerPriceItems gives
            // false.
            bool result = false;

            foreach (CustomerPriceItem custPriceItem in CustomerPriceItems)
            {
                // Tiered is tested as a bit flag, so an item that also carries other type flags
                // still matches.
                if (custPriceItem.BrandID == brandID &&
                    (custPriceItem.Type & CustomerPriceItem.Types.Tiered) == CustomerPriceItem.Types.Tiered
                    && custPriceItem.TieredThresholdType == thresholdType)
                {
                    result = true;
                    break;
                }
            }
            
            return result;
        }

        /// <summary>
        /// Returns the quantity-threshold tiered items reached by quantityTotal that share the
        /// smallest qualifying threshold, so several promotions can come back together when they
        /// tie on that threshold.
        /// </summary>
        private CustomerPriceItemList GetTieredCustomerPriceItemForThreshold(int brandID, int quantityTotal)
        {
            CustomerPriceItemList results = new CustomerPriceItemList();
            double bestThreshold = 0;

            foreach (CustomerPriceItem custPriceItem in CustomerPriceItems)
            {
                // The free units of an additional-units promotion add to the quantity total for
                // that promotion's own threshold test only.
                int itemQuantityTotal = quantityTotal;
                if (custPriceItem.BrandID == brandID && custPriceItem.TieredDiscountType == CustomerPriceItem.TieredDiscountTypes.AdditionalUnits)
                {
                    // Example: quantityTotal 8 with 2 free units gives 10, so a promotion at
                    // threshold 10 qualifies while the shared quantityTotal stays 8 for the next
                    // item.
                    itemQuantityTotal = quantityTotal + Convert.ToInt32(custPriceItem.TieredDiscountValue);
                }

                if (custPriceItem.BrandID == brandID &&
                    (custPriceItem.Type & CustomerPriceItem.Types.Tiered) == CustomerPriceItem.Types.Tiered
                    && custPriceItem.TieredThresholdType == CustomerPriceItem.TieredThresholdTypes.Quantity
                    && custPriceItem.TieredThresholdValue <= itemQuantityTotal)
                {
                    results.Add(custPriceItem);
                    // A bestThreshold of 0 means nothing has qualified yet; after that, only a
                    // smaller threshold replaces it, so thresholds 5 and 10 reached by a total of
                    // 12 leave 5.
                    if (bestThreshold == 0 || custPriceItem.TieredThresholdValue < bestThreshold)
                    {
                        bestThreshold = custPriceItem.TieredThresholdValue;
                    }
                }
            }

            //Keep only the promotions at the best threshold
            CustomerPriceItemList results2 = new CustomerPriceItemList();
            // Second pass over the qualifying items; with thresholds 5, 5 and 10 qualifying, the
            // two items at 5 are returned.
            foreach (CustomerPriceItem custPriceItem in results)
            {
                if (custPriceItem.TieredThresholdValue == bestThreshold)
                {
                    results2.Add(custPriceItem);
                }
            }
            return results2;
        }

        /// <summary>
        /// Collects every tiered item for the brand whose threshold is reached, testing
        /// extended-price thresholds against the list price and quantity thresholds against the
        /// quantity; the returned list holds all of them, not only those at the lowest threshold.
        /// </summary>
        private CustomerPriceItemList GetTieredCustomerPriceItemForThreshold(int brandID, BrandTotal brandTotal)
        {
            CustomerPriceItemList results = new CustomerPriceItemList();
            double bestThreshold = 0;

            foreach (CustomerPriceItem custPriceItem in CustomerPriceItems)
            {
                // Extended-price thresholds compare with CustomerListPrice, the pre-discount
                // total, so an existing discount does not push a brand below its threshold.
                if (custPriceItem.BrandID == brandID &&
                    (custPriceItem.Type & CustomerPriceItem.Types.Tiered) == CustomerPriceItem.Types.Tiered 
                    && custPriceItem.TieredThresholdType == CustomerPriceItem.TieredThresholdTypes.ExtendedPrice
                    && custPriceItem.TieredThresholdValue <= brandTotal.CustomerListPrice)
                {
                    results.Add(custPriceItem);
                    if (bestThreshold == 0 || custPriceItem.TieredThresholdValue < bestThreshold)
                    {
                        bestThreshold = custPriceItem.TieredThresholdValue;
                    }
                }
            }

            bestThreshold = 0;
            foreach (CustomerPriceItem custPriceItem in CustomerPriceItems)
            {
                if (custPriceItem.BrandID == brandID &&
                    (custPriceItem.Type & CustomerPriceItem.Types.Tiered) == CustomerPriceItem.Types.Tiered
                    && custPriceItem.TieredThresholdType == CustomerPriceItem.TieredThresholdTypes.Quantity
                    && custPriceItem.TieredThresholdValue <= brandTotal.Quantity)
                {
                    //Additional Units
                    bool applyTotal = true;
                    // An additional-units promotion counts only if the brand quantity already
                    // covers the threshold plus the free units: threshold 10 with 2 free units
                    // needs a quantity of 12, so 11 excludes it.
                    if(custPriceItem.TieredDiscountType == CustomerPriceItem.TieredDiscountTypes.AdditionalUnits && custPriceItem.TieredThresholdValue + custPriceItem.TieredDiscountValue > brandTotal.Quantity)
                    {
                        applyTotal = false;
                    }

                    if(applyTotal)
                    { 
                        results.Add(custPriceItem);
                        if (bestThreshold == 0 || custPriceItem.TieredThresholdValue < bestThreshold)
                        {
                            bestThreshold = custPriceItem.TieredThresholdValue;
                        }
                    }
                }
            }
            return results;
        }

        /// <summary>
        /// Uses the quote's own LineItemMasters for the upgrade and additional-units calculations.
        /// </summary>
        public CustomerPriceItem GetBestTieredPromotion(int brandID, BrandTotal currentTotal)
        {
            return GetBestTieredPromotion(brandID, currentTotal, LineItemMasters);
        }

        //These total will contain the base discount
        public CustomerPriceItem GetBestTieredPromotion(int brandID, BrandTotal currentTotal, LineItemMasterList lineItemMasters)
        {
            CustomerPriceItem bestPromotion = null;
            // Starting from the existing savings makes a promotion win only when it improves on
            // the base discount: with a list price of 1000 and a customer price of 900, a
            // promotion must save more than 100.
            double bestPromotionSavings = currentTotal.Savings;
            LineItemMasterList localLineItemMasters = lineItemMasters;
            // A null list falls back to the quote's own line item masters.
            if (localLineItemMasters == null)
                localLineItemMasters = LineItemMasters;

            // Candidates come from the extended-price and quantity threshold helper, so both
            // threshold kinds compete here.
            CustomerPriceItemList possiblePromos = GetTieredCustomerPriceItemForThreshold(brandID,currentTotal);
            foreach (CustomerPriceItem custPriceItem in possiblePromos)
            {
                double tempSavings = 0;
                // Each discount type has its own calculator; multiplier savings are based on the
                // list price alone, while amount, upgrade and additional-units savings also
                // receive the brand total or the line items.
                switch (custPriceItem.TieredDiscountType)
                {
                    case CustomerPriceItem.TieredDiscountTypes.Multiplier:            
                        tempSavings = custPriceItem.CalculateTieredMultiplierSavings(currentTotal.CustomerListPrice);
                        break;

                    case CustomerPriceItem.TieredDiscountTypes.Amount:          
                        tempSavings = custPriceItem.CalculateTieredAmountSavings(currentTotal);
                        break;

                    case CustomerPriceItem.TieredDiscountTypes.UpgradeItem:
                        tempSavings = custPriceItem.CalculateTieredUpgradeItemSavings(brandID, localLineItemMasters);
                        break;
              
                    case CustomerPriceItem.TieredDiscountTypes.AdditionalUnits:
                        tempSavings = custPriceItem.CalculateTieredAdditionalUnitsSavings(brandID, currentTotal, localLineItemMasters);
                        break;

                    default:
                        // A discount type not listed here counts as zero savings.
                        tempSavings = 0;
                        break;
                }

                // The strict comparison keeps the first of several candidates with equal savings.
                if (tempSavings > bestPromotionSavings)
                {
                    bestPromotionSavings = tempSavings;
                    bestPromotion = custPriceItem;
                }
            }

            return bestPromotion;
        }

        /// <summary>
        /// Groups the quote's line item masters by BrandID, keeping their order within each brand;
        /// an empty quote gives an empty dictionary.
        /// </summary>
        public Dictionary<int, LineItemMasterList> GetLineItemMastersByBrands()
        {
            Dictionary<int, LineItemMasterList> BrandsToLIMs = new Dictionary<int, LineItemMasterList>();
            foreach (clsLineItemMaster lineItemMaster in LineItemMasters)
            {   
                if (BrandsToLIMs.ContainsKey(lineItemMaster.BrandID) == true)
                {
                    BrandsToLIMs[lineItemMaster.BrandID].Add(lineItemMaster);
                }
                else
                {
                    // The first master seen for a brand creates that brand's list before being
                    // added.
                    BrandsToLIMs.Add(lineItemMaster.BrandID, new LineItemMasterList());
                    BrandsToLIMs[lineItemMaster.BrandID].Add(lineItemMaster);
                }
            }
            return BrandsToLIMs;
        }

        public delegate void OnQuoteSetDirtyHandler(bool heavy, clsQuotation quote);

        /// <summary>
        /// Only this class can replace the collection; outside callers change it through the reset
        /// and set methods.
        /// </summary>
        public ABTestCodeCollection TestCodes
        {
            get;
            private set;
        }

        public void ResetTestCodesForAlternate()
        {
            // Replaces the collection with the clone it builds for an alternate quote, so the old
            // collection is no longer referenced by this quote.
            TestCodes = TestCodes.CloneForAlternate();
        }

        public void ResetTestCodesForCopy()
        {
            TestCodes = TestCodes.CloneForCopy();
        }

        /// <summary>
        /// Applies codes only to a quote with none yet; a second call after codes were added throws
        /// rather than merging.
        /// </summary>
        public void SetTestCodes(ABTestCodeCollection codes)
        {
            if (TestCodes.Count > 0)
                throw new Exception("Quote already has test codes applied.");

            foreach (ABTestCode code in codes)
            {
                TestCodes.AddTestCode(code);
            }
        }

        // Any quote that the sales user may have touched, submitted means that they consider it submitted.
        public bool ConsiderSubmittedForTouchQuote()
        {
            // True once the quote has any status other than None or any nonzero workflow queue
            // status.
            return (this.Status != QuoteStatus.None || this.WorkflowQueueQuoteStatus != 0);
        }

        /// <summary>
        /// True as soon as any line under any master has at least one line color.
        /// </summary>
        public bool LinesHaveColor()
        {
            bool result = false;
            foreach (clsLineItemMaster lim in LineItemMasters)
            {
                foreach (clsLineItem line in lim.LineItems)
                {
                    if (line.LineColors.Count > 0)
                    {
                        result = true;
                        break;
                    }
                }
                // The inner break leaves only the line loop, so the flag is checked here to stop
                // the master loop as well.
                if (result == true)
                {
                    break;
                }
            }

            return result;
        }

        #region Zip
        /// <summary>
        /// Downgrade all fields to default encoding if the fields were previously stored in UTF-8.
        /// </summary>
        public void DowngradeToUseDefaultEncoding()
        {
            // Null or empty byte arrays are left alone; otherwise the quote's question values are
            // converted and each line item master converts its own fields.
            if (this.m_btNewQuoteQuestionValues != null && this.m_btNewQuoteQuestionValues.Length > 0)
                this.m_btNewQuoteQuestionValues = Zip.GetDowngradedDefaultEncodingBinaryData(this.m_btNewQuoteQuestionValues);
            if (this.LineItemMasters != null && this.LineItemMasters.Count > 0)
            {
                foreach (clsLineItemMaster lim in this.LineItemMasters)
                    lim.DowngradeToUseDefaultEncoding();
            }
        }
        #endregion Zip

        public int GetLongestLineItemLeadTime()
        {
            // The uncanceled lines are produced lazily, so they are read from LineItemMasters
            // while the lead time calculation enumerates them.
            return LeadTimeStatic.GetLongestLeadTime(GetTopLevelUncanceledLineItems());
        }

        private IEnumerable<clsLineItem> GetTopLevelUncanceledLineItems()
        {
            // Walks the LineItems of each master in order and leaves out only lines whose Canceled
            // value is CanceledStatus.True.
            foreach (clsLineItemMaster lim in this.LineItemMasters)
            {
                foreach (clsLineItem li in lim.LineItems)
                {
                    if (li.Canceled != CanceledStatus.True)
                    {
                        yield return li;
                    }
                }
            }
        }

        /// <summary>
        /// True when some line has ProductionStatus.None and one of four configurator types: none,
        /// custom line item, part or non-configured part.
        /// </summary>
        public bool HasLinesNotInProduction()
        {
            bool result = false;
            foreach (clsLineItemMaster lim in this.LineItemMasters)
            {
                foreach (clsLineItem line in lim.LineItems)
                {
                    if (line.productionStatus == ProductionStatus.None)
                    {
                        if (line.ConfiguratorType == ConfiguratorTypes.NoConfigurator ||
                            line.ConfiguratorType == ConfiguratorTypes.CustomLineItem || line.ConfiguratorType == ConfiguratorTypes.Part ||
                            line.ConfiguratorType == ConfiguratorTypes.NonConfigPart)
                        {
                            result = true;
                            // This break leaves only the inner loop; later masters are still
                            // scanned, but the result cannot go back to false.
                            break;
                        }
                    }
                }
            }
            return result;
        }
    }

    public class QuotationList : WELLERIABinarySerializationList<clsQuotation>
    {
        /// <summary>
        /// Version written by the base list serializer for this list; QuotationList declares
        /// clsQuotation as its child type for that serializer.
        /// </summary>
        private const short m_iBinarySerializeVersion = 1;
        protected override short BinarySerializeVersion
        {
            get
            {
                return m_iBinarySerializeVersion;
            }
        }
        protected override Type ChildObjectType
        {
            get
            {
                return typeof(clsQuotation);
            }
        }
    }

    /// <summary>
    /// Holds a brand's quantity and its list and customer price totals, which the tiered promotion
    /// tests compare against thresholds.
    /// </summary>
    public class BrandTotal
    {
        public BrandTotal()
        {
            Quantity = 0;
            CustomerListPrice = 0;
            CustomerPrice = 0;
        }

        public BrandTotal(float quantity, double customerListPrice,double customerPrice)
        {
            Quantity = quantity;
            CustomerListPrice = customerListPrice;
            CustomerPrice = customerPrice;
        }

        public float Quantity { get; set; }
        public  double CustomerListPrice { get; set; }
        public double CustomerPrice { get; set; }

        /// <summary>
        /// Discount already given: a list price of 1000 and a customer price of 900 give 100, and a
        /// customer price above list gives a negative value.
        /// </summary>
        public double Savings
        {
            get
            {
                return CustomerListPrice - CustomerPrice;
            }
        }
    }

    /// <summary>
    /// Keys are integers, matching the integer brandID used throughout the promotion lookups.
    /// </summary>
    public class BrandTotalList :  System.Collections.Generic.Dictionary<int, BrandTotal>
    {
    }

    public class LineItemMasterLimitedList : System.Collections.Generic.List<LineItemMasterLimited>
    {
    }

    /// <summary>
    /// Holds only a line item master's ID and line number.
    /// </summary>
    public class LineItemMasterLimited
    {
        private Guid m_gLineItemMasterID;

        private int m_iLineNumber;

        public Guid LineItemMasterID
        {
            get
            {
                return m_gLineItemMasterID;
            }
            set
            {
                m_gLineItemMasterID = value;
            }
        }

        public int LineNumber
        {
            get
            {
                return m_iLineNumber;
            }
            set
            {
                m_iLineNumber = value;
            }
        }

        /// <summary>
        /// Displays only the line number, not the master ID.
        /// </summary>
        public override string ToString()
        {
            return LineNumber.ToString();
        }
    }

    public class LineItemMasterHashCodeAuditList : WELLERIABinarySerializationList<LineItemMasterHashCodeAudit>
    {
        private const short m_iBinarySerializeVersion = 1;
        protected override short BinarySerializeVersion
        {
            get
            {
                return m_iBinarySerializeVersion;
            }
        }
        protected override Type ChildObjectType
        {
            get
            {
                return typeof(LineItemMasterHashCodeAudit);
            }
        }
    }

    /// <summary>
    /// Records a hash code with an ID, a date and a note, and serializes them in a versioned binary
    /// layout.
    /// </summary>
    public class LineItemMasterHashCodeAudit : WELLERIABinarySerialization
    {
        private int m_ID;
        private String m_sHashCode;
        private DateTime m_dtDate;
        private String m_sNote;

        private const short m_iBinarySerializeVersion = 1;
        /// <summary>
        /// Fields are written as date, ID, hash code, then note; LoadBinarySerialization must read
        /// them back in exactly this order.
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.Write(m_dtDate);
            writer.Write(m_ID);
            writer.Write(m_sHashCode);
            writer.Write(m_sNote);
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            // Data written under any other version throws, so changing the field layout needs a
            // new version number here and in the writer.
            if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
            {
                throw new Exception(SerializationReader.GetVersionMismatchMessage());
            }
            else
            {
                m_dtDate = reader.ReadDateTime();
                m_ID = reader.ReadInt32();
                m_sHashCode = reader.ReadString();
                m_sNote = reader.ReadString();
                
                // A reader supplied by a parent is left open, since the parent still reads its own
                // data after this object; only a standalone load closes it.
                if (!CalledFromParent)
                {
                    reader.Close();
                }
            }
        }

        public int ID
        {
            get
            {
                return m_ID;
            }
            set
            {
                m_ID = value;
            }
        }
        public String HashCode
        {
            get
            {
                return m_sHashCode;
            }
            set
            {
                m_sHashCode = value;
            }
        }
        public DateTime Date
        {
            get
            {
                return m_dtDate;
            }
            set
            {
                m_dtDate = value;
            }
        }
        public String Note
        {
            get
            {
                return m_sNote;
            }
            set
            {
                m_sNote = value;
            }
        }
    }
}
