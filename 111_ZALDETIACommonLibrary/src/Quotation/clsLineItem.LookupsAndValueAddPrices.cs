/*
 * Adds tree helpers, markup conversion and value-add price totals to clsLineItem, where each line
 * item holds its children in LineItems. Many methods act on this item and then recurse into every
 * child: visibility, original IDs, ship dates, unit of measure, quantity sign and the encoding
 * downgrade. Lookups such as GetLineItem, ContainsNumber, HasUnitOrCompositeLines and
 * IsPastLastRevisionDate search the subtree depth-first and stop at the first hit. SyncServiceData
 * copies pricing from a matching tree, pairing children through GetLineItem.
 * ConvertLineItemMarkups is static and works on any IPriceFields. The IncludingValueAdds methods
 * fold only direct ValueAdd children into this item's price.
 */
using System;
using System.Collections;
using System.Data.SqlClient;
using System.Collections.Generic;
using System.Linq;

namespace ZALDETIA.CommonLibrary.Quotation
{
	public partial class clsLineItem : WELLERIABinarySerialization, IPriceFields, ILeadTimeObject
	{
        /// <summary>
        /// Sorts line items by the ordering of their LineItemID Guid values.
        /// </summary>
        public class CompareByLIID : IComparer<clsLineItem>
        {
            public int Compare(clsLineItem a, clsLineItem b)
            {
                return a.LineItemID.CompareTo(b.LineItemID);
            }
        }

        // special flags
        static bool m_bUseAlternativeItemID = false;
        /// <summary>
        /// These flags are static, so every clsLineItem in the process shares them.
        /// </summary>
        static bool m_KeepBackorderStatusOnLICopy = false;
        static string m_sLIFieldsToResetOnCopy = "";

        public void SetCustomLineItemControlVisibility(bool visible)
        {
            CustomLineItemControlVisibility = visible;
        }

        /// <summary>
        /// Maps the bool onto VisibleFlag and pushes the same setting down to every descendant.
        /// </summary>
        public void SetChildLineItemVisible(bool visible)
        {
            if (visible)
                ChildLineItemVisible = VisibleFlag.True;
            else
                ChildLineItemVisible = VisibleFlag.False;

            foreach (clsLineItem li in LineItems)
                li.SetChildLineItemVisible(visible);
        }

        /// <summary>
        /// Records the current ID on this item and all descendants, so that GetLineItem with
        /// CheckOriginalID can still match them by this value later.
        /// </summary>
        public void SetOriginalID()
        {
            OriginalLineItemID = LineItemID;

            foreach (clsLineItem li in LineItems)
                li.SetOriginalID();
        }

        /// <summary>
        /// Forces the sign of the quantity and of all four extended values while keeping their
        /// magnitudes. For example, with quantity 3, customer price 10, SetNegative true and
        /// ComputeExtendedPrices true, the quantity becomes -3 and the customer extended price
        /// becomes |-3×10|×-1 = -30. Descendants are changed only when Recursive is true.
        /// </summary>
        private void SetQuantity(bool SetNegative, bool ComputeExtendedPrices, bool Recursive)
        {
            int iNeg;
            
            if (SetNegative)
                iNeg = -1;
            else
                iNeg = 1;

            fQuantity = Math.Abs(fQuantity) * iNeg;

            if (ComputeExtendedPrices)
            {
                // Math.Abs drops whatever sign the product has, so the result's sign follows iNeg
                // alone, even when a unit price is negative.
                dCustomerExtendedPrice = Math.Abs(fQuantity * dCustomerPrice) * iNeg;
                dDealerExtendedPrice = Math.Abs(fQuantity * dDealerPrice) * iNeg;
                dManufacturerExtendedPrice = Math.Abs(fQuantity * dManufacturerPrice) * iNeg;
                dManufacturerExtendedCost = Math.Abs(fQuantity * dManufacturerCost) * iNeg;
            }
            else
            {
                // Without recomputation, the stored extended values keep their magnitude and only
                // take the requested sign.
                dCustomerExtendedPrice = Math.Abs(dCustomerExtendedPrice) * iNeg;
                dDealerExtendedPrice = Math.Abs(dDealerExtendedPrice) * iNeg;
                dManufacturerExtendedPrice = Math.Abs(dManufacturerExtendedPrice) * iNeg;
                dManufacturerExtendedCost = Math.Abs(dManufacturerExtendedCost) * iNeg;
            }

            if (Recursive)
            {
                foreach (clsLineItem li in LineItems)
                    li.SetQuantity(SetNegative, ComputeExtendedPrices, Recursive);
            }
        }

