using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml.Serialization;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary.Quotation
{
    public partial class clsQuotation : WELLERIABinarySerialization
    {
        /// <summary>
        /// Returns the distinct set of Surtax Limits in all manufacturing groups.
        /// </summary>
        public decimal TotalSurtaxLimit
        {
            get
            {
                return this.m_mTotalSurtaxLimit;
            }
            set
            {
                // The limit is rounded to 2 places, with halves going away from zero, only when
                // RoundPricesBeforeStoring is set. For example, 10.125 is stored as 10.13.
                if (RoundPricesBeforeStoring)
                {
                    this.m_mTotalSurtaxLimit = System.Math.Round(value, 2, MidpointRounding.AwayFromZero);
                }
                else
                {
                    this.m_mTotalSurtaxLimit = value;
                }
            }
        }

        /// <summary>
        /// Returns the manufacturing group with the highest surtax rate.
        /// </summary>
        public decimal TotalSurtaxRate
        {
            get
            {
                return this.m_mTotalSurtaxRate;
            }
            set
            {
                // The rate is always rounded to 2 places, with halves going away from zero,
                // whatever the value of RoundPricesBeforeStoring. For example, 0.075 is stored as
                // 0.08.
                this.m_mTotalSurtaxRate = Math.Round(value, 2, MidpointRounding.AwayFromZero);
            }
        }

        public DateTime StartQuoteDate
        {
            get
            {
                // Widens the stored value toward the latest line item start date and writes it
                // back, so the result is the maximum of the stored value and every line item
                // start. Setting a value later than all line items makes the getter keep returning
                // it. With no line items the stored value comes back unchanged.
                foreach (clsLineItemMaster oMaster in LineItemMasters)
                {
                    foreach (clsLineItem oLine in oMaster.LineItems)
                    {
                        if (oLine.StartQuoteDate > this.m_dtStartQuoteDate)
                            m_dtStartQuoteDate = oLine.StartQuoteDate;
                    }
                }
                return m_dtStartQuoteDate;
            }
            set { this.m_dtStartQuoteDate = value; }
        }


        public DateTime StartOrderDate
        {
            get
            {
                // Same widening as StartQuoteDate. The stored start order date only ever moves
                // later on a read.
                foreach (clsLineItemMaster oMaster in LineItemMasters)
                {
                    foreach (clsLineItem oLine in oMaster.LineItems)
                    {
                        if (oLine.StartOrderDate > this.m_dtStartOrderDate)
                            m_dtStartOrderDate = oLine.StartOrderDate;
                    }
                }
                return m_dtStartOrderDate;
            }
            set { this.m_dtStartOrderDate = value; }
        }


        public DateTime StartShipDate
        {
            get
            {
                // Same widening as StartQuoteDate. The stored start ship date only ever moves
                // later on a read.
                foreach (clsLineItemMaster oMaster in LineItemMasters)
                {
                    foreach (clsLineItem oLine in oMaster.LineItems)
                    {
                        if (oLine.StartShipDate > this.m_dtStartShipDate)
                            m_dtStartShipDate = oLine.StartShipDate;
                    }
                }
                return m_dtStartShipDate;
            }
            set { this.m_dtStartShipDate = value; }
        }

        public DateTime StopQuoteDate
        {
            get
            {
                foreach (clsLineItemMaster oMaster in LineItemMasters)
                {
                    foreach (clsLineItem oLine in oMaster.LineItems)
                    {
                        // Narrows toward the earliest line item stop date. DateTime.MinValue in
                        // the stored field means no stop date yet, so the first line item with a
                        // real stop date replaces it. A line item whose stop date is MinValue
                        // is skipped, so it never sets the field back to MinValue.
                        if (oLine.StopQuoteDate != DateTime.MinValue
                            && (oLine.StopQuoteDate < this.m_dtStopQuoteDate || this.m_dtStopQuoteDate == DateTime.MinValue))
                            m_dtStopQuoteDate = oLine.StopQuoteDate;
                    }
                }
                return m_dtStopQuoteDate;
            }
            set { this.m_dtStopQuoteDate = value; }
        }


        public DateTime StopOrderDate
        {
            get
            {
                foreach (clsLineItemMaster oMaster in LineItemMasters)
                {
                    foreach (clsLineItem oLine in oMaster.LineItems)
                    {
                        // Same rule as StopQuoteDate. The earliest line item stop order date is
                        // kept, and MinValue in the field is replaced by the first non-MinValue
                        // line item date. Each read writes the result back into the field.
                        if (oLine.StopOrderDate != DateTime.MinValue
                            && (oLine.StopOrderDate < this.m_dtStopOrderDate || this.m_dtStopOrderDate == DateTime.MinValue))
                            m_dtStopOrderDate = oLine.StopOrderDate;
                    }
                }
                return m_dtStopOrderDate;
            }
            set { this.m_dtStopOrderDate = value; }
        }


        public DateTime StopShipDate
        {
            get
            {
                foreach (clsLineItemMaster oMaster in LineItemMasters)
                {
                    foreach (clsLineItem oLine in oMaster.LineItems)
                    {
                        // Same rule as StopQuoteDate. The earliest line item stop ship date is
                        // kept, and MinValue in the field is replaced by the first non-MinValue
                        // line item date. Each read writes the result back into the field.
                        if (oLine.StopShipDate != DateTime.MinValue
                            && (oLine.StopShipDate < this.m_dtStopShipDate || this.m_dtStopShipDate == DateTime.MinValue))
                            m_dtStopShipDate = oLine.StopShipDate;
                    }
                }
                return m_dtStopShipDate;
            }
            set { this.m_dtStopShipDate = value; }
        }

        public QuoteDiscountTotals QuoteDiscountTotal { get; set; }
        #region Start/Stop Date Methods

        /// <summary>
        /// Computes the total manufacturer price and number of doors and keeps them for use in the configurator.
        /// </summary>
        public void ComputeAggregateValues()
        {
            double dTotalManufacturerPrice;
            int iTotalNumberOfDoors;
            // Stores a snapshot for the configurator. The snapshot goes stale until this method is
            // called again, because TotalManufacturerPriceInConfigurator and
            // TotalNumberOfDoorsInConfigurator only read these fields.
            this.ComputeAggregateValues(out dTotalManufacturerPrice, out iTotalNumberOfDoors);
            m_dPrecalculatedTotalManufacturerPrice = dTotalManufacturerPrice;
            m_iPrecalculatedTotalNumberOfDoors = iTotalNumberOfDoors;
        }

        /// <summary>
        /// Builds a dictionary of keys associating PKVendor names with lists of promotions.
        /// This is intended for providing a listing of promotion names to the client so it can be displayed on the configurator
        /// </summary>
        /// <param name="cpBrandList"></param>
        /// <returns>A dictionary of KVPs(Key=PKVendorBackendName as string, Value=List of Promotions associated with it)</returns>
        public Dictionary<string, AppliedPromotionList> BuildTotalPromotionInformationForConfigurator(CPBrandList cpBrandList, Guid lineItemMasterID)
        {
            Dictionary<string, AppliedPromotionList> aplsByPKVendor = new Dictionary<string, AppliedPromotionList>(); //each pkvendor can have different promotions associated w/ each
            if (this.HasAppliedPromotions()) //only if the quote has any promotions applied at all...
            {
                foreach (clsLineItemMaster oLIM in this.LineItemMasters)
                {
                    // The master matching lineItemMasterID is left out of the totals, together
                    // with any master that has no line items.
                    if (oLIM.LineItemMasterID == lineItemMasterID || oLIM.LineItems == null) continue;
                    CPBrand brand = cpBrandList.Find(cpb => cpb.BrandID == oLIM.BrandID);
                    // When a master has no matching brand, its promotions are grouped under the
                    // empty-string key.
                    string pkVendorBackendName = (brand != null) ? brand.PKVendorBackendName : String.Empty;
                    foreach (clsLineItem oLine in oLIM.LineItems)
                    {
                        BuildDictionaryOfAppliedPromotionsRecursively(oLine, aplsByPKVendor, pkVendorBackendName);
                    }
                }
            }
            return aplsByPKVendor;
        }

        /// <summary>
        /// Skips canceled and deleted line items and their sub charges
        /// </summary>
        internal void BuildDictionaryOfAppliedPromotionsRecursively(clsLineItem lineItem,
                                                                    Dictionary<string, AppliedPromotionList> aplsByPKVendor,
                                                                    string pkVendorBackendName)
        {
            // A canceled or deleted line item is skipped together with all of its sub charges,
            // because the return comes before the recursion.
            if ((lineItem.Canceled == CanceledStatus.True) || (lineItem.Deleted)) return;

            //either add this line items promotions to the dictionary entry for this orgbrand/pkvendor...

            foreach (AppliedPromotion appliedPromotion in lineItem.AppliedPromotions)
            {
                // Promotions are merged by PromotionID within one vendor key. If two lines carry
                // the same promotion with applied counts 2 and 3, a single entry with an applied
                // count of 5 results.
                if (aplsByPKVendor.ContainsKey(pkVendorBackendName))
                {
                    AppliedPromotion same = aplsByPKVendor[pkVendorBackendName].Find(p => p.PromotionID == appliedPromotion.PromotionID);
                    if (same != null)
                    {
                        // Counts are added only into the clone stored in the dictionary. The first
                        // occurrence of each promotion is always cloned, so the line item's own
                        // AppliedPromotion is never changed here.
                        same.AppliedUnitCount += appliedPromotion.AppliedUnitCount;
                        same.QualifyingUnitCount += appliedPromotion.QualifyingUnitCount;
                    }
                    else
                    {
                        aplsByPKVendor[pkVendorBackendName].Add(appliedPromotion.Clone() as AppliedPromotion);//if not there, add it.
                    }
                }
                else
                {
                    aplsByPKVendor.Add(pkVendorBackendName, //otherwise, add a new key for this brand/vendor pair with its own first promotion...
                                       new AppliedPromotionList { appliedPromotion.Clone() as AppliedPromotion });
                }
            }
            //do the same for sub charges, recursively.
            foreach (clsLineItem oLine in lineItem.LineItems)
            {
                BuildDictionaryOfAppliedPromotionsRecursively(oLine, aplsByPKVendor, pkVendorBackendName);
            }
        }

        /// <summary>
        /// Computes some aggregate values for the quote for use in the configurator and in API webservice calls. There is definitely overlap here with SetStartandStopDate in clsQuoteBO and also with methods in clsLineItemMaster, but we really shouldn't assume that the quote passed to us at any point
        /// in the code path has had the QuoteBO SSD routine called on it.  We should definitely assume that our aggregate values weren't computed at other levels as well! Even if we're required to do some unnecessary work, so be it.
        /// In any case this is only recalculated when the cache is invalidated, so it should not be an issue anyway.
        /// </summary>
        /// <param name="dTotalManufacturerPrice">TotalManufacturerPrice summed over mfr groups</param>
        /// <param name="iTotalNumberOfDoors">Number of doors, summed over mfr groups</param>
        /// <remarks></remarks>
        public void ComputeAggregateValues(out double dTotalManufacturerPrice, out int iTotalNumberOfDoors)
        {
            //let's calculate TMP and NOD once so everyone doesn't have to do it!
            dTotalManufacturerPrice = 0;
            iTotalNumberOfDoors = 0;
            if (this.LineItemMasters != null)
            {
                foreach (clsLineItemMaster oLIM in this.LineItemMasters)
                {
                    if (oLIM.LineItems != null)
                    {
                        foreach (clsLineItem oLI in oLIM.LineItems)
                        {
                            // Every line item is summed here, whatever its canceled or deleted
                            // state, and so are door line items.
                            dTotalManufacturerPrice += oLI.ManufacturerExtendedPrice;
                            // Quantity is converted with Convert.ToInt32, which rounds a
                            // fractional quantity to the nearest integer and sends halves to even.
                            // For example, 2.5 becomes 2 and 3.5 becomes 4.
                            if (oLI.IsDoor)
                                iTotalNumberOfDoors += Convert.ToInt32(oLI.Quantity);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// We pass in a list of LineItemMasterIDs to lock, usually the current only one.
        /// If it is null, we set the price locked flags on all the line item masters.
        /// </summary>
        /// <param name="lims">List of LineItemMastersIDs to lock</param>
        /// <param name="locked"></param>
        /// <param name="LockAll"></param>
        public void SetManufacturingPriceLocked(List<Guid> lims, bool locked, bool LockAll)
        {
            // LineItemMasters is enumerated here without a null check, unlike in
            // ComputeAggregateValues.
            foreach (clsLineItemMaster oMaster in this.LineItemMasters)
            {
                // No list, lock all, or the master id is included
                if (lims == null || lims.Contains(oMaster.LineItemMasterID))
                {
                    oMaster.SetManufacturingPriceLocked(locked, LockAll);
                }
            }
        }

        #endregion

        #region Nonserialized Calculated Properties

        public double TotalManufacturerPrice
        {
            get
            {
                // This is recomputed on every read, unlike TotalManufacturerPriceInConfigurator.
                // It follows the same summing rules as ComputeAggregateValues.
                double dTotal = 0;
                if (this.LineItemMasters != null)
                {
                    foreach (clsLineItemMaster oLIM in this.LineItemMasters)
                    {
                        if (oLIM.LineItems != null)
                        {
                            foreach (clsLineItem oLI in oLIM.LineItems)
                            {
                                dTotal += oLI.ManufacturerExtendedPrice;
                            }
                        }
                    }
                }
                return dTotal;
            }
        }

        /// <summary>
        /// Intended for use with the Configurator only.
        /// To track the price before the templater goes in and adds or removes charges.
        /// Only calculated when the cache is invalidated.
        /// </summary>
        public double TotalManufacturerPriceInConfigurator
        {
            get { return this.m_dPrecalculatedTotalManufacturerPrice; }
        }

        /// <summary>
        /// Intended for use with the configurator only.
        /// To track the NOD before the templater goes in and adds or removes charges.
        /// Only set when cache is invalidated
        /// </summary>
        public int TotalNumberOfDoorsInConfigurator
        {
            get { return m_iPrecalculatedTotalNumberOfDoors; }
        }
        #endregion

        #region Quote Level Workflow Tracking
        /// <summary>
        /// Quote level holder - used to store info about the current
        /// workflow step. I very doen't like this being so. I'd much prefer
        /// a stateless quote object and have all workflow tracked at the
        /// line item and charge level. However, the way the existing product
        /// works it is not possible. In some cases we don't have access to
        /// all the line items, and in others, workflow exists at the quote
        /// level with no business logic implications (such as, the quote tracks
        /// its workflow, at which step it is at, and what the next step should
        /// be, but there is nothing in the logic that forces the workflow to
        /// progress in any way shape or form - so it is really only a convenient
        /// bag for storing a number).
        /// </summary>
        public QuoteWFInfo QuoteWFInfo
        {
            get
            {
                return m_oWorkflowInfo;
            }
            set
            {
                m_oWorkflowInfo = value;
            }
        }
        #endregion

        #region Template Information
        /// <summary>
        /// Quote level holder - used to store template information on the quote.
        /// </summary>
        public TemplateInfo TemplateInfo
        {
            get
            {
                return m_oTemplateInfo;
            }
            set
            {
                m_oTemplateInfo = value;
            }
        }
        #endregion

        #region Insurance
        //We need to track our portion of Insurance (paradigm + plus) as only our own members will know it. (not webcommon)
        [DealerXMLExport(false, false, false, "Insurance Charges")]
        public InsuranceChargeList InsuranceCharges
        {
            get { return this.m_lInsuranceCharges; }
            set { this.m_lInsuranceCharges = value; }
        }
        #endregion

        #region Template Helper Methods
        //Added for templatemanager, ie; shipping, when they need to know if this quote was 
        //actually created from a template. Could use null instead and still work, but
        //that's bad form.
        public bool WasCreatedFromTemplate
        {
            get
            {
                bool bResult = false;

                //Simple verification on the template info.
                if (this.TemplateInfo != null && this.TemplateInfo.Template.ID > 0)
                {
                    bResult = true;
                }

                return bResult;
            }
        }
        #endregion

        #region QuoteBill overrides
        //Retention bill date is set by the order bill handler when we figure out that it is time to create the retention bill. It is therefore,
        //in order to avoid timezone weirdness, colocated on the server NOW, not later.
        public DateTime RetentionBillDate
        {
            get { return this.m_dtRetentionBillDate; }
            set { this.m_dtRetentionBillDate = value; }
        }
        #endregion

        #region Shipping
        public Guid ShippingBranchID
        {
            get { return m_ShippingBranchID; }
            set { m_ShippingBranchID = value; }
        }
        #endregion

        #region Cancel / Uncancel Fields
        /// <summary>
        /// May 30, 2013 - resolves AE-50942 - bug with uncancel/cancel history, nondeleted components. If WH Unschedules
        /// with LI uncanceled, we need to revert line item's cancelled status back to Uncanceled instead of the cancelling value,
        /// so the warehouse can reschedule (or alternatively they can do another cancel action).
        /// </summary>
        public CanceledStatus PreviousCancelledStatus
        {
            get { return m_ePreviousCancelledStatus;}
            set { m_ePreviousCancelledStatus = value;}
        }
        #endregion
        #region Token Related Methods

        [DealerXMLExport(false, false, false, "New Quote Question Values Native")]
        public byte[] NewQuoteQuestionValuesNative
        {
            get
            {
                return m_btNewQuoteQuestionValues;
            }
            set { m_btNewQuoteQuestionValues = value; }
        }

        [DealerXMLExport(true, true, true, "New Quote Question Values")]
        public string NewQuoteQuestionValues
        {
            get
            {
                string sData = "";
                // Returns the empty string when no compressed bytes are stored.
                if (m_btNewQuoteQuestionValues != null)
                {
                    sData = Zip.UnZipData(m_btNewQuoteQuestionValues);
                }
                return sData;
            }
            set
            {
                // A null, empty or whitespace-only value is ignored, so the earlier stored bytes
                // stay in place. This setter cannot clear the stored answers. Use
                // NewQuoteQuestionValuesNative to clear them.
                if (value != null && value.Trim().Length > 0)
                {
                    // Only the compressed form is kept. The getter decompresses again on every
                    // read.
                    m_btNewQuoteQuestionValues = Zip.ZipData(value);
                }
            }
        }

        [DealerXMLExport(true, false, false, "Token")]
        public string Token
        {
            get { return m_sToken; }
            set { m_sToken = value; }
        }

        /// <summary>
        /// Makes sure that the quote token matches the token in the line item masters
        /// </summary>
        public void UpdateQuoteToken()
        {
            string sToken = "";
            // The token of the first master that has a non-empty token wins. If no master has one,
            // the quote token becomes the empty string, not null.
            foreach (clsLineItemMaster oLIM in LineItemMasters)
            {
                if (oLIM.Token != null && oLIM.Token.Length > 0)
                {
                    sToken = oLIM.Token;
                    break;
                }
            }
            this.Token = sToken;
        }
        #endregion

        #region Timed Promotion
        [DealerXMLExport(true, false, false, "Promotion ID")]
        public int PromotionID { get; set; }

        /// <summary>
        /// Save Info about Quote Generation
        /// </summary>
        [DealerXMLExport(true, true, true, "TeamMember")]
        public string TeamMember
        {
            get { return m_sTeamMember; }
            set { m_sTeamMember = value; }
        }
        [DealerXMLExport(true, true, true, "CurrencyID")]
        public int CurrencyID
        {
            get { return this.m_iCurrencyID; }
            set { this.m_iCurrencyID = value; }
        }

        [DealerXMLExport(true, false, false, "BrandIDs")]
        public List<int> BrandIDs
        {
            // Built on each read by GetBrandIDs. Nothing is stored, which is why there is no
            // setter.
            get { return this.GetBrandIDs(); }
        }

        [DealerXMLExport(false, false, false, "BrandsAllowed")]
        public List<int> BrandsAllowed
        {
            get { return this.m_lBrandsAllowed; }
            set { this.m_lBrandsAllowed = value; }
        }

        [DealerXMLExport(false, false, false, "LastQuoteHeaderChange")]
        public DateTime LastQuoteHeaderChange
        {
            get { return m_dtLastQuoteHeaderChange; }
            set { m_dtLastQuoteHeaderChange = value; }
        }

        [DealerXMLExport(false, false, false, "XMLEDIImport")]
        public bool XMLEDIImport
        {
            get { return m_bXMLEDIImport; }
            set { m_bXMLEDIImport = value; }
        }
        /// <summary>
        /// to determine reports and other upcoming dealer hub features based on service type
        /// </summary>
        [DealerXMLExport(true, false, false, "ServiceType")]
        public ServiceTypes ServiceType
        {
            get { return m_eServiceType; }
            set { m_eServiceType = value; }
        }

        //for the pack runner / message queue system
        [DealerXMLExport(true, false, false, "PKCustomSetupChargeRemoved")]
        public bool PKCustomSetupChargeRemoved
        {
            get
            {
                return m_bPKCustomSetupChargeRemoved;
            }
            set
            {
                m_bPKCustomSetupChargeRemoved = value;
            }
        }
        #endregion

        public CustomerPriceItemList CustomerPriceItems
        {
            get { return m_oCustomerPriceItems; }
            set { m_oCustomerPriceItems = value; }
        }
        public QuoteHashCodeTypeVersion HashCodeTypeVersion { get; set; }

        public static QuoteHashCodeTypeVersion GetQuoteHashTypeVersion(clsQuotation quote)
        {
            //   the original hash calculation method is Legacy
            return quote != null ? quote.HashCodeTypeVersion : QuoteHashCodeTypeVersion.Legacy;
        }
    }
}
