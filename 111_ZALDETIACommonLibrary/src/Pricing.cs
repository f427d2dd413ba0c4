/*
 * Computes and rewrites prices on quote line items, which form trees through their LineItems
 * collections. Discounts and markups are pushed down those trees recursively, and net, list and
 * discountable amounts are summed back up; two-step quotes read and write the TwoStep and service
 * fields, while other quotes use the Customer fields. A markup is handled as a negated discount,
 * so the percent/target converters give the same magnitudes for both. A dealer discount override
 * is kept as a named entry in the line's Discounts list and found by name prefix.
 * OverrideDealerDiscounts creates it, UpdateListPrice rescales it when the list price moves, and
 * UpdateDealerPrice turns it into a dealer price. The UpdateMargin overloads sort customer price
 * items into non-tiered, tiered and per-line prorated tiered groups, then hand each line its own
 * ordered list.
 */
using System;
using System.Collections;
using System.Xml.Serialization;
using System.Collections.Generic;

using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.NameValue;
using WeltaRia.WebCommon;


namespace ZALDETIA.CommonLibrary
{
    public abstract partial class Pricing
    {
        #region PROPERTIES

        /// <summary>
        /// FindOverriddenDiscount matches this text as a name prefix, so the entry that
        /// OverrideDealerDiscounts names with a " (Custom)" suffix is still found; changing the
        /// text changes which existing entries count as overrides.
        /// </summary>
        public const string OVERRIDDEN_DISCOUNT = "Overridden Discount";


        /// <summary>
        /// Static backing field, so one value is shared by every caller in the process rather than
        /// held per quote.
        /// </summary>
        private static Boolean m_bAllowDiscountTypeForTwoStepQuotes;
        public static Boolean AllowDiscountTypeForTwoStepQuotes
        {
            get { return m_bAllowDiscountTypeForTwoStepQuotes; }
            set { m_bAllowDiscountTypeForTwoStepQuotes = value; }
        }

        /// <summary>
        /// Static auto-property; it starts as false until something sets it.
        /// </summary>
        public static bool EnablePriceTotalsTrace { get; set; }

        #endregion


        #region PUBLIC METHODS

        /// <summary>
        /// Trims, then appends " (Custom)" unless the trimmed name already ends with "(Custom)".
        /// For example "Freight " becomes "Freight (Custom)" and "Freight(Custom)" is returned
        /// unchanged, so calling it twice never doubles the suffix. A null name throws at Trim.
        /// </summary>
        public static string ModNameCustom(string Name)
        {
            Name = Name.Trim();
            if (!Name.EndsWith("(Custom)"))
                Name = Name + " (Custom)";
            return Name;
        }

        /// <summary>
        /// Inverse of ModNameCustom: "Freight (Custom)" loses its last 8 characters to give
        /// "Freight ", and the second Trim removes the leftover space to give "Freight". Only one
        /// suffix is removed per call, and names without it are returned trimmed.
        /// </summary>
        public static string ModNameStandard(string Name)
        {
            Name = Name.Trim();
            if (Name.EndsWith("(Custom)"))
            {
                Name = Name.Remove((Name.Length - "(Custom)".Length));
                Name = Name.Trim();
            }
            return Name;
        }

        /// <summary>
        /// For a discountable line the whole customer list price becomes the discountable base and
        /// the new discount goes into the markup field that matches the quote type. A
        /// non-discountable line has both its base and its percent forced to zero.
        /// </summary>
        public static void ApplyDiscountRecursively(clsQuotation quote, clsLineItem lineItem, Double newDiscount)
        {
            if (lineItem.Discountable)
            {
                lineItem.CustomerDiscountableAmount = lineItem.CustomerListPrice;
                if (quote.QuoteType == QuoteTypes.TwoStep)
                {
                    // TwoStepMarkupPct is a float, so the double discount is narrowed here and can
                    // lose precision.
                    lineItem.TwoStepMarkupPct = Convert.ToSingle(newDiscount);
                }
                else
                {
                    lineItem.MarkupPct = newDiscount;
                }
            }
            else
            {
                lineItem.CustomerDiscountableAmount = 0.0;
                if (quote.QuoteType == QuoteTypes.TwoStep)
                {
                    lineItem.TwoStepMarkupPct = 0.0f;
                }
                else
                {
                    lineItem.MarkupPct = 0.0;
                }

            }
            // Children are visited whatever the parent's flag is, so a non-discountable parent
            // doesn't block its children; each child is judged by its own Discountable flag.
            foreach (clsLineItem childLineItem in lineItem.LineItems)
            {
                ApplyDiscountRecursively(quote, childLineItem, newDiscount);
            }
        }

        /// <summary>
        /// Entry point for a whole master; each top-level line starts its own depth-first pass.
        /// </summary>
        public static void ApplyDiscountRecursively(clsQuotation quote, clsLineItemMaster lineItemMaster, Double newDiscount)
        {
            foreach (clsLineItem lineItem in lineItemMaster.LineItems)
            {
                ApplyDiscountRecursively(quote, lineItem, newDiscount);
            }
        }

        /// <summary>
        /// Each top-level line passes its own quantity as the multiplier for its direct value-add
        /// content.
        /// </summary>
        public static Double GetNetBeforePaymentDiscountAmount(clsQuotation quote, clsLineItemMaster lineItemMaster)
        {
            Double netBeforePayment = 0.0;
            foreach (clsLineItem lineItem in lineItemMaster.LineItems)
            {
                netBeforePayment += GetNetBeforePaymentDiscountAmount(quote, lineItem, lineItem.Quantity);
            }
            return netBeforePayment;
        }

