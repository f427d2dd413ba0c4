using System;
using System.Collections.Generic;
using System.Linq;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.NameValue;
using TraceTool;

namespace ZALDETIA.CommonLibrary
{

    #region Pricing base class

    public abstract partial class Pricing
    {
        /// <summary>
        /// Applies the given tax amounts and tax code to the lines of the quote and returns true if
        /// any line's tax field was updated. An empty LineItemMasterID processes every line item
        /// master. Each entry in the list must be one of the four customer or dealer tax field
        /// types, or the inner loop throws InvalidOperationException.
        /// </summary>
        public static bool UpdateTaxes(List<KeyValuePair<TaxFieldTypes, Double>> listTaxFieldTypesAndAmount,
                                       bool ForDefaulting,
                                       ZALDETIA.CommonLibrary.Quotation.clsQuotation oQuote,
                                       System.Guid LineItemMasterID,
                                       int TaxCodeID,
                                       bool bInstallationLinesEnabled,
                                       bool bServiceOrderEnabled,
                                       bool AutoUpdateInstalltionLineTaxes,
                                       bool bApplyDealerTaxToServiceOrderLines,
                                       bool DisableUpdateNewTaxCodeRatesToQuote)
        {
            bool retVal = false;
            foreach (ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster li in oQuote.LineItemMasters)
            {
                if ((LineItemMasterID == System.Guid.Empty) || (LineItemMasterID == li.LineItemMasterID))  //empty means all LineItemMaster's.  Otherwise, only process the given LineItemMaster.
                {
                    foreach (ZALDETIA.CommonLibrary.Quotation.clsLineItem line in li.LineItems)
                    {
                        // Installation lines are skipped only when installation lines are enabled,
                        // auto-update of their taxes is off and the line is an installation line.
                        if ((AutoUpdateInstalltionLineTaxes || bInstallationLinesEnabled == false) || (line.Installable == Quotation.Installable.IsInstallaLine) == false) //Skip 'InstallationLines' if auto-update installation tax is turned off.
                        {
                            if ((bServiceOrderEnabled == false) || (line.ConfiguratorType != ConfiguratorTypes.ServiceOrder  || bApplyDealerTaxToServiceOrderLines)) //Skip 'ServiceOrder' lines unless dealer taxes should be applied to service order lines.
                            {
                                // Dealer vendor lines are processed only when their pricing is
                                // vendor independent.
                                if (li.IsDealerVendorLine == false || li.VendorIndependentPricing) //Skip Dealer Vendor Lines unless this is a single vendor and they are Dealer Pricing independent. 
                                {
                                    //*************************************************************
                                    // Check to see if the <clsTaxCode> matches what the line has as
                                    // its default <clsTaxCode>.  If so, then the <clsTaxCode> hasn't
                                    // change, and nothing needs to be done!
                                    //*************************************************************
                                    int currentLineTaxCodeID = 0;
                                    // Tax1 and Tax3 compare through currentTaxAmount, while Tax2
                                    // and Tax4 compare through currentFixedTaxAmount. When the
                                    // list holds several entries of the same kind, the last one
                                    // wins, and the tax code ID compared is the one from the last
                                    // entry.
                                    double currentTaxAmount = 0;
                                    double currentFixedTaxAmount = 0;
                                    double newTaxAmount = 0;
                                    double newFixedTaxAmount = 0;

                                    foreach (KeyValuePair<TaxFieldTypes, double> taxTypeAndAmount in listTaxFieldTypesAndAmount)
                                    {
                                        switch (taxTypeAndAmount.Key)
                                        {
                                            case TaxFieldTypes.CustomerTax1:
                                                currentLineTaxCodeID = line.Tax1ClientsTaxCodeID;
                                                currentTaxAmount = line.Tax1;
                                                newTaxAmount = taxTypeAndAmount.Value;
                                                break;
                                            case TaxFieldTypes.CustomerTax2:
                                                currentLineTaxCodeID = line.Tax2ClientsTaxCodeID;
                                                currentFixedTaxAmount = line.Tax2;
                                                newFixedTaxAmount = taxTypeAndAmount.Value;
                                                break;
                                            case TaxFieldTypes.DealerTax1:
                                                currentLineTaxCodeID = line.Tax3ClientsTaxCodeID;
                                                currentTaxAmount = line.Tax3;
                                                newTaxAmount = taxTypeAndAmount.Value;
                                                break;
                                            case TaxFieldTypes.DealerTax2:
                                                currentLineTaxCodeID = line.Tax4ClientsTaxCodeID;
                                                currentFixedTaxAmount = line.Tax4;
                                                newFixedTaxAmount = taxTypeAndAmount.Value;
                                                break;
                                            default:
                                                throw new InvalidOperationException();
                                        }
                                    }

                                    // The line is updated when its tax code differs from TaxCodeID
                                    // or was never set (0). It is also updated when new rates
                                    // differ from the current ones, unless
                                    // DisableUpdateNewTaxCodeRatesToQuote suppresses rate-only
                                    // changes.
                                    if ((currentLineTaxCodeID != TaxCodeID) || (currentLineTaxCodeID == 0)
                                       || (!DisableUpdateNewTaxCodeRatesToQuote && ((currentTaxAmount != newTaxAmount) || (currentFixedTaxAmount != newFixedTaxAmount))))
                                    {
                                        //*************************************************************
                                        // The <clsTaxCode> is different on this line.
                                        // Alter the <clsLineItem.Tax1> or <clsLineItem.Tax2> field to be 
                                        // the default <clsTaxCode>.
                                        //*************************************************************
                                        retVal |= UpdateTaxField(listTaxFieldTypesAndAmount, line, ForDefaulting);

                                        // The new tax code ID is stamped only on the tax fields
                                        // named in the list, so fields not passed keep their old
                                        // code.
                                        foreach (KeyValuePair<TaxFieldTypes, double> taxTypeAndAmount in listTaxFieldTypesAndAmount)
                                        {
                                            switch (taxTypeAndAmount.Key)
                                            {
                                                case TaxFieldTypes.CustomerTax1:
                                                    line.Tax1ClientsTaxCodeID = TaxCodeID;
                                                    break;
                                                case TaxFieldTypes.CustomerTax2:
                                                    line.Tax2ClientsTaxCodeID = TaxCodeID;
                                                    break;
                                                case TaxFieldTypes.DealerTax1:
                                                    line.Tax3ClientsTaxCodeID = TaxCodeID;
                                                    break;
                                                case TaxFieldTypes.DealerTax2:
                                                    line.Tax4ClientsTaxCodeID = TaxCodeID;
                                                    break;
                                            }
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
            }
            return retVal;
        }

        /// <summary>
        /// Applies the tax code's freight, handling and miscellaneous taxable defaults to every
        /// line and its children in the quote. A null tax code changes nothing and returns false.
        /// </summary>
        public static bool CopyDealerChargesTaxableAllLines(clsQuotation oQuote,
                                                            ClientTaxCode oCTC)
        {
            bool retVal = false;

            if (oCTC != null)
            {
                foreach (ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster oLIM in oQuote.LineItemMasters)
                {
                    foreach (ZALDETIA.CommonLibrary.Quotation.clsLineItem oLI in oLIM.LineItems)
                    {
                        // The call comes before the || so it runs for every line even after retVal
                        // is already true.
                        retVal = Pricing.SetDefaultDealerChargesTaxable(oLI,
                                                                        oCTC)
                                 || retVal; //Maintain any truth value already found.
                    }
                }
            }

            return retVal;
        }

        /// <summary>
        /// Same as CopyDealerChargesTaxableAllLines but only for the line item master with the
        /// given ID. It stops after the first match and returns false if none matches.
        /// </summary>
        public static bool DefaultDealerChargesTaxable(clsQuotation oQuote,
                                                       System.Guid LineItemMasterID,
                                                       ClientTaxCode oCTC)
        {
            bool retVal = false;

            foreach (ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster oLIM in oQuote.LineItemMasters)
            {
                if (oLIM.LineItemMasterID == LineItemMasterID)
                {
                    //Default charges on the line
                    foreach (ZALDETIA.CommonLibrary.Quotation.clsLineItem oLI in oLIM.LineItems)
                    {
                        retVal = Pricing.SetDefaultDealerChargesTaxable(oLI,
                                                                        oCTC)
                                 || retVal; //Maintain any truth value already found.
                    }

                    break;
                }
            }
            return retVal;
        }

        //this method should only be used to set a top line LI DealerFreightTaxable ,DealerHandlingTaxable and DealerMiscTaxable
        public static bool SetDefaultDealerChargesTaxable(ZALDETIA.CommonLibrary.Quotation.clsLineItem oLI,
                                                          ClientTaxCode oCTC)
        {
            // Recurses into child lines and returns true if any flag on this line or a descendant
            // changed. A null tax code changes nothing.
            bool retVal = false;

            if (oCTC != null)
            {
                //Default the freight and handling
                if (oLI.DealerFreightTaxable != oCTC.ShippingTaxableDefault)
                {
                    retVal = true;
                    oLI.DealerFreightTaxable = oCTC.ShippingTaxableDefault;
                }

                if (oLI.DealerHandlingTaxable != oCTC.HandlingTaxableDefault)
                {
                    retVal = true;
                    oLI.DealerHandlingTaxable = oCTC.HandlingTaxableDefault;
                }

                if (oLI.DealerMiscTaxable != oCTC.MiscTaxableDefault)
                {
                    retVal = true;
                    oLI.DealerMiscTaxable = oCTC.MiscTaxableDefault;
                }
                //Loop through the children
                foreach (ZALDETIA.CommonLibrary.Quotation.clsLineItem oSubLI in oLI.LineItems)
                {
                    retVal = Pricing.SetDefaultDealerChargesTaxable(oSubLI,
                                                                    oCTC)
                             || retVal; //Maintain any truth value already found.
                }
            }

            return retVal;
        }

        public enum DiscountCodePercentageType
        {
            UseLowestValue = 0,
            UseHighestValue,
            UseSum,
            MinimumDiscountPercentage = UseLowestValue, MaximumDiscountPercentage = UseHighestValue, AddAllDiscountsTogether = UseSum
        }

        private enum PriceTraceIndent
        {
            None = 0,
            Indent,
            UnIndent,
        }

        /// <summary>
        /// Replaces tax3 and tax4 with the tax code's group totals when a code is given, otherwise
        /// keeps the passed values. A tax-exempt call, or no code with both values at or below
        /// zero, leaves both values untouched and unrounded. With useCustomerPrice the values are
        /// divided by 100, so 8.25 becomes 0.0825. A precision of -1 skips rounding.
        /// </summary>
        public static void GetClientTaxCodePercentage(ClientTaxCode clientTaxCode,
                                                      ref double tax3,
                                                      ref double tax4,
                                                      bool isTaxExempt,
                                                      bool useCustomerPrice,
                                                      int percentRoundingPrecision)
        {
            if (isTaxExempt ||
                (clientTaxCode == null && tax3 <= 0 && tax4 <= 0))
            {
                return;
            }

            if (clientTaxCode != null)
            {
                tax3 = clientTaxCode.GetTotalTaxForGroup(ClientTaxCodeGroups.GroupOne);
                tax4 = clientTaxCode.GetTotalTaxForGroup(ClientTaxCodeGroups.GroupTwo);
            }


            if (useCustomerPrice)
            {
                tax3 = tax3 / 100;
                tax4 = tax4 / 100;
            }

            int rounder = percentRoundingPrecision;

            if (rounder != -1)
            {
                tax3 = Math.Round(tax3, rounder, MidpointRounding.AwayFromZero);
                tax4 = Math.Round(tax4, rounder, MidpointRounding.AwayFromZero);
            }
        }

        #region Write Pricing Trace Output

        /// <summary>
        /// This overload sends regardless of EnablePriceTotalsTrace.
        /// </summary>
        private static void WritePriceTrace(string leftMessage, int colorID, int colID)
        {
            TTrace.Debug.SendBackgroundColor(leftMessage, colorID, colID);
        }

        private static void WritePriceTrace(string leftMessage)
        {
            WritePriceTrace(leftMessage, null, PriceTraceIndent.None);
        }

        private static void WritePriceTrace(string leftMessage, PriceTraceIndent messageFlag)
        {
            WritePriceTrace(leftMessage, null, messageFlag);
        }

        /// <summary>
        /// An empty or null right message sends only the left message.
        /// </summary>
        private static void WritePriceTrace(string leftMessage, string rightMessage, PriceTraceIndent messageFlag)
        {
            if (EnablePriceTotalsTrace)
            {
                switch (messageFlag)
                {
                    case PriceTraceIndent.None:
                        if (!string.IsNullOrEmpty(rightMessage))
                        {
                            TTrace.Debug.Send(leftMessage, rightMessage);
                        }
                        else
                        {
                            TTrace.Debug.Send(leftMessage);
                        }
                        break;
                    case PriceTraceIndent.Indent:
                        if (!string.IsNullOrEmpty(rightMessage))
                        {
                            TTrace.Debug.Indent(leftMessage, rightMessage);
                        }
                        else
                        {
                            TTrace.Debug.Indent(leftMessage);
                        }
                        break;
                    case PriceTraceIndent.UnIndent:
                        if (!string.IsNullOrEmpty(rightMessage))
                        {
                            TTrace.Debug.UnIndent(leftMessage, rightMessage);
                        }
                        else
                        {
                            TTrace.Debug.UnIndent(leftMessage);
                        }
                        break;
                }
            }
        }

        private static void WritePriceTrace(string leftMessage, object dumpObject)
        {
            if (EnablePriceTotalsTrace)
            {
                TTrace.Debug.SendObject(leftMessage, dumpObject, TraceDisplayFlags.ShowFields);
            }
        }

        #endregion Write Pricing Trace Output

        #region Dealer Price Overrides

        /// <summary>
        /// A null price clears an existing override, and a price equal to the current one changes
        /// nothing. On any change, a previously overridden discount is removed and the markups are
        /// zeroed before the dealer price is recalculated. A null quoteDiscount is passed on as -1.
        /// </summary>
        public static bool ApplyDealerPriceOverride(clsLineItem lineItem, double? newDealerPrice, float? quoteDiscount = null, bool canUpdateQuoteDiscount = false, bool quoteDiscountIncludesUserEnteredParts = false)
        {
            bool madeChanges = false;

            if (newDealerPrice.HasValue) // Apply new override, if price was overridden
            {
                if (newDealerPrice.Value != lineItem.DealerPrice)
                {
                    lineItem.DealerPrice = newDealerPrice.Value;
                    lineItem.OverrideDealerPrice = true;

                    // Clear/update some related dealer fields
                    lineItem.OverriddenDealerPrice = newDealerPrice.Value;

                    madeChanges = true;
                }
            }
            else if (lineItem.OverrideDealerPrice) // Reset flag, if price was reset
            {
                lineItem.OverrideDealerPrice = false;
                lineItem.OverriddenDealerPrice = 0.0;

                madeChanges = true;
            }

            if (madeChanges)
            {
                // The markups are reset only when such an overridden discount was found.
                clsNameValueVisible overriddenDealerDiscount = FindOverriddenDiscount(lineItem.Discounts);
                if (overriddenDealerDiscount != null)
                {
                    // Old discount was used to override the price, so remove it...
                    lineItem.Discounts.Remove(overriddenDealerDiscount);

                    // ... and reset all markup fields.
                    lineItem.OverrideDealerDiscount = false;
                    lineItem.DealerMarkupPct = 0.0;
                    lineItem.DealerMarkupAmt = 0.0;
                }

                // Update dealer price, and dependent customer price, for line
                UpdateDealerPrice(lineItem, quoteDiscount ?? -1f, canUpdateQuoteDiscount, quoteDiscountIncludesUserEnteredParts);
            }

            return madeChanges;
        }

        /// <summary>
        /// The percentage is given in whole percent, so 15 becomes 0.15 before the discounts are
        /// replaced. The call does nothing when no percentage is given, or when the price is
        /// overridden and applying over the override is not allowed.
        /// </summary>
        public static bool ApplyDealerDiscountOverride(clsLineItem lineItem, double? discountPercentage, bool applyDiscountsEvenThoughOverriddenDealerPrice, PriceModOverrideType modType = PriceModOverrideType.GlobalChange, float? quoteDiscount = null, bool canUpdateQuoteDiscount = false, bool quoteDiscountIncludesUserEnteredParts = false)
        {
            bool madeChanges = false;

            // Applying over an overridden price clears the override flag and any markups, and each
            // of these counts as a change.
            if (discountPercentage.HasValue && (!lineItem.OverrideDealerPrice || applyDiscountsEvenThoughOverriddenDealerPrice)) // Apply discount, if a new one is specified and price wasn't overridden (or we should apply this discount even when price was overridden)
            {
                if (lineItem.OverrideDealerPrice) // Clear price override
                {
                    lineItem.OverrideDealerPrice = false;
                    madeChanges = true;
                }

                if ((lineItem.DealerMarkupAmt != 0) || (lineItem.DealerMarkupPct != 0.0)) // Clear markups
                {
                    lineItem.DealerMarkupAmt = lineItem.DealerMarkupPct = 0.0;
                    madeChanges = true;
                }

                double discountPercentageAsFraction = discountPercentage.Value / 100.0;

                // Replace all previous discounts
                if (OverrideDealerDiscounts(lineItem, discountPercentageAsFraction, true, modType, true))
                {
                    // Update customer price only if override discounts changed anything
                    madeChanges |= UpdateDealerPrice(lineItem, quoteDiscount ?? -1f, canUpdateQuoteDiscount, quoteDiscountIncludesUserEnteredParts, applyDiscountsEvenThoughOverriddenDealerPrice);
                }
            }

            return madeChanges;
        }

        /// <summary>
        /// Markups are stored on the line and the dealer price is expressed as a discount amount
        /// off the list price. For example, a list price of 100 with a new price of 110 gives a
        /// discount amount of -10.
        /// </summary>
        public static bool ApplyDealerMarkups(clsLineItem lineItem, ZALDETIA.CommonLibrary.Quotation.MarkupTypes markupType, double? markupPercentage, double? markupAmount, bool applyUpdatesCumulatively, bool applyUpdatesEvenThoughOverriddenDealerPrice, float? quoteDiscount = null, bool canUpdateQuoteDiscount = false, bool quoteDiscountIncludesUserEnteredParts = false)
        {
            bool madeChanges = false;

            if ((markupPercentage.HasValue || markupAmount.HasValue) && (!lineItem.OverrideDealerPrice || applyUpdatesEvenThoughOverriddenDealerPrice))
            {
                Tuple<double, double, double> newMarkupValues = CalculateNewDealerMarkupValues(lineItem, markupType, markupPercentage, markupAmount, applyUpdatesCumulatively);

                lineItem.DealerMarkupPct = newMarkupValues.Item2;
                lineItem.DealerMarkupAmt = newMarkupValues.Item3;

                // A negative result means the price is marked up above the list price.
                double newDiscountAmount = lineItem.ListPrice - newMarkupValues.Item1;

                // Replace all previous discounts
                if (OverrideDealerDiscounts(lineItem, newDiscountAmount, false, PriceModOverrideType.DealerMarkup, !applyUpdatesCumulatively)) // Amount-override (as opposed to fraction-override), markups set on the line
                {
                    // Update customer price only if override discounts changed anything
                    if (UpdateDealerPrice(lineItem, quoteDiscount ?? -1f, canUpdateQuoteDiscount, quoteDiscountIncludesUserEnteredParts, applyUpdatesEvenThoughOverriddenDealerPrice))
                    {
                        // Handle tricky price override followed by cumulative markup (adjust up the override discount correctly)
                        if (lineItem.OverrideDealerPrice && applyUpdatesEvenThoughOverriddenDealerPrice)
                        {
                            // The override flag stays set, so later pricing applies the discount
                            // to the overridden price.
                            lineItem.ApplyDiscToOverriddenDealerPrice = true;
                        }

                        madeChanges = true;
                    }
                }
            }

            return madeChanges;
        }


        /// <summary>
        /// Returns a tuple of (price, percent, amount) for the new markups. Percentages are
        /// fractions, so 0.1 means 10 percent. Non-cumulative dealer updates first undo the
        /// existing markups: a price of 121 with a 10 percent and 11 amount markup backs out to
        /// (121 - 11) / 1.1 = 100.
        /// </summary>
        internal static Tuple<double, double, double> CalculateNewDealerMarkupValues(IPriceFields lineItem, MarkupTypes markupType, double? markupPercentage, double? markupAmount, bool applyUpdatesCumulatively)
        {
            double newDealerPrice = lineItem.DealerPrice;
            double newMarkupPercent = lineItem.DealerMarkupPct;
            double newMarkupAmount = lineItem.DealerMarkupAmt;

            // Non-cumulative handling:
            // Reset some values at the start to remove even numerical inexactness from the previous calculations,
            // which we otherwise include in this calculation, rather than starting at the list price.
            // Only reset a value if we're going to re-evaluate it. E.g. a percentage update will retain
            // the markup amount, just the percentage would be the "original" needed to retain the list price
            // after new markups.
            if (!applyUpdatesCumulatively)
            {
                // Get the dealer price before any existing markups - this will simply be
                // the list price after we (re)apply existing markups, but it could be
                // exactly the list price as well.
                if (markupType == MarkupTypes.Markup)
                {
                    newDealerPrice = (lineItem.DealerPrice - lineItem.DealerMarkupAmt) / (1.0 + lineItem.DealerMarkupPct);
                }
                else // Customer markup - DealerPrice is assumed to be the customer price
                {
                    // For a customer markup the percentage lowers the price, so undoing it divides
                    // by (1 - percent). A percent of exactly 1 divides by zero.
                    newDealerPrice = (lineItem.DealerPrice + lineItem.DealerMarkupAmt) / (1.0 - lineItem.DealerMarkupPct);
                }

                // Reset the markup value for the currently set parts.
                // percentages and amounts are treated as two different "modes" of
                // markups.
                if (markupPercentage.HasValue)
                {
                    newMarkupPercent = 0;
                }
                else
                {
                    newDealerPrice *= (markupType == MarkupTypes.Markup) ? (1.0 + newMarkupPercent) : (1.0 - newMarkupPercent);
                }

                if (markupAmount.HasValue)
                {
                    newMarkupAmount = 0;
                }
            }

            // Apply a markup percentage, if specified
            if (markupPercentage.HasValue)
            {
                double multiplier;
                if (markupType == MarkupTypes.Markup)
                {
                    multiplier = 1.0 + markupPercentage.Value;
                }
                else // Customer markup - DealerPrice is assumed to be the customer price
                {
                    multiplier = 1.0 - markupPercentage.Value;
                }

                newDealerPrice *= multiplier;

                // Evaluate markup amount cumulatively as well, as it's theoretically
                // possible to have non-zero markup amounts while also having a
                // markup percentage in this part of the code
                if (applyUpdatesCumulatively)
                {
                    newMarkupAmount *= multiplier;
                }

                if (markupType == MarkupTypes.Markup)
                {
                    // Percentages compound for dealer markups: 0.1 followed by 0.2 gives 0.1 + 0.2
                    // + 0.02 = 0.32.
                    newMarkupPercent = newMarkupPercent + markupPercentage.Value + (newMarkupPercent * markupPercentage.Value);
                }
                else // Customer markup - DealerPrice is assumed to be the customer price
                {
                    newMarkupPercent = newMarkupPercent + markupPercentage.Value - (newMarkupPercent * markupPercentage.Value);
                }
            }

            // Apply a markup amount, if specified
            if (markupAmount.HasValue)
            {
                if (markupType == MarkupTypes.Markup)
                {
                    newDealerPrice += markupAmount.Value;
                }
                else // Customer markup - DealerPrice is assumed to be the customer price
                {
                    newDealerPrice -= markupAmount.Value;
                }

                newMarkupAmount += markupAmount.Value;
            }
            else if (!applyUpdatesCumulatively)
            {
                newDealerPrice += (markupType == MarkupTypes.Markup) ? newMarkupAmount : -newMarkupAmount;
            }

            // Return new values (return by alteration of parameters isn't permitted during 'get' calls)...
            // (Price, Percent, Amount)
            return Tuple.Create(newDealerPrice, newMarkupPercent, newMarkupAmount);
        }

        #endregion

    }

    #endregion

}