        public clsLineItem GetLineItem(Guid lineItemID)
        {
            return GetLineItem(lineItemID, false);
        }

        /// <summary>
        /// Searches the descendants only, never this item itself. For each child, it tests
        /// LineItemID, then OriginalLineItemID when CheckOriginalID is set, and otherwise searches
        /// that child's subtree before moving to the next sibling. Returns null when nothing
        /// matches.
        /// </summary>
        public clsLineItem GetLineItem(Guid lineItemID, bool CheckOriginalID)
        {
            clsLineItem returnVal = null;

            foreach (clsLineItem li in LineItems)
            {
                if ((li.LineItemID == lineItemID))
                {
                    returnVal = li;
                    break;
                }
                else if ((CheckOriginalID) && (li.OriginalLineItemID == lineItemID))
                {
                    returnVal = li;
                    break;
                }
                else
                {
                    if (returnVal == null)
                    {
                        returnVal = li.GetLineItem(lineItemID, CheckOriginalID);
                        if (returnVal != null)
                            break;
                    }
                }
            }

            return returnVal;
        }

        /// <summary>
        /// True when this item or any descendant has the given Number; the search stops at the
        /// first match.
        /// </summary>
        public bool ContainsNumber(int number)
        {
            bool returnVal = false;

            if (Number == number)
                returnVal = true;
            else
                foreach (clsLineItem li in LineItems)
                {
                    returnVal = li.ContainsNumber(number);
                    if (returnVal)
                        break;
                }

            return returnVal;
        }

        /// <summary>
        /// Overwrites this item's pricing lists and prices with those of oUpdatedLI, then repeats
        /// the same step for each child. The child's counterpart is found by LineItemID anywhere in
        /// oUpdatedLI's subtree. A null counterpart makes that child's call return at once, so the
        /// child keeps its old data.
        /// </summary>
        public void SyncServiceData(clsLineItem oUpdatedLI)
        {
            if (oUpdatedLI == null)
                return;

            // Each list is emptied before being replaced by a clone, so any other reference to the
            // old list object sees it empty.
            this.PricingModifiersCustomer.Clear();
            this.PricingModifiersCustomer = (ZALDETIA.CommonLibrary.NameValue.clsNameValueVisibleList) oUpdatedLI.PricingModifiersCustomer.Clone();
            this.PricingModifiersCustomerBase.Clear();
            this.PricingModifiersCustomerBase = (ZALDETIA.CommonLibrary.NameValue.clsNameValueVisibleList)oUpdatedLI.PricingModifiersCustomerBase.Clone();
            this.Discounts.Clear();
            this.Discounts = (ZALDETIA.CommonLibrary.NameValue.clsNameValueVisibleList)oUpdatedLI.Discounts.Clone();
            this.CostMods.Clear();
            this.CostMods = (ZALDETIA.CommonLibrary.NameValue.clsNameValueVisibleList)oUpdatedLI.CostMods.Clone();
            this.TwoStepCompanyDiscounts.Clear();
            this.TwoStepCompanyDiscounts = (ZALDETIA.CommonLibrary.NameValue.clsNameValueVisibleList)oUpdatedLI.TwoStepCompanyDiscounts.Clone();
            this.Warranties.Clear();
            this.Warranties = oUpdatedLI.Warranties.Clone();

            // Unit, extended, original and cost values are taken over directly without being
            // recalculated.
            this.ListPrice = oUpdatedLI.ListPrice;
            this.ManufacturerPrice = oUpdatedLI.ManufacturerPrice;
            this.DealerPrice = oUpdatedLI.DealerPrice;
            this.CustomerListPrice = oUpdatedLI.CustomerListPrice;
            this.CustomerPrice = oUpdatedLI.CustomerPrice;
            this.TwoStepPrice = oUpdatedLI.TwoStepPrice;
            this.CustomerListPriceService = oUpdatedLI.CustomerListPriceService;
            this.DealerQuotePrice = oUpdatedLI.DealerQuotePrice;
            this.ManufacturerExtendedPrice = oUpdatedLI.ManufacturerExtendedPrice;
            this.DealerExtendedPrice = oUpdatedLI.DealerExtendedPrice;
            this.CustomerExtendedPrice = oUpdatedLI.CustomerExtendedPrice;
            this.TwoStepExtendedPrice = oUpdatedLI.TwoStepExtendedPrice;
            this.OriginalDealerPrice = oUpdatedLI.OriginalDealerPrice;
            this.OriginalListPrice = oUpdatedLI.OriginalListPrice;
            this.OriginalManufacturerPrice = oUpdatedLI.OriginalManufacturerPrice;
            this.OriginalCustomerPrice = oUpdatedLI.OriginalCustomerPrice;
            this.ManufacturerCost = oUpdatedLI.ManufacturerCost;
            this.ManufacturerExtendedCost = oUpdatedLI.ManufacturerExtendedCost;

            foreach (clsLineItem li in this.LineItems)
                li.SyncServiceData(oUpdatedLI.GetLineItem(li.LineItemID));
        }