        /// <summary>
        /// Only lines with Number 0 or value-add lines contribute an amount of their own; every
        /// other line contributes only through its children. A Number 0 line adds its extended
        /// price unchanged, while a value-add line's extended price is multiplied by parentLineQty.
        /// Example: a value-add child with extended price 20 under a parent of quantity 3 adds 60.
        /// </summary>
        private static Double GetNetBeforePaymentDiscountAmount(clsQuotation quote, clsLineItem lineItem, float parentLineQty)
        {
            Double netBeforePayment = 0.0;
            if (lineItem.Number == 0 || lineItem.ConfiguratorType == ZALDETIA.CommonLibrary.ConfiguratorTypes.ValueAdd)
            {
                if (lineItem.Number == 0)
                {
                    if (quote.QuoteType == QuoteTypes.TwoStep)
                    {
                        netBeforePayment = lineItem.TwoStepExtendedPrice;
                    }
                    else
                    {
                        netBeforePayment = lineItem.CustomerExtendedPrice;
                    }
            }
                else
                {
                    if (quote.QuoteType == QuoteTypes.TwoStep)
                    {
                        netBeforePayment = (lineItem.TwoStepExtendedPrice * parentLineQty);
                    }
                    else
                    {
                        netBeforePayment = (lineItem.CustomerExtendedPrice * parentLineQty);
                    }
                }
            }
            // Each child receives this line's quantity, so a grandchild is scaled only by its
            // immediate parent's quantity and not by the product of all its ancestors' quantities.
            foreach (clsLineItem childLineItem in lineItem.LineItems)
            {
                netBeforePayment += GetNetBeforePaymentDiscountAmount(quote, childLineItem, lineItem.Quantity);
            }
            return netBeforePayment;
        }

        /// <summary>
        /// Convenience overload that throws away the computed difference.
        /// </summary>
        public static void GetMarkupPctForNetTarget(bool bMarkup, int iPrecision, Double dDiscountableAmt, Double dNetTarget, Double dList, ref Double dEffectiveMarkupPct, ref Double dAppliedMarkupPct)
        {
            Double dDifference = 0;

            GetMarkupPctForNetTarget(bMarkup, iPrecision, dDiscountableAmt, dNetTarget, dList, ref dDifference, ref dEffectiveMarkupPct, ref dAppliedMarkupPct);
        }

        /// <summary>
        /// The difference is list minus target, negated for a markup. It is divided by the total
        /// list to give the effective percent and by the discountable amount to give the applied
        /// percent. Example: list 1000, target 900, discountable 500 gives difference 100,
        /// effective 0.10 and applied 0.20. A markup target of 1100 gives the same two values. A
        /// zero divisor yields infinity or NaN for doubles rather than an exception.
        /// </summary>
        public static void GetMarkupPctForNetTarget(bool bMarkup, int iPrecision, Double dDiscountableAmt, Double dNetTarget, Double dTotalListPrice, ref Double dDifference, ref Double dEffectiveMarkupPct, ref Double dAppliedMarkupPct)
        {
            dDifference = dTotalListPrice - dNetTarget;

            // If the Customer is specifying a markup, the engine thinks in terms of discounts, so just negate the difference we come up with.
            if (bMarkup)
                dDifference = -dDifference;

            dEffectiveMarkupPct = dDifference / dTotalListPrice;
            dAppliedMarkupPct = dDifference / dDiscountableAmt;

            // -1 means no rounding. Any other value goes to Math.Round, which accepts only 0 to 15
            // digits. AwayFromZero turns 0.125 at two digits into 0.13.
            if (iPrecision != -1)
            {
                dEffectiveMarkupPct= Math.Round(dEffectiveMarkupPct, iPrecision, MidpointRounding.AwayFromZero);
                dAppliedMarkupPct = Math.Round(dAppliedMarkupPct, iPrecision, MidpointRounding.AwayFromZero);
            }
        }

        /// <summary>
        /// Inverse of GetMarkupPctForNetTarget. The applied percent is rounded first, then net is
        /// list minus (or, for a markup, plus) applied percent times discountable amount. Example:
        /// list 1000, discountable 500, applied 0.2 gives net 900 and effective 0.1. As a markup it
        /// gives net 1100, whose raw effective percent of -0.1 is negated back to 0.1.
        /// </summary>
        public static void GetNetTargetFromAppliedDisc(bool bMarkup, int iPrecision, 
            Double dDiscAmt, Double dList, Double dAppliedPct,
            ref Double dEffectivePct, ref Double dNetTarget)
        {
            if (iPrecision != -1)
            {
                dAppliedPct = Math.Round(dAppliedPct, iPrecision, MidpointRounding.AwayFromZero);
            }
            
            // Prepare to compute the Net Amt
            // Do NOT round this or it may not compute correctly due to rounding error
            if (!bMarkup)
                dNetTarget = dList - (dAppliedPct * dDiscAmt);
            else
                dNetTarget = dList + (dAppliedPct * dDiscAmt);

            // A zero list price makes this a division by zero, giving NaN or infinity.
            dEffectivePct = ((dList - dNetTarget) / dList);

            // If the Customer is specifying a markup, the engine thinks in terms of discounts, so just negate the difference we come up with.
            if (bMarkup)
                dEffectivePct = -dEffectivePct;

            if (iPrecision != -1)
                dEffectivePct = Math.Round(dEffectivePct, iPrecision, MidpointRounding.AwayFromZero);
        }

