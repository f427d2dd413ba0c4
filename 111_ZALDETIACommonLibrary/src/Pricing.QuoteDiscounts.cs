/*
 * Computes how much each quote-level discount takes off a quotation and records the results per
 * line item, per setup charge and per installation charge. CalculateQuoteDiscounts works in
 * passes. It first sums dealer and customer prices and charges over the countable line items and
 * the setup charges. It then gives every discount a base total and, for fixed-amount discounts,
 * the percentage that amount is of its base. Next it applies each discount's percentage to every
 * line item, its install charges and every setup charge, rounds the per-discount totals, and
 * tallies everything into one QuoteDiscountTotals object that it stores on the quote and returns.
 * GetValueAddTotalListPrices is a separate recursive helper that sums list-price extensions over a
 * line item tree.
 */
using System;
using System.Drawing;

namespace ZALDETIA.CommonLibrary
{
    public abstract partial class Pricing
    {
        /// <summary>
        /// Expects a quote whose line items and setup charges already hold their prices and
        /// charges, and changes it in place: every QuoteDiscount's Calculated fields, every install
        /// charge's quote-discount amounts, and the totals references on the quote and its setup
        /// charges. Per-unit discounts stay unrounded until the per-discount rounding step near the
        /// end. An empty QuoteDiscounts list leaves each item record at zero discount and adds
        /// nothing to the totals.
        /// </summary>
        private static QuoteDiscountTotals CalculateQuoteDiscounts(Quotation.clsQuotation Quote, QuotePricingParams PricingParams)
        {
            // One totals object serves the whole call: a keyed collection of item-level records
            // for line items and setup charges, plus the quote-wide sums and the install-charge
            // register that the passes below fill in.
            QuoteDiscountTotals quoteDiscountTotals = new QuoteDiscountTotals();

            // use this to identify the object reference as having values calculated
            quoteDiscountTotals.CalculatedValues = true;
            // The setup charges get a reference to this same object before any value is filled in,
            // so any read of it through the setup charges during the passes below sees partly
            // built totals.
            Quote.SetupCharges.QuoteDiscountTotals = quoteDiscountTotals;

            if (EnablePriceTotalsTrace)
                WritePriceTrace("CalculateQuoteDiscounts", PriceTraceIndent.Indent);

            // Eight running sums, split by price level (customer or dealer) and by source: line
            // item prices, line item charges, setup charge prices and the charges on setup
            // charges. They are used only to build each discount's base total in the proportion
            // step.
            decimal totalCustomerPrice = 0;
            decimal totalCustomerCharges = 0;
            decimal totalCustomerSetupCharges = 0;
            decimal totalCustomerSetupChargesCharges = 0;
            decimal totalDealerPrice = 0;
            decimal totalDealerCharges = 0;
            decimal totalDealerSetupCharges = 0;
            decimal totalDealerSetupChargesCharges = 0;

            // first, total up prices from all line items so we can calculate proportions
            if (EnablePriceTotalsTrace)
                WritePriceTrace("Calculate Totals for proportion calculations", PriceTraceIndent.Indent);

            // The same exclusion and cancel/delete rules are applied here and in pass two, so the
            // base is built from the items that are later discounted.
            foreach (Quotation.clsLineItemMaster lineItemMaster in Quote)
            {
                // A null ExludedLIMList excludes no master. Otherwise any master whose ID is
                // listed adds nothing to the base.
                if (PricingParams.ExludedLIMList != null
                    && PricingParams.ExludedLIMList.Contains(lineItemMaster.LineItemMasterID))
                {
                    continue;
                }

                foreach (Quotation.clsLineItem lineItem in lineItemMaster)
                {
                    // Only CanceledStatus.True counts as canceled, so an item with any other
                    // status value is counted. Deleted is a plain flag.
                    if (lineItem.Canceled == Quotation.CanceledStatus.True
                        || lineItem.Deleted)
                    {
                        // A canceled or deleted line item is skipped, as in the second pass, so
                        // items after it in this master still count toward the base.
                        continue;
                    }

                    // Customer freight has a percentage part, scaled by customer price and
                    // quantity, and a flat per-unit part, scaled by quantity. Example: FreightPct
                    // 0.05, CustomerPrice 200, FreightCharge 4, Quantity 3 gives 0.05*200*3 + 4*3
                    // = 30 + 12 = 42.
                    decimal _totalCustomerCharges;

                    // The products are formed in the fields' own numeric type and converted to
                    // decimal only afterwards.
                    _totalCustomerCharges = Convert.ToDecimal(lineItem.FreightPct * lineItem.CustomerPrice * lineItem.Quantity);
                    _totalCustomerCharges += Convert.ToDecimal(lineItem.FreightCharge * lineItem.Quantity);
                    totalCustomerCharges += _totalCustomerCharges;

                    // Labor follows the same two-part pattern as freight and goes into the same
                    // customer charges sum, so the base does not separate freight from labor.
                    // Example: LaborBucketPct 0.02, CustomerPrice 200, LaborBucketAmt 1, Quantity
                    // 3 adds 12 + 3 = 15.
                    decimal _totalCustomerLabor;
                    _totalCustomerLabor = Convert.ToDecimal(lineItem.LaborBucketPct * lineItem.CustomerPrice * lineItem.Quantity);
                    _totalCustomerLabor += Convert.ToDecimal(lineItem.LaborBucketAmt * lineItem.Quantity);
                    totalCustomerCharges += _totalCustomerLabor;

                    // Dealer misc, handling and freight are each added once per item, with no
                    // quantity factor. Only packing can be scaled by quantity.
                    totalDealerCharges += Convert.ToDecimal(lineItem.DealerMisc);
                    totalDealerCharges += Convert.ToDecimal(lineItem.DealerHandling);

                    // Packing counts only when it is positive. With PackingChargeIncludeQuantity
                    // it is rounded to two places and multiplied by quantity (2.50 with quantity 4
                    // adds 10). Without it, the raw charge is added once.
                    if (lineItem.PackingCharge > 0)
                    {
                        decimal _totalDealerPackingCharge;

                        if (PricingParams.PackingChargeIncludeQuantity)
                            _totalDealerPackingCharge = Convert.ToDecimal(Math.Round(lineItem.PackingCharge, 2) * lineItem.Quantity);
                        else
                            _totalDealerPackingCharge = Convert.ToDecimal(lineItem.PackingCharge);

                        totalDealerCharges += _totalDealerPackingCharge;
                    }

                    totalDealerCharges += Convert.ToDecimal(lineItem.DealerFreight);
                    // An extended price above 9999999999999.99 on either level ends this master's
                    // item loop with break, not continue. The item's charges added above stay in
                    // the totals, but its prices and every later item in the same master are left
                    // out of the base.
                    if (lineItem.DealerExtendedPrice > 9999999999999.99)
                    {
                        break;
                    }

                    if (lineItem.CustomerExtendedPrice > 9999999999999.99)
                    {
                        break;
                    }

                    // The base uses the items' extended prices, while pass two discounts the
                    // DealerPrice and CustomerPrice fields and multiplies by quantity. The two
                    // match only when an extended price equals that field times quantity.
                    totalDealerPrice += Convert.ToDecimal(lineItem.DealerExtendedPrice);
                    totalCustomerPrice += Convert.ToDecimal(lineItem.CustomerExtendedPrice);

                    // Add install charges
                    totalCustomerPrice += Convert.ToDecimal(lineItem.InstallationCharges.CustomerExtendedPrice(lineItem, false));
                    // Install charges are added to the price base, not the charge base. Pass two
                    // discounts invoiceable, non-deleted install charges whatever IncludeCharges
                    // says, so this keeps them in every base.
                    totalDealerPrice += Convert.ToDecimal(lineItem.InstallationCharges.DealerExtendedPrice(lineItem, false));
                }
            }

            if (EnablePriceTotalsTrace)
            {
                WritePriceTrace("TotalCustomerPrice : " + totalCustomerPrice.ToString());
                WritePriceTrace("TotalDealerPrice : " + totalDealerPrice.ToString());
            }

            // Setup totals come from the setup charge collection's getters, read once per call
            // outside any item loop and unaffected by the exclusion list. Customer setup freight
            // and labor form the customer setup charges bucket.
            totalCustomerSetupChargesCharges += Convert.ToDecimal(Quote.SetupCharges.GetCustomerFreightCharge());
            totalCustomerSetupChargesCharges += Convert.ToDecimal(Quote.SetupCharges.GetCustomerLaborCharge());

            // The customer setup price is kept separate from its freight and labor, so
            // IncludeSetupCharges can add the price to a base without the charges that also need
            // IncludeCharges.
            totalCustomerSetupCharges = Convert.ToDecimal(Quote.SetupCharges.GetCustomerPrice());

            // Dealer setup misc, handling and freight form the dealer setup charges bucket,
            // matching the per-item dealer charges above.
            totalDealerSetupChargesCharges += Convert.ToDecimal(Quote.SetupCharges.GetDealerMisc());
            totalDealerSetupChargesCharges += Convert.ToDecimal(Quote.SetupCharges.GetDealerHandling());
            totalDealerSetupChargesCharges += Convert.ToDecimal(Quote.SetupCharges.GetDealerFreight());

            // The dealer setup price is kept separate from its charges for the same reason as on
            // the customer side.
            totalDealerSetupCharges += Convert.ToDecimal(Quote.SetupCharges.GetDealerPrice());

            if (EnablePriceTotalsTrace)
            {
                WritePriceTrace("TotalCustomerSetupCharges : " + totalCustomerSetupCharges.ToString());
                WritePriceTrace("TotalDealerSetupChargesCharges : " + totalDealerSetupCharges.ToString());
                WritePriceTrace("Calculate Totals for proportion calculations", PriceTraceIndent.UnIndent);
            }

            // Turned on only after the setup-charge getters above have run, so those reads happen
            // before this flag is set for the rest of the calculation.
            Quote.SetupCharges.IncludeQuoteDiscounts = true;

            if (EnablePriceTotalsTrace)
                WritePriceTrace("Calculate proportions", PriceTraceIndent.Indent);

            // for each quote discount, pre-calculate some values to be able to use them later when adding 
            // individual line item total discount values. Particularly, if it is a fixed amount discount <val>,
            // we need to calculate what percentage <val> represents from the price total at the quote discount
            // pricelevel (dealer pricing or customer pricing) that the discount targets, including some other info
            foreach (Quotation.QuoteDiscount quoteDiscount in Quote.QuoteDiscounts)
            {
                if (EnablePriceTotalsTrace)
                    WritePriceTrace("Start - Processing Quote Discount: " + quoteDiscount.Name + " (" + quoteDiscount.PriceLevel.ToString() + ")", PriceTraceIndent.Indent);

                // Values from an earlier run are cleared first, because the passes below only add
                // to these fields. This also leaves percentage discounts with a derived percentage
                // of 0.
                quoteDiscount.CalculatedPercentageFromFixedValue = 0;
                quoteDiscount.CalculatedDiscountTotal = 0;
                quoteDiscount.CalculatedDiscountTotalWithCharges = 0;
                quoteDiscount.CalculatedTotalPrice = 0;

                // The base grows with the flags. Charges need IncludeCharges, setup charge prices
                // need IncludeSetupCharges, and charges on setup charges need both. Example:
                // dealer price 10000, charges 500, setup 300, setup charges 50 gives 10500 with
                // IncludeCharges only and 10850 with both flags. A price level other than Dealer
                // or Customer keeps a base of 0.
                switch (quoteDiscount.PriceLevel)
                {
                    case QuoteDiscountPriceLevel.Dealer:
                        quoteDiscount.CalculatedTotalPrice = totalDealerPrice;
                        if (quoteDiscount.IncludeCharges)
                            quoteDiscount.CalculatedTotalPrice += totalDealerCharges;
                        if (quoteDiscount.IncludeSetupCharges)
                            quoteDiscount.CalculatedTotalPrice += totalDealerSetupCharges;
                        if (quoteDiscount.IncludeSetupCharges && quoteDiscount.IncludeCharges)
                            quoteDiscount.CalculatedTotalPrice += totalDealerSetupChargesCharges;
                        break;
                    case QuoteDiscountPriceLevel.Customer:
                        quoteDiscount.CalculatedTotalPrice = totalCustomerPrice;
                        if (quoteDiscount.IncludeCharges)
                            quoteDiscount.CalculatedTotalPrice += totalCustomerCharges;
                        if (quoteDiscount.IncludeSetupCharges)
                            quoteDiscount.CalculatedTotalPrice += totalCustomerSetupCharges;
                        if (quoteDiscount.IncludeSetupCharges && quoteDiscount.IncludeCharges)
                            quoteDiscount.CalculatedTotalPrice += totalCustomerSetupChargesCharges;
                        break;
                }

                // A fixed amount is turned into the percentage it is of its base, so pass two can
                // spread it over items in proportion to their prices. Example: $250 on a base of
                // 5000 gives 5.
                if (quoteDiscount.ValueType == QuoteDiscountValueType.FixedAmount)
                {
                    // A base of zero or less leaves the percentage at 0. This avoids a division by
                    // zero, and this fixed discount then takes nothing off any item.
                    if (quoteDiscount.CalculatedTotalPrice > 0)
                    {
                        quoteDiscount.CalculatedPercentageFromFixedValue = Convert.ToDecimal(((quoteDiscount.Value / quoteDiscount.CalculatedTotalPrice) * 100));
                    }

                    if (EnablePriceTotalsTrace)
                    {
                        WritePriceTrace("calculated total for percentage : " + quoteDiscount.CalculatedTotalPrice.ToString());
                        WritePriceTrace(quoteDiscount.Name + " ($" + quoteDiscount.Value.ToString() + ") calculated percentage = " + quoteDiscount.CalculatedPercentageFromFixedValue.ToString());
                    }
                }

                if (EnablePriceTotalsTrace)
                    WritePriceTrace("End - Processing Quote Discount: " + quoteDiscount.Name + " (" + quoteDiscount.PriceLevel.ToString() + ")", PriceTraceIndent.UnIndent);
            }

            if (EnablePriceTotalsTrace)
                WritePriceTrace("Calculate proportions", PriceTraceIndent.UnIndent);

            // Pass two applies every discount to every countable line item, updating the item's
            // record, the discount's running totals and the item's install charges.
            foreach (Quotation.clsLineItemMaster lineItemMaster in Quote.LineItemMasters)
            {
                foreach (Quotation.clsLineItem lineItem in lineItemMaster.LineItems)
                {
                    if (EnablePriceTotalsTrace)
                        WritePriceTrace("Line Item: " + lineItemMaster.NumberForDisplay + "-" + lineItem.Number, PriceTraceIndent.Indent);

                    // check to see if discount record exists for line item, if not, create it
                    QuoteDiscountItemLevelTotal quoteDiscountItemLevelTotal;
                    // The record is created before the exclusion and cancel/delete checks, so
                    // excluded, canceled and deleted items still get a record with zero discounts.
                    // The totals object is new for this call, so an existing key only means the
                    // same ID has already been seen, and that record is then shared.
                    if (quoteDiscountTotals.ContainsKey(lineItem.LineItemID))
                    {
                        quoteDiscountItemLevelTotal = quoteDiscountTotals[lineItem.LineItemID];
                    }
                    else
                    {
                        // The record stores the item quantity, which the final tally uses to scale
                        // the per-unit discounts.
                        quoteDiscountItemLevelTotal = new QuoteDiscountItemLevelTotal(lineItem.LineItemID, Convert.ToDecimal(lineItem.Quantity), QuoteDiscountItemLevelTotalTypes.LineItem);
                        quoteDiscountTotals.Add(lineItem.LineItemID, quoteDiscountItemLevelTotal);
                    }

                    // install charge quote discounts are rebuilt on every calculation; with no discounts they stay
                    // cleared (since they are cloned in the repository) so smart quote doesn't see them (doesn't
                    // pay attention to the filters)
                    foreach (Quotation.Charge installCharge in lineItem.InstallationCharges)
                    {
                        installCharge.CustomerExtendedPriceQuoteDiscount = 0;
                        installCharge.DealerExtendedPriceQuoteDiscount = 0;
                    }

                    // excluded from group/option pricing
                    if (PricingParams.ExludedLIMList != null
                        && PricingParams.ExludedLIMList.Contains(lineItemMaster.LineItemMasterID))
                    {
                        continue;
                    }

                    // Here a canceled or deleted item uses continue, as in pass one.
                    if (lineItem.Canceled == Quotation.CanceledStatus.True
                        || lineItem.Deleted)
                    {
                        // Skipped items keep their zero-valued record and their reset install
                        // charges, so they add nothing in the final tallies.
                        continue;
                    }


                    // Discounts are applied in list order and their amounts add up on the item
                    // record. Each percentage is taken from the item's undiscounted price, not
                    // from a price already reduced by earlier discounts. Example: 10 and 5 percent
                    // on a price of 100 give 10 + 5 = 15, not 14.5.
                    foreach (Quotation.QuoteDiscount quoteDiscount in Quote.QuoteDiscounts)
                    {
                        if (EnablePriceTotalsTrace)
                            WritePriceTrace("Start - Processing Quote Discount: " + quoteDiscount.Name + " (" + quoteDiscount.PriceLevel.ToString() + ")", PriceTraceIndent.Indent);

                        // Each branch finds the per-unit discount, adds it to the item record and
                        // to the discount's totals, optionally discounts the charges, and then
                        // discounts the install charges. The switch has no default, so any other
                        // price level changes nothing for the item.
                        switch (quoteDiscount.PriceLevel)
                        {
                            case QuoteDiscountPriceLevel.Dealer:
                                {
                                    decimal quoteDiscountValue;

                                    // A percentage discount uses its Value directly. A fixed one
                                    // uses the percentage from the proportion step, so one formula
                                    // serves both value types.
                                    if (quoteDiscount.ValueType == QuoteDiscountValueType.Percentage)
                                        quoteDiscountValue = quoteDiscount.Value;
                                    else
                                        quoteDiscountValue = quoteDiscount.CalculatedPercentageFromFixedValue;

                                    // This is a per-unit discount. Example: DealerPrice 120 at 5
                                    // percent gives 6. With quantity 4, the discount's running
                                    // totals grow by 24 while the item record stores 6.
                                    decimal quoteDiscountDeal = Convert.ToDecimal(lineItem.DealerPrice) * (quoteDiscountValue / 100);

                                    if (EnablePriceTotalsTrace)
                                    {
                                        WritePriceTrace("Percentage: " + quoteDiscountValue.ToString());
                                        WritePriceTrace("Price: " + lineItem.DealerPrice.ToString());
                                        WritePriceTrace("Discount $: " + quoteDiscountDeal.ToString());
                                    }

                                    // add discount to customer item level price (or update the value if it already exists)
                                    quoteDiscountItemLevelTotal.DealerPriceDiscount = quoteDiscountItemLevelTotal.DealerPriceDiscount + quoteDiscountDeal;

                                    // add discont to the running total for quote discount
                                    quoteDiscount.CalculatedDiscountTotal = quoteDiscount.CalculatedDiscountTotal + (quoteDiscountDeal * Convert.ToDecimal(lineItem.Quantity));
                                    // The with-charges total always includes the price discount,
                                    // and the charge parts below are added only when
                                    // IncludeCharges is set. The validation trace reports the gap
                                    // between the two totals as the charge discount.
                                    quoteDiscount.CalculatedDiscountTotalWithCharges = quoteDiscount.CalculatedDiscountTotalWithCharges + (quoteDiscountDeal * Convert.ToDecimal(lineItem.Quantity));

                                    if (quoteDiscount.IncludeCharges)
                                    {
                                        // need to back-out other discounts so we don't take them into account when 
                                        // figuring out the amount at which charges (quantity-based) apply
                                        quoteDiscountItemLevelTotal.DealerPriceDiscountForChargeCalculation = quoteDiscountItemLevelTotal.DealerPriceDiscountForChargeCalculation + quoteDiscountDeal;

                                        // These four charge discounts are assigned, not added.
                                        // After several discounts that include charges, the record
                                        // holds the last one's values, while the
                                        // ForChargeCalculation field above sums all of them.
                                        // Example: DealerHandling 20 at 5 percent stores 1.
                                        quoteDiscountItemLevelTotal.DealerHandlingChargeDiscount = Convert.ToDecimal(lineItem.DealerHandling) * (quoteDiscountValue / 100);
                                        quoteDiscountItemLevelTotal.DealerMiscChargeDiscount = Convert.ToDecimal(lineItem.DealerMisc) * (quoteDiscountValue / 100);
                                        quoteDiscountItemLevelTotal.DealerShippingChargeDiscount = Convert.ToDecimal(lineItem.DealerFreight) * (quoteDiscountValue / 100);
                                        if (lineItem.PackingCharge > 0)
                                            quoteDiscountItemLevelTotal.DealerPackingChargeDiscount = Convert.ToDecimal(lineItem.PackingCharge) * (quoteDiscountValue / 100);
                                        else
                                            quoteDiscountItemLevelTotal.DealerPackingChargeDiscount = 0;

                                        // add discont to the running total for quote discount
                                        quoteDiscount.CalculatedDiscountTotalWithCharges = quoteDiscount.CalculatedDiscountTotalWithCharges + quoteDiscountItemLevelTotal.DealerHandlingChargeDiscount;
                                        quoteDiscount.CalculatedDiscountTotalWithCharges = quoteDiscount.CalculatedDiscountTotalWithCharges + quoteDiscountItemLevelTotal.DealerMiscChargeDiscount;
                                        quoteDiscount.CalculatedDiscountTotalWithCharges = quoteDiscount.CalculatedDiscountTotalWithCharges + quoteDiscountItemLevelTotal.DealerShippingChargeDiscount;
                                        // Packing follows the same quantity rule as in the
                                        // pass-one base: it is multiplied by quantity only when
                                        // PackingChargeIncludeQuantity is set. Handling, misc and
                                        // freight are added once per item.
                                        if (PricingParams.PackingChargeIncludeQuantity)
                                            quoteDiscount.CalculatedDiscountTotalWithCharges = quoteDiscount.CalculatedDiscountTotalWithCharges + (quoteDiscountItemLevelTotal.DealerPackingChargeDiscount * Convert.ToDecimal(lineItem.Quantity));
                                        else
                                            quoteDiscount.CalculatedDiscountTotalWithCharges = quoteDiscount.CalculatedDiscountTotalWithCharges + quoteDiscountItemLevelTotal.DealerPackingChargeDiscount;

                                        if (EnablePriceTotalsTrace)
                                        {
                                            WritePriceTrace("DealerPriceDiscountForChargeCalculation : " + quoteDiscountItemLevelTotal.DealerPriceDiscountForChargeCalculation.ToString());
                                            WritePriceTrace("DealerHandlingChargeDiscount : " + quoteDiscountItemLevelTotal.DealerHandlingChargeDiscount.ToString());
                                            WritePriceTrace("DealerMiscChargeDiscount : " + quoteDiscountItemLevelTotal.DealerMiscChargeDiscount.ToString());
                                            WritePriceTrace("DealerShippingChargeDiscount : " + quoteDiscountItemLevelTotal.DealerShippingChargeDiscount.ToString());
                                            WritePriceTrace("DealerPackingChargeDiscount : " + quoteDiscountItemLevelTotal.DealerPackingChargeDiscount.ToString());
                                        }
                                    }

                                    // install charge discounting
                                    foreach (Quotation.Charge installCharge in lineItem.InstallationCharges)
                                    {
                                        // this is to determine if we want to use the discount when calculating the discount percentage
                                        // to be applied to the installation charges to total up the total quote discount
                                        if (installCharge.Deleted)
                                            continue;
                                        else if (!installCharge.Invoiceable)
                                            continue;

                                        // An install charge's extended price is discounted as it
                                        // stands, with no quantity factor. The += lets several
                                        // discounts stack on the same charge, which works because
                                        // its amounts were reset to 0 at the top of this item.
                                        decimal installChargeDiscount = Convert.ToDecimal(installCharge.DealerExtendedPrice) * (quoteDiscountValue / 100);
                                        installCharge.DealerExtendedPriceQuoteDiscount += installChargeDiscount;
                                        // Install charge discounts go into both running totals,
                                        // whatever IncludeCharges says, matching their place in
                                        // the price base.
                                        quoteDiscount.CalculatedDiscountTotal = quoteDiscount.CalculatedDiscountTotal + installChargeDiscount;
                                        quoteDiscount.CalculatedDiscountTotalWithCharges = quoteDiscount.CalculatedDiscountTotalWithCharges + installChargeDiscount;
                                        // Registers the charge against its line item in the totals
                                        // object each time a discount reaches it.
                                        quoteDiscountTotals.InstallCharges.AddRecord(installCharge, lineItem.LineItemID);

                                        if (EnablePriceTotalsTrace)
                                            WritePriceTrace("Install Charge discount (" + installCharge.ChargeName + ") : " + installCharge.DealerExtendedPriceQuoteDiscount.ToString());
                                    }
                                }

                                break;
                            case QuoteDiscountPriceLevel.Customer:
                                {
                                    decimal quoteDiscountValue = 0;
                                    if (quoteDiscount.ValueType == QuoteDiscountValueType.Percentage)
                                        quoteDiscountValue = quoteDiscount.Value;
                                    else
                                        quoteDiscountValue = quoteDiscount.CalculatedPercentageFromFixedValue;

                                    // Uses the same per-unit rule as the dealer branch, with
                                    // CustomerPrice. Example: CustomerPrice 200 at 10 percent
                                    // gives 20, and quantity 3 adds 60 to the discount's running
                                    // totals.
                                    decimal quoteDiscountDeal = Convert.ToDecimal(lineItem.CustomerPrice) * quoteDiscountValue / 100;

                                    if (EnablePriceTotalsTrace)
                                    {
                                        WritePriceTrace("Percentage: " + quoteDiscountValue.ToString());
                                        WritePriceTrace("Price: " + lineItem.CustomerPrice.ToString());
                                        WritePriceTrace("Discount $: " + quoteDiscountDeal.ToString());
                                    }

                                    // add discount to customer item level price (or update the value if it already exists)
                                    quoteDiscountItemLevelTotal.CustomerPriceDiscount = quoteDiscountItemLevelTotal.CustomerPriceDiscount + quoteDiscountDeal;

                                    // add discont to the running total for quote discount
                                    quoteDiscount.CalculatedDiscountTotal = quoteDiscount.CalculatedDiscountTotal + (quoteDiscountDeal * Convert.ToDecimal(lineItem.Quantity));
                                    quoteDiscount.CalculatedDiscountTotalWithCharges = quoteDiscount.CalculatedDiscountTotalWithCharges + (quoteDiscountDeal * Convert.ToDecimal(lineItem.Quantity));

                                    // now add the freight and labor percentage charges which are based on the Item total after discounts
                                    if (quoteDiscount.IncludeCharges)
                                    {
                                        // need to back-out other discounts so we don't take them into account when 
                                        // figuring out the amount at which charges (quantity-based) apply
                                        quoteDiscountItemLevelTotal.CustomerPriceDiscountForChargeCalculation = quoteDiscountItemLevelTotal.CustomerPriceDiscountForChargeCalculation + quoteDiscountDeal;

                                        // Flat freight and labor charges are per-unit amounts, so
                                        // their discounts are stored per unit and multiplied by
                                        // quantity when added below. Like the dealer charge
                                        // fields, they are assigned, so the last discount that
                                        // includes charges wins.
                                        quoteDiscountItemLevelTotal.CustomerFreightAmountDiscount = Convert.ToDecimal(lineItem.FreightCharge) * (quoteDiscountValue / 100);
                                        quoteDiscountItemLevelTotal.CustomerLaborAmountDiscount = Convert.ToDecimal(lineItem.LaborBucketAmt) * (quoteDiscountValue / 100);
                                        // A percentage-based charge discount is the drop in that
                                        // charge when the price drops by the discount, which comes
                                        // to the percentage times the discount times quantity.
                                        // Example: FreightPct 0.05, CustomerPrice 200, discount
                                        // 20, quantity 3 gives 30 - 27 = 3. It is worked out in
                                        // double and goes only into the with-charges total, not
                                        // onto the item record.
                                        decimal customerFreightPercentageDiscount = Convert.ToDecimal((lineItem.FreightPct * lineItem.CustomerPrice * lineItem.Quantity) - (lineItem.FreightPct * (lineItem.CustomerPrice - Convert.ToDouble(quoteDiscountDeal)) * lineItem.Quantity));
                                        decimal customerLaborPercentageDiscount = Convert.ToDecimal((lineItem.LaborBucketPct * lineItem.CustomerPrice * lineItem.Quantity) - (lineItem.LaborBucketPct * (lineItem.CustomerPrice - Convert.ToDouble(quoteDiscountDeal)) * lineItem.Quantity));

                                        // The two percentage-based parts already include quantity,
                                        // so they are added as they are. The flat parts below are
                                        // multiplied by quantity here.
                                        quoteDiscount.CalculatedDiscountTotalWithCharges = quoteDiscount.CalculatedDiscountTotalWithCharges + customerFreightPercentageDiscount;
                                        quoteDiscount.CalculatedDiscountTotalWithCharges = quoteDiscount.CalculatedDiscountTotalWithCharges + customerLaborPercentageDiscount;
                                        quoteDiscount.CalculatedDiscountTotalWithCharges = quoteDiscount.CalculatedDiscountTotalWithCharges + (quoteDiscountItemLevelTotal.CustomerFreightAmountDiscount * Convert.ToDecimal(lineItem.Quantity));
                                        quoteDiscount.CalculatedDiscountTotalWithCharges = quoteDiscount.CalculatedDiscountTotalWithCharges + (quoteDiscountItemLevelTotal.CustomerLaborAmountDiscount * Convert.ToDecimal(lineItem.Quantity));

                                        if (EnablePriceTotalsTrace)
                                        {
                                            WritePriceTrace("CustomerPriceDiscountForChargeCalculation : " + quoteDiscountItemLevelTotal.CustomerPriceDiscountForChargeCalculation.ToString());
                                            WritePriceTrace("CustomerFreightAmountDiscount : " + quoteDiscountItemLevelTotal.CustomerFreightAmountDiscount.ToString());
                                            WritePriceTrace("CustomerLaborAmountDiscount : " + quoteDiscountItemLevelTotal.CustomerLaborAmountDiscount.ToString());
                                            WritePriceTrace("Customer Freight $ from % is : " + customerFreightPercentageDiscount.ToString());
                                            WritePriceTrace("Customer Labor $ from % is : " + customerLaborPercentageDiscount.ToString());
                                        }
                                    }

                                    // install charge discounting
                                    foreach (Quotation.Charge installCharge in lineItem.InstallationCharges)
                                    {
                                        // this is to determine if we want to use the discount when calculating the discount percentage
                                        // to be applied to the installation charges to total up the total quote discount
                                        if (installCharge.Deleted)
                                            continue;
                                        else if (!installCharge.Invoiceable)
                                            continue;

                                        // Matches the dealer install-charge step, adding into
                                        // CustomerExtendedPriceQuoteDiscount and both
                                        // customer-level running totals.
                                        decimal installChargeDiscount = Convert.ToDecimal(installCharge.CustomerExtendedPrice) * (quoteDiscountValue / 100);
                                        installCharge.CustomerExtendedPriceQuoteDiscount += installChargeDiscount;
                                        quoteDiscount.CalculatedDiscountTotal = quoteDiscount.CalculatedDiscountTotal + installChargeDiscount;
                                        quoteDiscount.CalculatedDiscountTotalWithCharges = quoteDiscount.CalculatedDiscountTotalWithCharges + installChargeDiscount;
                                        quoteDiscountTotals.InstallCharges.AddRecord(installCharge, lineItem.LineItemID);

                                        if (EnablePriceTotalsTrace)
                                            WritePriceTrace("Install Charge discount (" + installCharge.ChargeName + ") : " + installCharge.CustomerExtendedPriceQuoteDiscount.ToString());
                                    }

                                }
                                break;
                        }

                        if (EnablePriceTotalsTrace)
                            WritePriceTrace("End - Processing Quote Discount: " + quoteDiscount.Name, PriceTraceIndent.UnIndent);
                    }

                    if (EnablePriceTotalsTrace)
                        WritePriceTrace("Line Item: " + lineItemMaster.NumberForDisplay + "-" + lineItem.Number, PriceTraceIndent.UnIndent);
                }
            }

            // per quote metadata
            foreach (Quotation.SetupCharge setupCharge in Quote.SetupCharges)
            {
                // Every setup charge gets a record, but only discounts with IncludeSetupCharges
                // change it. A discount without that flag leaves the record at zero.
                if (EnablePriceTotalsTrace)
                    WritePriceTrace("Setup Charge: " + setupCharge.Name, PriceTraceIndent.Indent);

                // check to see if discount record exists for line item, if not, create it
                QuoteDiscountItemLevelTotal quoteDiscountItemLevelTotal;
                // Setup charge records share the collection with line item records and are keyed
                // by SetupChargeID, so an ID equal to one already present reuses that record. New
                // records are typed SetupCharge and carry the setup charge quantity.
                if (quoteDiscountTotals.ContainsKey(setupCharge.SetupChargeID))
                {
                    quoteDiscountItemLevelTotal = quoteDiscountTotals[setupCharge.SetupChargeID];
                }
                else
                {
                    quoteDiscountItemLevelTotal = new QuoteDiscountItemLevelTotal(setupCharge.SetupChargeID, Convert.ToDecimal(setupCharge.Quantity), QuoteDiscountItemLevelTotalTypes.SetupCharge);
                    quoteDiscountTotals.Add(setupCharge.SetupChargeID, quoteDiscountItemLevelTotal);
                }

                foreach (Quotation.QuoteDiscount quoteDiscount in Quote.QuoteDiscounts)
                {
                    if (EnablePriceTotalsTrace)
                        WritePriceTrace("Start - Processing Quote Discount: " + quoteDiscount.Name + " (" + quoteDiscount.PriceLevel.ToString() + ")", PriceTraceIndent.Indent);

                    switch (quoteDiscount.PriceLevel)
                    {
                        case QuoteDiscountPriceLevel.Dealer:
                            // Setup charges are not checked against the exclusion list or a
                            // cancel/delete state, and they have no packing or install-charge
                            // step.
                            if (quoteDiscount.IncludeSetupCharges)
                            {
                                decimal quoteDiscountValue;

                                if (quoteDiscount.ValueType == QuoteDiscountValueType.Percentage)
                                    quoteDiscountValue = quoteDiscount.Value;
                                else
                                    quoteDiscountValue = quoteDiscount.CalculatedPercentageFromFixedValue;

                                // Example: a setup DealerPrice of 300 at 5 percent gives 15.
                                decimal quoteDiscountDeal = Convert.ToDecimal(setupCharge.DealerPrice) * (quoteDiscountValue / 100);

                                if (EnablePriceTotalsTrace)
                                {
                                    WritePriceTrace("Percentage: " + quoteDiscountValue.ToString());
                                    WritePriceTrace("Price: " + setupCharge.DealerPrice.ToString());
                                    WritePriceTrace("Discount $: " + quoteDiscountDeal.ToString());
                                }

                                // add discount to item level price (or update the value if it already exists)
                                quoteDiscountItemLevelTotal.DealerPriceDiscount = quoteDiscountItemLevelTotal.DealerPriceDiscount + quoteDiscountDeal;

                                // add discont to the running total for quote discount
                                quoteDiscount.CalculatedDiscountTotal = quoteDiscount.CalculatedDiscountTotal + quoteDiscountDeal;
                                // The discount is added to the running totals once, with no
                                // quantity factor. The final tally instead multiplies the record's
                                // DealerPriceDiscount by the setup charge quantity.
                                quoteDiscount.CalculatedDiscountTotalWithCharges = quoteDiscount.CalculatedDiscountTotalWithCharges + quoteDiscountDeal;

                                if (quoteDiscount.IncludeCharges)
                                {
                                    // need to back-out other discounts so we don't take them into account when 
                                    // figuring out the amount at which charges (quantity-based) apply
                                    quoteDiscountItemLevelTotal.DealerPriceDiscountForChargeCalculation = quoteDiscountItemLevelTotal.DealerPriceDiscountForChargeCalculation + quoteDiscountDeal;

                                    // Dealer setup handling, misc and freight discounts are
                                    // assigned, like their line-item counterparts, and each is
                                    // added once to the with-charges total.
                                    quoteDiscountItemLevelTotal.DealerHandlingChargeDiscount = Convert.ToDecimal(setupCharge.DealerHandling) * (quoteDiscountValue / 100);
                                    quoteDiscountItemLevelTotal.DealerMiscChargeDiscount = Convert.ToDecimal(setupCharge.DealerMisc) * (quoteDiscountValue / 100);
                                    quoteDiscountItemLevelTotal.DealerShippingChargeDiscount = Convert.ToDecimal(setupCharge.DealerFreight) * (quoteDiscountValue / 100);

                                    // add discont to the running total for quote discount
                                    quoteDiscount.CalculatedDiscountTotalWithCharges = quoteDiscount.CalculatedDiscountTotalWithCharges + quoteDiscountItemLevelTotal.DealerHandlingChargeDiscount;
                                    quoteDiscount.CalculatedDiscountTotalWithCharges = quoteDiscount.CalculatedDiscountTotalWithCharges + quoteDiscountItemLevelTotal.DealerMiscChargeDiscount;
                                    quoteDiscount.CalculatedDiscountTotalWithCharges = quoteDiscount.CalculatedDiscountTotalWithCharges + quoteDiscountItemLevelTotal.DealerShippingChargeDiscount;

                                    if (EnablePriceTotalsTrace)
                                    {
                                        WritePriceTrace("DealerPriceDiscountForChargeCalculation : " + quoteDiscountItemLevelTotal.DealerPriceDiscountForChargeCalculation.ToString());
                                        WritePriceTrace("DealerHandlingChargeDiscount : " + quoteDiscountItemLevelTotal.DealerHandlingChargeDiscount.ToString());
                                        WritePriceTrace("DealerMiscChargeDiscount : " + quoteDiscountItemLevelTotal.DealerMiscChargeDiscount.ToString());
                                        WritePriceTrace("DealerShippingChargeDiscount : " + quoteDiscountItemLevelTotal.DealerShippingChargeDiscount.ToString());
                                    }
                                }
                            }

                            break;
                        case QuoteDiscountPriceLevel.Customer:
                            if (quoteDiscount.IncludeSetupCharges)
                            {
                                decimal quoteDiscountValue = 0;
                                if (quoteDiscount.ValueType == QuoteDiscountValueType.Percentage)
                                    quoteDiscountValue = quoteDiscount.Value;
                                else
                                    quoteDiscountValue = quoteDiscount.CalculatedPercentageFromFixedValue;

                                // Example: a setup CustomerPrice of 300 at 10 percent gives 30,
                                // which is added to the item record and once to each running
                                // total.
                                decimal quoteDiscountDeal = Convert.ToDecimal(setupCharge.CustomerPrice) * (quoteDiscountValue / 100);

                                if (EnablePriceTotalsTrace)
                                {
                                    WritePriceTrace("Percentage: " + quoteDiscountValue.ToString());
                                    WritePriceTrace("Price: " + setupCharge.CustomerPrice.ToString());
                                    WritePriceTrace("Discount $: " + quoteDiscountDeal.ToString());
                                }

                                // add discount to customer item level price (or update the value if it already exists)
                                quoteDiscountItemLevelTotal.CustomerPriceDiscount = quoteDiscountItemLevelTotal.CustomerPriceDiscount + quoteDiscountDeal;

                                // add discont to the running total for quote discount
                                quoteDiscount.CalculatedDiscountTotal = quoteDiscount.CalculatedDiscountTotal + quoteDiscountDeal;
                                quoteDiscount.CalculatedDiscountTotalWithCharges = quoteDiscount.CalculatedDiscountTotalWithCharges + quoteDiscountDeal;

                                // now add the freight and labor percentage charges which are based on the Item total after discounts
                                if (quoteDiscount.IncludeCharges)
                                {
                                    // need to back-out other discounts so we don't take them into account when 
                                    // figuring out the amount at which charges (quantity-based) apply
                                    quoteDiscountItemLevelTotal.CustomerPriceDiscountForChargeCalculation = quoteDiscountItemLevelTotal.CustomerPriceDiscountForChargeCalculation + quoteDiscountDeal;

                                    // Unlike on line items, the flat freight and labor discounts
                                    // are added to the with-charges total with no quantity factor.
                                    quoteDiscountItemLevelTotal.CustomerFreightAmountDiscount = Convert.ToDecimal(setupCharge.FreightCharge) * (quoteDiscountValue / 100);
                                    quoteDiscountItemLevelTotal.CustomerLaborAmountDiscount = Convert.ToDecimal(setupCharge.LaborBucketAmt) * (quoteDiscountValue / 100);
                                    // Worked in decimal and without quantity. Example: FreightPct
                                    // 0.1, CustomerPrice 300, discount 30 gives 30 - 27 = 3, which
                                    // is the percentage times the discount.
                                    decimal customerFreightPercentageDiscount = Convert.ToDecimal(Convert.ToDecimal((setupCharge.FreightPct * setupCharge.CustomerPrice)) - (Convert.ToDecimal(setupCharge.FreightPct) * (Convert.ToDecimal(setupCharge.CustomerPrice) - quoteDiscountDeal)));
                                    decimal customerLaborPercentageDiscount = Convert.ToDecimal(Convert.ToDecimal((setupCharge.LaborBucketPct * setupCharge.CustomerPrice)) - (Convert.ToDecimal(setupCharge.LaborBucketPct) * (Convert.ToDecimal(setupCharge.CustomerPrice) - quoteDiscountDeal)));

                                    quoteDiscount.CalculatedDiscountTotalWithCharges = quoteDiscount.CalculatedDiscountTotalWithCharges + customerFreightPercentageDiscount;
                                    quoteDiscount.CalculatedDiscountTotalWithCharges = quoteDiscount.CalculatedDiscountTotalWithCharges + customerLaborPercentageDiscount;
                                    quoteDiscount.CalculatedDiscountTotalWithCharges = quoteDiscount.CalculatedDiscountTotalWithCharges + quoteDiscountItemLevelTotal.CustomerFreightAmountDiscount;
                                    quoteDiscount.CalculatedDiscountTotalWithCharges = quoteDiscount.CalculatedDiscountTotalWithCharges + quoteDiscountItemLevelTotal.CustomerLaborAmountDiscount;

                                    if (EnablePriceTotalsTrace)
                                    {
                                        WritePriceTrace("CustomerPriceDiscountForChargeCalculation : " + quoteDiscountItemLevelTotal.CustomerPriceDiscountForChargeCalculation.ToString());
                                        WritePriceTrace("CustomerFreightAmountDiscount : " + quoteDiscountItemLevelTotal.CustomerFreightAmountDiscount.ToString());
                                        WritePriceTrace("CustomerLaborAmountDiscount : " + quoteDiscountItemLevelTotal.CustomerLaborAmountDiscount.ToString());
                                        WritePriceTrace("Customer Freight $ from % is : " + customerFreightPercentageDiscount.ToString());
                                        WritePriceTrace("Customer Labor $ from % is : " + customerLaborPercentageDiscount.ToString());
                                    }
                                }
                            }

                            break;
                    }

                    if (EnablePriceTotalsTrace)
                        WritePriceTrace("End - Processing Quote Discount: " + quoteDiscount.Name, PriceTraceIndent.UnIndent);
                }

                if (EnablePriceTotalsTrace)
                    WritePriceTrace("Setup Charge: " + setupCharge.Name, PriceTraceIndent.UnIndent);
            }

            // at this point, all 'raw' total quote discounts should be calculated (not-rounded, it's important not to round at this point)
            foreach (Quotation.QuoteDiscount quoteDiscount in Quote.QuoteDiscounts)
            {
                // proper rounding
                quoteDiscount.CalculatedDiscountTotal = Math.Round(quoteDiscount.CalculatedDiscountTotal, 2, MidpointRounding.AwayFromZero);
                // Each discount is rounded only once, after all items and setup charges are
                // summed, so per-item fractions do not pile up rounding error. AwayFromZero turns
                // 12.345 into 12.35, where the default to-even mode would give 12.34.
                quoteDiscount.CalculatedDiscountTotalWithCharges = Math.Round(quoteDiscount.CalculatedDiscountTotalWithCharges, 2, MidpointRounding.AwayFromZero);
            }

            // final tally - add up the singular totals of the items disocounts 
            // (line item, charges, setup charges, etc
            foreach (QuoteDiscountItemLevelTotal quoteDiscountItemLevelTotal in quoteDiscountTotals.Values)
            {
                // Item-level discounts are per unit, so each is scaled by the record's ItemQty.
                // Example: CustomerPriceDiscount 20 with ItemQty 3 adds 60. Records of skipped
                // items hold zero and add nothing, and these sums are not rounded.
                quoteDiscountTotals.TotalCustomerDiscount += quoteDiscountItemLevelTotal.CustomerPriceDiscount * quoteDiscountItemLevelTotal.ItemQty;
                quoteDiscountTotals.TotalDealerDiscount += quoteDiscountItemLevelTotal.DealerPriceDiscount * quoteDiscountItemLevelTotal.ItemQty;
            }

            // Install charge discounts are taken from every charge. Pass two reset each one first,
            // so a deleted, non-invoiceable or excluded charge adds nothing.
            foreach (Quotation.clsLineItemMaster lim in Quote.LineItemMasters)
            {
                foreach (Quotation.clsLineItem li in lim.LineItems)
                {
                    foreach (Quotation.Charge ch in li.InstallationCharges)
                    {
                        // Install charge discounts are already extended amounts, so they are added
                        // with no quantity factor.
                        quoteDiscountTotals.TotalCustomerDiscount += ch.CustomerExtendedPriceQuoteDiscount;
                        quoteDiscountTotals.TotalDealerDiscount += ch.DealerExtendedPriceQuoteDiscount;
                    }
                }
            }

            // loop thru quote discounts and get totals with charges
            foreach (Quotation.QuoteDiscount quoteDiscount in Quote.QuoteDiscounts)
            {
                // A discount at the Customer level adds its rounded with-charges total to the
                // customer sum. A discount at any other level adds it to the dealer sum.
                if (quoteDiscount.PriceLevel == QuoteDiscountPriceLevel.Customer)
                    quoteDiscountTotals.TotalCustomerDiscountWithCharges += quoteDiscount.CalculatedDiscountTotalWithCharges;
                else
                    quoteDiscountTotals.TotalDealerDiscountWithCharges += quoteDiscount.CalculatedDiscountTotalWithCharges;
            }

            if (EnablePriceTotalsTrace)
            {
                // The whole totals object is written to the trace before the per-discount checks.
                WritePriceTrace("Quote discount Totals", (object)quoteDiscountTotals);

                // This validation block runs only when tracing is on and only writes trace lines.
                // It changes no value.
                WritePriceTrace("Quote discount validation", PriceTraceIndent.Indent);

                // now loop thru and verify against the value - fixed amount discounts
                // should match exactly, and percentage discounts should match the percentage perspective
                //250 discount should equal $250
                // 10% discount should be $["sum of item price totals * 0.10"]

                foreach (Quotation.QuoteDiscount quoteDiscount in Quote.QuoteDiscounts)
                {
                    WritePriceTrace("Quote Discount: " + quoteDiscount.Name + " (" + quoteDiscount.PriceLevel.ToString() + ") [" + quoteDiscount.ValueType.ToString() + "]", PriceTraceIndent.Indent);

                    if (quoteDiscount.ValueType == QuoteDiscountValueType.Percentage)
                        WritePriceTrace("Value: " + quoteDiscount.Value.ToString() + "%");
                    else
                        WritePriceTrace("Value: $" + quoteDiscount.Value.ToString());

                    WritePriceTrace("CalculatedDiscountTotal: " + quoteDiscount.CalculatedDiscountTotal.ToString());
                    WritePriceTrace("CalculatedDiscountTotalWithCharges: " + quoteDiscount.CalculatedDiscountTotalWithCharges.ToString());

                    // The charge discount shown is the gap between the two rounded totals. A
                    // with-charges total of zero or less prints 0.
                    if (quoteDiscount.CalculatedDiscountTotalWithCharges > 0)
                        WritePriceTrace("Charge Discounts: " + (quoteDiscount.CalculatedDiscountTotalWithCharges - quoteDiscount.CalculatedDiscountTotal).ToString());
                    else
                        WritePriceTrace("Charge Discounts: 0");

                    if (quoteDiscount.ValueType == QuoteDiscountValueType.FixedAmount)
                    {
                        // A fixed discount passes when its spread-out total, charges included,
                        // rounds to its Value. Example: 250 on a base of 5000 becomes 5 percent,
                        // and if the discounted amounts add up to that same base, the total is 250
                        // and the check passes.
                        if (Math.Round(quoteDiscount.Value, 2) == Math.Round(quoteDiscount.CalculatedDiscountTotalWithCharges, 2))
                        {
                            WritePriceTrace("Valid: True", Color.Green.ToArgb(), 3);
                        }
                        else
                        {
                            WritePriceTrace("Valid: False", Color.Red.ToArgb(), 3);
                        }
                    }
                    else if (quoteDiscount.ValueType == QuoteDiscountValueType.Percentage)
                    {
                        decimal calcDiscount = Convert.ToDecimal((Convert.ToDecimal(quoteDiscount.CalculatedDiscountTotalWithCharges)));
                        // A percentage discount is checked against its base. Example: 10 percent
                        // of a base of 5000 should give a with-charges total of 500.
                        decimal calcPrice = Convert.ToDecimal((Convert.ToDecimal(quoteDiscount.CalculatedTotalPrice) * (quoteDiscount.Value / 100)));

                        if (Math.Round(calcDiscount, 2) == Math.Round(calcPrice, 2))
                        {
                            WritePriceTrace("Valid: True", Color.Green.ToArgb(), 3);
                        }
                        else
                        {
                            WritePriceTrace("Valid: False", Color.Red.ToArgb(), 3);
                        }
                    }

                    WritePriceTrace("Quote Discount: " + quoteDiscount.Name + " (" + quoteDiscount.PriceLevel.ToString() + ") [" + quoteDiscount.ValueType.ToString() + "]", PriceTraceIndent.UnIndent);

                }

                WritePriceTrace("Quote discount validation", PriceTraceIndent.UnIndent);
            }

            // hang onto the totals object in case we need it
            Quote.QuoteDiscountTotal = quoteDiscountTotals;

            if (EnablePriceTotalsTrace)
                WritePriceTrace("CalculateQuoteDiscounts", PriceTraceIndent.UnIndent);

            // The returned object is the same one referenced by the quote and by its setup
            // charges.
            return quoteDiscountTotals;
        }

        /// <summary>
        /// Sums list-price extensions over a line item tree. A ValueAdd item contributes
        /// ComputeExtendedPrice of its quantity and CustomerListPrice, and its children are not
        /// visited. Any other item contributes only what its children return, so a non-ValueAdd
        /// item with no children gives 0.
        /// </summary>
        private static double GetValueAddTotalListPrices(Quotation.clsLineItem lineItem)
        {
            double total = 0;

            // A ValueAdd item stops the descent, so ValueAdd items nested under another ValueAdd
            // item are never counted.
            if (lineItem.ConfiguratorType == ConfiguratorTypes.ValueAdd)
            {
                total += ComputeExtendedPrice(lineItem.Quantity, lineItem.CustomerListPrice);
            }
            else
            {
                // Recursion goes as deep as the tree is nested. Example: a plain parent with one
                // ValueAdd child and one plain child that holds a ValueAdd grandchild returns the
                // sum of the two ValueAdd results.
                foreach (Quotation.clsLineItem item in lineItem.LineItems)
                {
                    total += GetValueAddTotalListPrices(item);
                }
            }
            // Each level returns either its own ValueAdd amount or the sum of its children's
            // amounts.
            return total;
        }

    }
}