        public void SetShipDateRecursive(DateTime dtShipDate)
        {
            SetShipDateRecursive(dtShipDate, false);
        }

        /// <summary>
        /// Fills ShipDate only where it is still DateTime.MinValue, so dates already set are kept.
        /// When ClientMustReleaseScreens is true, direct children flagged IsScreen are skipped
        /// together with their subtrees. The recursive call uses the one-argument overload, so
        /// deeper screens do get the date.
        /// </summary>
        public void SetShipDateRecursive(DateTime dtShipDate, bool ClientMustReleaseScreens)
        {
            if (this.ShipDate == DateTime.MinValue)
                this.ShipDate = dtShipDate;

            foreach (clsLineItem li in this.LineItems)
            {
                if (!ClientMustReleaseScreens || !li.IsScreen)
                    li.SetShipDateRecursive(dtShipDate);
            }
        }

        /// <summary>
        /// Adds up the percentages of all non-deleted retentions on the line item, each weighted by
        /// its share of the line item's quantity.
        /// </summary>
        /// <param name="dRetentionPct">The combined retention percentage</param>
        /// <returns>True if any retention covers a quantity other than the line item's quantity</returns>
        public bool GetRetentionPercentage(out float dRetentionPct)
        {
            dRetentionPct = 0;
            if (m_lRetentions.Count == 0)
            {
                return false;
            }

            bool returnVal = false;
            foreach (LineItemRetention lir in m_lRetentions)
            {
                if (!lir.Deleted)
                {
                    // A retention quantity of zero or less stands for the whole line item
                    // quantity.
                    float quantity = (lir.Quantity > 0 ? lir.Quantity : Quantity);
                    if (quantity != Quantity)
                    { returnVal = true; }
                    // For example, with Quantity 10, retention A (quantity 4, 0.1) and retention B
                    // (quantity 0, 0.05), the total is 4/10×0.1 + 10/10×0.05 = 0.09, and the
                    // method returns true because 4 ≠ 10.
                    dRetentionPct += (quantity / Quantity) * lir.Percentage;
                }
            }

            return returnVal;
        }

        /// <summary>
        /// A positive value overwrites the percentage of every non-deleted retention. Zero or less
        /// marks them all deleted. A new retention is added only when there were no live retentions
        /// and the value is positive.
        /// </summary>
        public void SetRetentionPercentage(float fRetentionPct)
        {
            bool alteredRetentions = false;
            foreach (LineItemRetention lir in this.Retentions)
            {
                if (lir.Deleted == false)
                {
                    alteredRetentions = true;
                    if (fRetentionPct > 0)
                        lir.Percentage = fRetentionPct;
                    else
                        lir.Deleted = true;
                }
            }

            if (!alteredRetentions && fRetentionPct > 0)
            {
                LineItemRetention lir = new LineItemRetention();
                lir.Percentage = fRetentionPct;
                this.Retentions.Add(lir);
            }
        }

        public float FrameHeight
        {
            get { return m_fFrameHeight; }
            set { m_fFrameHeight = value; }
        }
        public float FrameWidth
        {
            get { return m_fFrameWidth; }
            set { m_fFrameWidth = value; }
        }

        #region Additional Methods

        /// <summary>
        /// True when this item or any descendant has UnitType exactly "Unit" or "Composite"; the
        /// comparison is case-sensitive.
        /// </summary>
        public bool HasUnitOrCompositeLines()
        {
            bool returnVal = false;

            // a line item in a quote is of type unit if it is either of type "Composite" or "Unit"
            returnVal = ((this.UnitType == "Unit") || (this.UnitType == "Composite"));

            if ((returnVal == false) && (this.LineItems.Count > 0))
            {
                foreach (clsLineItem li in this.LineItems)
                {
                    returnVal = li.HasUnitOrCompositeLines();
                    if (returnVal == true)
                        break;
                }
            }


            return returnVal;
        }