        /// <summary>
        /// The core overload adds to every output with += and never resets it. Callers must
        /// therefore zero their variables first, or they can total several lines by calling
        /// repeatedly. Outputs the caller doesn't want all share the local dummy, which ends up
        /// holding mixed sums and is then discarded.
        /// </summary>
        public static void GetPricingForNetTarget(clsLineItem oLI, Boolean twoStepQuote, ref Double dList, ref Double dNet, ref Double dExtNet, ref Double dDiscAmt)
        {
            Double dummy = 0;
            GetPricingForNetTarget(oLI, twoStepQuote, ref dList, ref dummy, ref dNet, ref dExtNet, ref dDiscAmt, ref dummy, ref dummy, ref dummy);
        }

        /// <summary>
        /// Passes nine ref slots, so it reaches the overload that also fills the two-step extended
        /// net, with that slot pointed at dummy.
        /// </summary>
        public static void GetExtPricingForNetTarget(clsLineItem oLI, Boolean twoStepQuote, ref Double dExtList, ref Double dExtNet, ref Double dExtDiscAmt, ref Double dExtNonDiscAmt)
        {
            Double dummy = 0;
            GetPricingForNetTarget(oLI, twoStepQuote, ref dummy, ref dExtList, ref dummy, ref dExtNet, ref dummy, ref dExtDiscAmt, ref dummy, ref dExtNonDiscAmt, ref dummy);
        }

        /// <summary>
        /// Same as the overload above, except the two-step extended net is accumulated into the
        /// caller's variable.
        /// </summary>
        public static void GetExtPricingForNetTarget(clsLineItem oLI, Boolean twoStepQuote, ref Double dExtList, ref Double dExtNet, ref Double dExtDiscAmt, ref Double dExtNonDiscAmt, ref Double dExtNetForTwoStep)
        {
            Double dummy = 0;
            GetPricingForNetTarget(oLI, twoStepQuote, ref dummy, ref dExtList, ref dummy, ref dExtNet, ref dummy, ref dExtDiscAmt, ref dummy, ref dExtNonDiscAmt, ref dExtNetForTwoStep);
        }

        /// <summary>
        /// Eight-output form that forwards to the full overload with the two-step extended net
        /// discarded.
        /// </summary>
        private static void GetPricingForNetTarget(clsLineItem oLI, Boolean twoStepQuote, ref Double dList, ref Double dExtList, ref Double dNet, ref Double dExtNet, ref Double dDiscAmt, ref Double dExtDiscAmt, ref Double dNonDiscAmt, ref Double dExtNonDiscAmt)
        {
            Double dummy = 0;
            GetPricingForNetTarget(oLI, twoStepQuote, ref dList, ref dExtList, ref dNet, ref dExtNet, ref dDiscAmt, ref dExtDiscAmt, ref dNonDiscAmt, ref dExtNonDiscAmt, ref dummy);
        }

        /// <summary>
        /// Accumulates per-unit and extended list, net, discountable and non-discountable amounts
        /// for one line plus its direct value-add children; the non-discountable amount is always
        /// list minus discountable. Besides reading, it writes CustomerDiscountableAmount on
        /// discountable items, so calling it changes the line tree.
        /// </summary>
        private static void GetPricingForNetTarget(clsLineItem oLI, Boolean twoStepQuote, ref Double dList, ref Double dExtList, ref Double dNet, ref Double dExtNet, ref Double dDiscAmt, ref Double dExtDiscAmt, ref Double dNonDiscAmt, ref Double dExtNonDiscAmt, ref Double dExtNetForTwoStep)
        {
            if (twoStepQuote) // Must be run from Quote level in context of the quote type
            {
                // For two-step quotes the discountable portion is the full service list price when
                // the line is discountable, and otherwise whatever CustomerDiscountableAmount the
                // line already carries.
                Double dPartialDiscAmt = 0;

                if (oLI.Discountable)
                {
                    dPartialDiscAmt = oLI.CustomerListPriceService;
                }
                else
                {
                    dPartialDiscAmt = oLI.CustomerDiscountableAmount;
                }
                dList = dList + oLI.CustomerListPriceService;
                dExtList = dExtList + (oLI.CustomerListPriceService * oLI.Quantity);
                dNet = dNet + oLI.TwoStepPrice;
                dExtNet = dExtNet + oLI.TwoStepExtendedPrice;
                dDiscAmt = dDiscAmt + dPartialDiscAmt;
                dExtDiscAmt = dExtDiscAmt + (dPartialDiscAmt * oLI.Quantity);
                dNonDiscAmt = dNonDiscAmt + (oLI.CustomerListPriceService - dPartialDiscAmt);
                dExtNonDiscAmt = dExtNonDiscAmt + ((oLI.CustomerListPriceService - dPartialDiscAmt) * oLI.Quantity);
                // Both branches fill this slot, so in a two-step quote it duplicates dExtNet.
                dExtNetForTwoStep = dExtNetForTwoStep + oLI.TwoStepExtendedPrice;
                // NOT Rolled up to parent, so need to call this function for each config and handle value-adds here, too
                foreach (clsLineItem oChild in oLI.LineItems)
                {
                    // Only direct value-add children are folded in, and deeper descendants are not
                    // visited. Per-unit totals scale by the child's quantity and extended totals
                    // by the parent's too: a child with list 10, quantity 2 under a parent of
                    // quantity 3 adds 20 to dList and 60 to dExtList.
                    if (oChild.ConfiguratorType == ConfiguratorTypes.ValueAdd)
                    {
                        dList = dList + (oChild.CustomerListPriceService * oChild.Quantity);
                        dExtList = dExtList + (oChild.CustomerListPriceService * oChild.Quantity * oLI.Quantity);
                        dNet = dNet + (oChild.TwoStepPrice * oChild.Quantity);
                        // TwoStepExtendedPrice is used as already covering the child's own
                        // quantity, so it is scaled only by the parent's quantity.
                        dExtNet = dExtNet + (oChild.TwoStepExtendedPrice * oLI.Quantity);
                        if (oChild.Discountable)
                        {
                            oChild.CustomerDiscountableAmount = oChild.CustomerListPriceService;
                            dDiscAmt = dDiscAmt + (oChild.CustomerDiscountableAmount * oChild.Quantity);
                            dExtDiscAmt = dExtDiscAmt + (oChild.CustomerDiscountableAmount * oChild.Quantity * oLI.Quantity);
                        }
                        // For a discountable child this term is zero because its base was just set
                        // equal to its list price. For other children the stored base is used as
                        // is.
                        dNonDiscAmt = dNonDiscAmt + ((oChild.CustomerListPriceService - oChild.CustomerDiscountableAmount) * oChild.Quantity);
                        dExtNonDiscAmt = dExtNonDiscAmt + ((oChild.CustomerListPriceService - oChild.CustomerDiscountableAmount) * oChild.Quantity * oLI.Quantity);
                        dExtNetForTwoStep = dExtNetForTwoStep + (oChild.TwoStepExtendedPrice * oLI.Quantity);
                    }
                }
            }
            else
            {
                // Assume all amount discountable for single-step quotes
                if (oLI.Discountable)
                {
                    // A non-discountable line keeps whatever discountable amount it already has,
                    // and that amount drives the discountable and non-discountable sums below.
                    oLI.CustomerDiscountableAmount = oLI.CustomerListPrice;
                }
                dList = dList + oLI.CustomerListPrice;
                dExtList = dExtList + (oLI.CustomerListPrice * oLI.Quantity);
                dNet = dNet + oLI.CustomerPrice;
                dExtNet = dExtNet + oLI.CustomerExtendedPrice;
                dDiscAmt = dDiscAmt + oLI.CustomerDiscountableAmount;
                dExtDiscAmt = dExtDiscAmt + (oLI.CustomerDiscountableAmount * oLI.Quantity);
                dNonDiscAmt = dNonDiscAmt + (oLI.CustomerListPrice - oLI.CustomerDiscountableAmount);
                dExtNonDiscAmt = dExtNonDiscAmt + ((oLI.CustomerListPrice - oLI.CustomerDiscountableAmount) * oLI.Quantity);
                // Filled from the two-step field even in a single-step quote, so callers can read
                // both bases from one pass.
                dExtNetForTwoStep = dExtNetForTwoStep + (oLI.TwoStepExtendedPrice);
                foreach (clsLineItem oChild in oLI.LineItems)
                {
                    if (oChild.ConfiguratorType == ConfiguratorTypes.ValueAdd)
                    {
                        dList = dList + (oChild.CustomerListPrice * oChild.Quantity);
                        dExtList = dExtList + (oChild.CustomerListPrice * oChild.Quantity * oLI.Quantity);
                        dNet = dNet + (oChild.CustomerPrice * oChild.Quantity);
                        // CustomerExtendedPrice is used as already covering the child's own
                        // quantity, so it is scaled only by the parent's quantity.
                        dExtNet = dExtNet + (oChild.CustomerExtendedPrice * oLI.Quantity);
                        if (oChild.Discountable)
                        {
                            oChild.CustomerDiscountableAmount = oChild.CustomerListPrice;
                            dDiscAmt = dDiscAmt + (oChild.CustomerDiscountableAmount * oChild.Quantity);
                            dExtDiscAmt = dExtDiscAmt + (oChild.CustomerDiscountableAmount * oChild.Quantity * oLI.Quantity);
                        }
                        dNonDiscAmt = dNonDiscAmt + ((oChild.CustomerListPrice - oChild.CustomerDiscountableAmount) * oChild.Quantity);
                        dExtNonDiscAmt = dExtNonDiscAmt + ((oChild.CustomerListPrice - oChild.CustomerDiscountableAmount) * oChild.Quantity * oLI.Quantity);
                        dExtNetForTwoStep = dExtNetForTwoStep + (oChild.TwoStepExtendedPrice * oLI.Quantity);
                    }
                }
            }
        }

        /// <summary>
        /// Returns true when the Discounts list or the stored override amount changed, which the
        /// caller uses to decide whether to save again.
        /// </summary>
        public static bool OverrideDealerDiscounts(IPriceFields oLI, double Discount, bool IsPercent, PriceModOverrideType Type, bool DeleteIfZero)
        {
            bool Result = false; //whether statement must be re-Saved
            clsNameValueVisible OldOverride = FindOverriddenDiscount(oLI.Discounts);
            // With DeleteIfZero and a zero discount, no override entry means only the flag is
            // cleared and false is returned. A matching-type entry is removed and true is
            // returned. An entry of another type is left alone, the flag stays as it was, and
            // false is returned.
            if (DeleteIfZero && (Discount == 0))
            {
                if (OldOverride == null)
                {
                    oLI.OverrideDealerDiscount = false;
                }
                else
                {
                    if ((OldOverride != null) && (OldOverride.ModOverrideType == Type))
                    {
                        oLI.OverrideDealerDiscount = false;
                        oLI.Discounts.Remove(OldOverride);
                        Result = true;
                    }
                }
            }
            else
            {
                double newValue;
                // A percent is taken as a fraction of the list price: 0.15 on a list of 200 stores
                // 30. Otherwise the value is already an amount.
                if (IsPercent)
                {
                    newValue = Discount * oLI.ListPrice;
                }
                else
                {
                    newValue = Discount;
                }

                if (OldOverride == null)
                {
                    OldOverride = new clsNameValueVisible();
                    OldOverride.Override = true;
                    // Gives "Overridden Discount (Custom)", which still starts with the constant
                    // that FindOverriddenDiscount searches for.
                    OldOverride.Name = OVERRIDDEN_DISCOUNT + " (Custom)";
                    OldOverride.Visible = true;
                    oLI.Discounts.Add(OldOverride);
                    Result = true;
                }
                else
                {
                    // if new dealer discount != current dealer discount, 
                    // then need to make some adjustments
                    Result = (newValue != OldOverride.ValueD);
                }
                //whether we need to re-Save or not, we apply these filters,
                //because we are calling this function to enforce a different discount
                OldOverride.Custom = true;
                // These assignments run on both the create and update paths, so the entry always
                // ends up custom-flagged, holding the new amount and type, with the line flag on.
                OldOverride.ValueD = newValue;
                OldOverride.ModOverrideType = Type;
                oLI.OverrideDealerDiscount = true;
            }                 
            return Result;
        }