        #endregion

        /// <summary>
        /// DateTime.MinValue means no revision date. A date counts as past only when it is strictly
        /// before today, so today's date is not past. Any descendant that is past makes the whole
        /// item past.
        /// </summary>
        public bool IsPastLastRevisionDate()
        {
            bool bPastDate = ((LastRevisionDate != DateTime.MinValue) &&
                              (LastRevisionDate < DateTime.Today));

            if (!bPastDate)
            {
                foreach (clsLineItem li in this.LineItems)
                {
                    if (li.IsPastLastRevisionDate())
                    {
                        bPastDate = true;
                        break;
                    }
                }
            }

            return (bPastDate);
        }


        /// <summary>
        /// Converts a line item's markup values to a different type
        /// Actual calculation of bringing the markup into whole dollars or pennies is done afterwards
        /// This is a static method of clsLineItem
        /// </summary>
        /// <param name="li">A IPriceFields type (typically a clsLineItem)</param>
        /// <param name="fromMarkup">The type the field is in presently</param>
        /// <param name="toMarkup">The new type you wish the markup value to be in</param>
        /// <param name="markupPct">Reference parameter for markup percentage</param>
        /// <param name="markupAmt">Reference parameter for markup amount</param>
        /// <returns>True if the markup values were changed</returns>
        public static bool ConvertLineItemMarkups(IPriceFields li, MarkupTypes fromMarkup, MarkupTypes toMarkup, ref double markupPct, ref double markupAmt)
        {
            // starting off with 'false', meaning nothing happened
            bool bConversionOccured = false;

            // round both numbers to prevent 55 cents or $0.55666 markups
            markupPct = Math.Round(markupPct, 6);
            markupAmt = Math.Round(markupAmt, 6);

            // save previous numbers to determine if something changed
            double dPrevPct = markupPct;
            // Captured after the first rounding, so rounding alone never reports a conversion.
            double dPrevAmt = markupAmt;

            // if the fromMarkup == toMarkup, then already converted...
            // if the amount & pct are 0, then no changes
            // if the from or toMarkup is 'Neither', then we're not converting so don't perform any of this
            if ((fromMarkup == toMarkup) || ((li.MarkupAmt == 0) && (li.MarkupPct == 0)) ||
                (fromMarkup == MarkupTypes.Neither) || (toMarkup == MarkupTypes.Neither))
            {
                return false;
            }
            else // start working out discount / markup conversions, this is the complicated part
            {
                // convert FROM DISCOUNT TO MARKUP
                if (fromMarkup == MarkupTypes.Discount && toMarkup == MarkupTypes.Markup)
                {
                    // if the dealer price is 0, the a calc from above should be made
                    if (li.DealerPrice == 0)
                    {
                        // Without a dealer price, the discounted list price is folded into the
                        // amount. For example, ListPrice 100, pct 0.1 and amt 5 give amt 100×0.9−5
                        // = 85 and pct 0.
                        markupAmt = (li.ListPrice * (1 - markupPct)) - markupAmt;
                        markupPct = 0;
                    }
                    else
                    {
                        // flip the sign on the markup amount
                        markupAmt = -1.0 * markupAmt;

                        // solve the percent markup
                        markupPct = (li.ListPrice * (1 - markupPct)) / (li.DealerPrice) - 1;
                    }
                }
                // convert FROM MARKUP TO DISCOUNT
                else if (fromMarkup == MarkupTypes.Markup && toMarkup == MarkupTypes.Discount)
                {
                    // if the list price is 0, the a calc from above should be made
                    if (li.ListPrice == 0)
                    {
                        // In this branch markupPct is left unchanged. For example, DealerPrice 80,
                        // pct 0.25 and amt 0 give amt = -(100+0) = -100.
                        markupAmt = -1.0 * ((li.DealerPrice * (1 + markupPct)) + markupAmt);
                    }
                    else
                    {
                        // flip the sign on the markup amount
                        markupAmt = -1.0 * markupAmt;

                        // solve the discount percentage.. StartingPrice = 100% Total Price currently = StartingPrice - Discount Percentage
                        markupPct = 1 - (li.DealerPrice * (1 + markupPct)) / (li.ListPrice);
                    }
                }
            }

            // round the percentage values to the 6th decimal point... this should allow for more accurate calculations when 
            // the converted markups are finally made into whole dollar/penny amounts
            markupPct = Math.Round(markupPct, 6);
            // Any from/to pair other than these two directions reaches this point with its values
            // only rounded.
            markupAmt = Math.Round(markupAmt, 6);

            // check if there was an alteration
            if ((dPrevAmt != markupAmt) || (dPrevPct != markupPct))
                bConversionOccured = true; // conversion happened

            // fin
            return bConversionOccured;

        }