        /// <summary>
        /// Iterates the master itself and casts each element to IPriceFields; any element that
        /// isn't one throws InvalidCastException.
        /// </summary>
        public static void UpdatePricing(clsLineItemMaster oLIM, float fCustomerDiscount, bool discountUserEnteredParts)
        {
            foreach (Object o in oLIM)
            {
                IPriceFields oLI = (IPriceFields)o;
                UpdatePricing(oLI, fCustomerDiscount, discountUserEnteredParts);
            }
        }

        /// <summary>
        /// Rescales each non-custom, non-override discount so it keeps its share when list prices
        /// change. A null list of old modifiers is treated as empty.
        /// </summary>
        private static void UpdateDiscounts(clsLineItem oLI, clsNameValueVisibleList OldPriceMods)
        {
            if (OldPriceMods == null)
            {
                OldPriceMods = new clsNameValueVisibleList(0);
            }
            // Assumption: Urgent is part of the net amount.  Therefore, it must be recalculated according to the discount
            // Assuming urgent exists, go find it
            foreach (clsNameValueVisible oPriceMod in oLI.Discounts)
            {
                if ((!oPriceMod.Custom && !oPriceMod.Override))
                {
                    Double OldTotalValueByCode;
                    Double NewTotalValueByCode;
                    // If either modifier list is empty, the whole-line ratio from
                    // OriginalListPrice to ListPrice is used. Otherwise the old and new totals of
                    // the modifier subset selected by the discount's Grouper are compared, so each
                    // discount follows only the modifiers it belongs to.
                    if ((OldPriceMods.Count == 0) || (oLI.PricingModifiers.Count == 0))
                    {
                        OldTotalValueByCode = oLI.OriginalListPrice;
                        NewTotalValueByCode = oLI.ListPrice;
                    }
                    else
                    {
                        OldTotalValueByCode = OldPriceMods.Subset(oPriceMod.Grouper).TotalAmount;
                        // PricingModifiers is copied into a new typed list so its Subset can be
                        // taken the same way as for the old modifiers.
                        NewTotalValueByCode = new clsNameValueVisibleList((IEnumerable<clsNameValueVisible>)oLI.PricingModifiers).Subset(oPriceMod.Grouper).TotalAmount;
                    }
                    Pricing.UpdateDiscount(oPriceMod, OldTotalValueByCode, NewTotalValueByCode);
                }
            }
        }

        /// <summary>
        /// Keeps the discount at the same fraction of the list price: 30 off an old list of 200
        /// becomes 37.5 on a new list of 250. The result is rounded to two places with Math.Round's
        /// default midpoint-to-even rule. It is skipped when the old price is zero, which would
        /// divide by zero, and when the price is unchanged.
        /// </summary>
        private static void UpdateDiscount(clsNameValueVisible disc, Double OldListPrice, Double NewListPrice)
        {
            if ((OldListPrice != 0) && (OldListPrice != NewListPrice))
            {
                Double dNewDiscount = (disc.ValueD / OldListPrice) * NewListPrice;
                disc.ValueD = Math.Round(dNewDiscount, 2);
            }
        }

        public static void UpdateListPrice(clsLineItem oLI, clsNameValueVisibleList OldMods, bool RecalculateDiscounts)
        {
            // Captured before the overwrite because the override rescale at the end needs the old
            // list price.
            Double OldListPrice = oLI.ListPrice;
            // The new ListPrice must be set before UpdateDiscounts runs, because its fallback path
            // reads oLI.ListPrice as the new total. DealerPrice isn't changed here;
            // UpdateDealerPrice is what applies the rescaled discounts.
            oLI.ListPrice = TotalValue(oLI.PricingModifiers);
            oLI.ManufacturerPrice = oLI.ListPrice;
            oLI.ManufacturerExtendedPrice = Pricing.ComputeExtendedPrice(oLI.Quantity, oLI.ManufacturerPrice);
            oLI.ManufacturerExtendedCost = Pricing.ComputeExtendedPrice(oLI.Quantity, oLI.ManufacturerCost);

            if (RecalculateDiscounts)
            {
                UpdateDiscounts(oLI, OldMods);
            }

            // if there is an overridden dealer discount for this line and the list price has changed
            // then we must change the override discount amount so that the discount % does not change
            if (oLI.OverrideDealerDiscount && OldListPrice != 0.0)
            {
                // UpdateDiscounts skips entries flagged Custom or Override, so the override is
                // rescaled only here, using the whole-line ratio, and never twice.
                clsNameValueVisible oDiscount = FindOverriddenDiscount(oLI.Discounts);
                if (oDiscount != null)
                {
                    UpdateDiscount(oDiscount, OldListPrice, oLI.ListPrice);
                }
            }
        }

        /// <summary>
        /// Shorthand that lets an overridden dealer price take precedence.
        /// </summary>
        static public Boolean UpdateDealerPrice(IPriceFields oLI, float fQuoteDiscount, Boolean CanUpdateQuoteDiscount, Boolean discountUserEnteredParts)
        {
            return UpdateDealerPrice(oLI, fQuoteDiscount, CanUpdateQuoteDiscount, discountUserEnteredParts, false);
        }

        /// <summary>
        /// Branches in priority order: an overridden dealer price, then an overridden dealer
        /// discount, then a quote discount above -1, then a rebuild from the existing Discounts.
        /// Values of -1 or lower act as "no quote discount". The result is false only when a quote
        /// discount applies but CanUpdateQuoteDiscount forbids the change.
        /// </summary>
        static public Boolean UpdateDealerPrice(IPriceFields oLI, float fQuoteDiscount, Boolean CanUpdateQuoteDiscount, Boolean discountUserEnteredParts, Boolean ApplyDiscountsEvenThoughOverriddenDealerPrice)
        {
            Boolean result;
            // If user has overridden the Dealer Price,
            // Recalculate Extended Price
            if (oLI.OverrideDealerPrice && !ApplyDiscountsEvenThoughOverriddenDealerPrice)
            {
                oLI.DealerExtendedPrice = Pricing.ComputeExtendedPrice(oLI.Quantity, oLI.DealerPrice);
                result = true;
            }
            // Else if the user has overridden the dealer discount for this line
            else if (oLI.OverrideDealerDiscount)
            {
                // Find the value of the override and calculate the new dealer price
                clsNameValueVisible oDiscount = Pricing.FindOverriddenDiscount(oLI.Discounts);
                result = true;
                {
                    Double OverrideValue = 0.0;
                    if (oDiscount != null)
                    {
                        OverrideValue = oDiscount.ValueD;
                    }
                    // A manual line whose override amount is zero, or whose override entry is
                    // missing, keeps its current dealer price and extended price.
                    if (oLI.ConfiguratorType != ConfiguratorTypes.ManualLineType || OverrideValue != 0.0)
                    {
                            oLI.DealerPrice = oLI.ListPrice - OverrideValue;
                            oLI.DealerExtendedPrice = Pricing.ComputeExtendedPrice(oLI.Quantity, oLI.DealerPrice);
                    }
                }
            }
                // Else if the new dealer discount for this line if positive
            else if (fQuoteDiscount > -1.0F)
            {
                // If this item needs to be updated, update it
                if (CanUpdateQuoteDiscount)
                {
                    // Recalcuate individual Extended Amounts
                    UpdatePricing(oLI, fQuoteDiscount, discountUserEnteredParts);
                    result = true;
                }
                    // Otherwise - this item does not need to be updated and forces the Quote's Discount to be 
                    // set to blank
                else
                {
                    result = false;
                }
            }
                // Otherwise, recalculate the Extended Amount
            else
            {
                result = true;
                // Recalcuate individual Extended Amounts
                double totalDiscounts = Pricing.TotalValue(oLI.Discounts);
                oLI.DealerPrice = oLI.ListPrice - totalDiscounts;
                oLI.DealerExtendedPrice = Pricing.ComputeExtendedPrice(oLI.Quantity, oLI.DealerPrice);
            }
            return result;
        }

        /// <summary>
        /// Returns the first entry whose name starts with the override constant, or null. Each
        /// element is cast, so a foreign object throws, and an entry with a null Name throws at
        /// StartsWith.
        /// </summary>
        static public clsNameValueVisible FindOverriddenDiscount(ArrayList discounts)
        {
            clsNameValueVisible result = null;
            for (int i = 0; i < discounts.Count; i++)
            {
                clsNameValueVisible nv = (clsNameValueVisible)(discounts[i]);
                if (nv.Name.StartsWith(OVERRIDDEN_DISCOUNT))
                {
                    result = nv; break;
                }
            }
            return result;
        }

        /// <summary>
        /// Same search over the typed list, without the per-element cast.
        /// </summary>
        static public clsNameValueVisible FindOverriddenDiscount(clsNameValueVisibleList discounts)
        {
            clsNameValueVisible result = null;
            for (int i = 0; i < discounts.Count; i++)
            {
                clsNameValueVisible nv = discounts[i];
                if (nv.Name.StartsWith(OVERRIDDEN_DISCOUNT))
                {
                    result = nv; break;
                }
            }
            return result;
        }