        // these "IncludingValueAdds" functions support discounting the customer price w/ discounts
        #region Price Including ValueAdds

        public double ListPriceIncludingValueAdds()
        {
            // Only direct ValueAdd children count, each as unit price × child quantity. For
            // example, a list price of 100 plus a value-add at 5 with quantity 2 gives 110.
            double ret = this.ListPrice;

            foreach (clsLineItem li in this.LineItems)
            {
                if (li.ConfiguratorType == ConfiguratorTypes.ValueAdd)
                    ret += li.ListPrice * li.Quantity;
            }

            return ret;
        }

        public double DealerPriceIncludingValueAdds()
        {
            double ret = this.DealerPrice;

            foreach (clsLineItem li in this.LineItems)
            {
                if (li.ConfiguratorType == ConfiguratorTypes.ValueAdd)
                    ret += li.DealerPrice * li.Quantity;
            }

            return ret;
        }

        public double TwoStepPriceIncludingValueAdds()
        {
            double ret = this.TwoStepPrice;

            foreach (clsLineItem li in this.LineItems)
            {
                if (li.ConfiguratorType == ConfiguratorTypes.ValueAdd)
                    ret += li.TwoStepPrice * li.Quantity;
            }

            return ret;
        }

        public double CustomerPriceIncludingValueAdds()
        {
            double ret = this.CustomerPrice;

            foreach (clsLineItem li in this.LineItems)
            {
                if (li.ConfiguratorType == ConfiguratorTypes.ValueAdd)
                    ret += li.CustomerPrice * li.Quantity; // this is used to discount pricing, so should calculate w/ quantity

            }

            return ret;
        }

        public double DealerExtendedPriceIncludingValueAdds()
        {
            // Each ValueAdd child's extended price is scaled by this item's Quantity, not the
            // child's. For example, a dealer extended price of 300 with quantity 3 plus a child
            // extended price of 10 gives 330.
            double ret = this.DealerExtendedPrice;

            foreach (clsLineItem li in this.LineItems)
            {
                if (li.ConfiguratorType == ConfiguratorTypes.ValueAdd)
                    ret += li.DealerExtendedPrice * this.Quantity;
            }

            return ret;
        }

        public double TwoStepExtendedPriceIncludingValueAdds()
        {
            double ret = this.TwoStepExtendedPrice;

            foreach (clsLineItem li in this.LineItems)
            {
                if (li.ConfiguratorType == ConfiguratorTypes.ValueAdd)
                    ret += li.TwoStepExtendedPrice * this.Quantity;
            }

            return ret;
        }

        public double CustomerExtendedPriceIncludingValueAdds()
        {
            double ret = this.CustomerExtendedPrice;

            foreach (clsLineItem li in this.LineItems)
            {
                if (li.ConfiguratorType == ConfiguratorTypes.ValueAdd)
                    ret += li.CustomerExtendedPrice * this.Quantity;
            }

            return ret;
        }


        #endregion

        public void SetWindowAndDoorConfiguratorUnitOfMeasure()
        {
            // Assumes ExtraFields has at least one element; the LineItems null check only guards
            // the recursion.
            this.ExtraFields[0] = "EA";
            
            if (this.LineItems != null)
            {
                foreach (clsLineItem li in LineItems)
                    li.SetWindowAndDoorConfiguratorUnitOfMeasure();
            }
        }

        public bool PricingComplete { get; set; }

        internal void DowngradeToUseDefaultEncoding()
        {
            // Null or empty buffers are skipped. Non-empty ones are replaced by the output of
            // Zip.GetDowngradedDefaultEncodingBinaryData, and every descendant is handled the same
            // way.
            if ((btLimitations != null) && (btLimitations.Length > 0))
                btLimitations = Zip.GetDowngradedDefaultEncodingBinaryData(btLimitations);

            if ((m_btExtraData != null) && (m_btExtraData.Length > 0))
                m_btExtraData = Zip.GetDowngradedDefaultEncodingBinaryData(m_btExtraData);

            if (LineItems != null)
            {
                foreach (clsLineItem li in LineItems)
                    li.DowngradeToUseDefaultEncoding();
            }
        }
    }
}