        /// <summary>
        /// fCustomerDiscount is a whole-number percent: 15 on a list of 200 stores a "Discount" of
        /// 30 and sets the dealer price to 170. Clearing Discounts first removes every earlier
        /// entry, including any override entry, so the line ends up with at most this one discount.
        /// </summary>
        static public void UpdatePricing(IPriceFields oLI, float fCustomerDiscount, Boolean discountUserEnteredParts)
        {
            // if we are not overriding dealer price then recalculate
            if (oLI.OverrideDealerPrice == false)
            {
                // Only add a Discount Price Item if the criterea are met
                if (fCustomerDiscount > -1.0f)
                {
                    oLI.Discounts.Clear();
                    clsNameValueVisible oPriceMod;
                    // If this line item is a user-entered part and the discountUserEnteredPartsConfigSetting setting is on,
                    // apply the discount to the line.
                    if (oLI.ConfiguratorType == ZALDETIA.CommonLibrary.ConfiguratorTypes.NonConfigPart)
                    {
                        // Since && binds tighter than ||, this reads as "has a product code, or
                        // user-entered parts may be discounted". Without either, the dealer price
                        // is reset to list and no discount entry is added.
                        if (oLI.ProductCode != null && oLI.ProductCode.Length > 0
                            ||  discountUserEnteredParts) // new condition, if it is a user entered part, ok to discount.
                        {
                            oPriceMod = new clsNameValueVisible("Discount", (oLI.ListPrice * (fCustomerDiscount / 100f)).ToString(), false);
                            oLI.Discounts.Add(oPriceMod);
                            oLI.DealerPrice = oLI.ListPrice - (oLI.ListPrice * (fCustomerDiscount / 100f));
                        }
                        else
                        {
                            oLI.DealerPrice = oLI.ListPrice;
                        }
                    }
                    // Line item is any type other than user-entered part, so apply the discount to the line.
                    else
                    {
                        oPriceMod = new clsNameValueVisible("Discount", (oLI.ListPrice * (fCustomerDiscount / 100f)).ToString(), false);
                        oLI.Discounts.Add(oPriceMod);
                        oLI.DealerPrice = oLI.ListPrice - (oLI.ListPrice * (fCustomerDiscount / 100f));
                    }
                }

                // Recalcuate individual Extended Amounts
                oLI.DealerExtendedPrice = Pricing.ComputeExtendedPrice(oLI.Quantity, oLI.DealerPrice);
            }
            // The manufacturer fields are refreshed even when the dealer price is overridden.
            oLI.ManufacturerPrice = oLI.ListPrice;
            oLI.ManufacturerExtendedPrice = Pricing.ComputeExtendedPrice(oLI.Quantity, oLI.ManufacturerPrice);
            oLI.ManufacturerExtendedCost = Pricing.ComputeExtendedPrice(oLI.Quantity, oLI.ManufacturerCost);
        }

        /// <summary>
        /// Shorthand with no customer price items, no manual-line copy and no pricing preferences.
        /// </summary>
        public static void UpdateMargin(clsLineItemMaster oLIM, Boolean twoStepUser, Boolean twoStepManager, MarkupTypes markupType, QuoteTypes quoteType, Boolean UseCustomerListPrice, Boolean respectPriceLock,
            Boolean UseCustomerListPriceCodes, DiscountCodeList CustomerListPriceCodes, DiscountCodeList DiscountCodes,
            Boolean UseBestDiscountCodePercentage, UserContexts UserContext,
            TwoStepCompanyMarkupPriceTypes twoStepBasePriceType, TwoStepCompanyDiscountList twoStepCompanyDiscounts)
        {
            UpdateMargin(oLIM, (CustomerPriceItemList)null, twoStepUser, twoStepManager, markupType, quoteType, UseCustomerListPrice, respectPriceLock,
                UseCustomerListPriceCodes, CustomerListPriceCodes, DiscountCodes,
                UseBestDiscountCodePercentage, UserContext, false, twoStepBasePriceType, twoStepCompanyDiscounts, (CustomerPriceItemList)null);
        }

        /// <summary>
        /// Shorthand that passes no pricing preferences.
        /// </summary>
        public static void UpdateMargin(clsLineItemMaster oLIM, CustomerPriceItemList customerPriceItemList, Boolean twoStepUser, Boolean twoStepManager, MarkupTypes markupType, QuoteTypes quoteType, Boolean UseCustomerListPrice, Boolean respectPriceLock,
            Boolean UseCustomerListPriceCodes, DiscountCodeList CustomerListPriceCodes, DiscountCodeList DiscountCodes,
            Boolean UseBestDiscountCodePercentage, UserContexts UserContext, Boolean CopyDealerPriceToCustomerPriceForManualLines,
            TwoStepCompanyMarkupPriceTypes twoStepBasePriceType, TwoStepCompanyDiscountList twoStepCompanyDiscounts)
        {
            UpdateMargin(oLIM, customerPriceItemList, twoStepUser, twoStepManager, markupType, quoteType, UseCustomerListPrice, respectPriceLock,
                UseCustomerListPriceCodes, CustomerListPriceCodes, DiscountCodes,
                UseBestDiscountCodePercentage, UserContext, CopyDealerPriceToCustomerPriceForManualLines, twoStepBasePriceType, twoStepCompanyDiscounts, (CustomerPriceItemList)null);
        }

        /// <summary>
        /// Sorts the customer price items once into non-tiered items, tiered items used as they
        /// are, and per-line prorated copies of amount-style tiered items. Each line then gets its
        /// own ordered list and is passed to the per-line overload with child recursion on.
        /// </summary>
        public static void UpdateMargin(clsLineItemMaster oLIM, CustomerPriceItemList customerPriceItemList, Boolean twoStepUser, Boolean twoStepManager, MarkupTypes markupType, QuoteTypes quoteType, Boolean UseCustomerListPrice, Boolean respectPriceLock,
            Boolean UseCustomerListPriceCodes, DiscountCodeList CustomerListPriceCodes, DiscountCodeList DiscountCodes,
            Boolean UseBestDiscountCodePercentage, UserContexts UserContext, Boolean CopyDealerPriceToCustomerPriceForManualLines,
            TwoStepCompanyMarkupPriceTypes twoStepBasePriceType, TwoStepCompanyDiscountList twoStepCompanyDiscounts,
            CustomerPriceItemList customerPricingPreferences)
        {
            CustomerPriceItemList AllTypes = new CustomerPriceItemList();
            CustomerPriceItemList TotalAmountTypes = new CustomerPriceItemList();

            CustomerPriceItemDictionary TotalAmountTypesWithTransformedValues = new CustomerPriceItemDictionary();
            Boolean HasTieredDiscount = false;

            if (customerPriceItemList != null)
            {
                foreach (CustomerPriceItem item in customerPriceItemList)
                {
                    // Type is a flags value, so the tiered bit is tested with a mask and an item
                    // can carry other bits too.
                    if ((item.Type & CustomerPriceItem.Types.Tiered) == CustomerPriceItem.Types.Tiered)
                    {
                        HasTieredDiscount = true;

                        if (item.TieredDiscountType == CustomerPriceItem.TieredDiscountTypes.AdditionalUnits
                            || item.TieredDiscountType == CustomerPriceItem.TieredDiscountTypes.Amount)
                        {
                            // We need to know the full list total of all the lines so we can calculate
                            // accurate proration percentages
                            double total = 0.0;
                            // Unit list prices are summed without weighting by quantity, and the
                            // total is recomputed for each amount-style tiered item.
                            foreach (clsLineItem oLI in oLIM.LineItems)
                            {
                                total = total + oLI.CustomerListPrice;
                            }

                            // We need to proration the amounts and create a new list item for each line
                            foreach (clsLineItem oLI in oLIM.LineItems)
                            {
                                // Each line gets a share in proportion to its list price: lines
                                // listing 300 and 700 split a tiered amount of 50 into 15 and 35.
                                // A zero total makes every share NaN.
                                double amount = (oLI.CustomerListPrice / total) * item.TieredDiscountValue;
                                CustomerPriceItem newItem = new CustomerPriceItem(item);
                                newItem.TieredDiscountValue = amount;
                                TotalAmountTypesWithTransformedValues.Add(oLI.ID, newItem);
                            }
                        }
                        else
                        {
                            TotalAmountTypes.Add(item);
                        }
                    }
                    else
                    {
                        AllTypes.Add(item);
                    }
                }
            }

            foreach (clsLineItem oLI in oLIM.LineItems)
            {
                CustomerPriceItemList newList = new CustomerPriceItemList();

                // We must do this in order, pipe first, then tiered, then amounts
                // Non-tiered goes first
                newList.AddRange(AllTypes);

                // Tiered go second
                if (HasTieredDiscount)
                {
                    // A line with a prorated copy gets only that copy, in place of the as-is
                    // tiered items.
                    if (TotalAmountTypesWithTransformedValues.ContainsKey(oLI.ID))
                    {
                        newList.Add(TotalAmountTypesWithTransformedValues[oLI.ID]);
                    }
                    else
                    {
                        newList.AddRange(TotalAmountTypes);
                    }
                }

                // The master's BrandID is passed down, and children are always recursed into.
                UpdateMargin(oLI, newList, twoStepUser, twoStepManager, markupType, quoteType, UseCustomerListPrice, respectPriceLock, true,
                    UseCustomerListPriceCodes, CustomerListPriceCodes, DiscountCodes,
                    UseBestDiscountCodePercentage, UserContext, oLIM.BrandID, CopyDealerPriceToCustomerPriceForManualLines,
                    twoStepBasePriceType, twoStepCompanyDiscounts, customerPricingPreferences);
            }
        }

        /// <summary>
        /// Shorthand that doesn't copy the dealer price to the customer price on manual lines.
        /// </summary>
        public static void UpdateMargin(ArrayList alLI, CustomerPriceItemList customerPriceItemList,
             Boolean twoStepUser, Boolean twoStepManager, MarkupTypes markupType,
             QuoteTypes quoteType, Boolean UseCustomerListPrice, Boolean respectPriceLock,
             bool RecurseThroughChildren,
             Boolean UseCustomerListPriceCodes, DiscountCodeList CustomerListPriceCodePreferences, DiscountCodeList DiscountCodePreferences,
             Boolean UseBestDiscountCodePercentage, int BrandID, TwoStepCompanyMarkupPriceTypes twoStepBasePriceType,
            TwoStepCompanyDiscountList twoStepCompanyDiscounts)
        {
            UpdateMargin(alLI, customerPriceItemList, twoStepUser, twoStepManager, markupType, quoteType, UseCustomerListPrice, respectPriceLock, RecurseThroughChildren,
                UseCustomerListPriceCodes, CustomerListPriceCodePreferences, DiscountCodePreferences,
                UseBestDiscountCodePercentage, BrandID, false, twoStepBasePriceType, twoStepCompanyDiscounts);
        }

        public static void UpdateMargin(ArrayList alLI, CustomerPriceItemList customerPriceItemList,
            Boolean twoStepUser, Boolean twoStepManager, MarkupTypes markupType,
            QuoteTypes quoteType, Boolean UseCustomerListPrice, Boolean respectPriceLock,
            bool RecurseThroughChildren,
            Boolean UseCustomerListPriceCodes, DiscountCodeList CustomerListPriceCodePreferences, DiscountCodeList DiscountCodePreferences,
            Boolean UseBestDiscountCodePercentage, int BrandID, Boolean CopyDealerPriceToCustomerPriceForManualLines, 
            TwoStepCompanyMarkupPriceTypes twoStepBasePriceType, TwoStepCompanyDiscountList twoStepCompanyDiscounts)
        {
            // Each element is cast to IPriceFields and updated with the MCP user context and no
            // pricing preferences; a non-matching element throws.
            foreach (Object o in alLI)
            {
                IPriceFields item = (IPriceFields)o;
                UpdateMargin(item, customerPriceItemList, twoStepUser, twoStepManager, markupType, quoteType, UseCustomerListPrice, respectPriceLock, RecurseThroughChildren,
                    UseCustomerListPriceCodes, CustomerListPriceCodePreferences, DiscountCodePreferences,
                    UseBestDiscountCodePercentage, UserContexts.MCP, BrandID, CopyDealerPriceToCustomerPriceForManualLines, 
                    twoStepBasePriceType, twoStepCompanyDiscounts, null);
            }
        }
        #endregion
    }
}
