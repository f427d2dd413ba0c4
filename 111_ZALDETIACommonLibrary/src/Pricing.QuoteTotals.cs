/*
 * Computes a quote's customer and dealer totals and writes the main ones back onto the quote.
 * GetQuoteTotals first gets the per-line discounts from CalculateQuoteDiscounts. It then walks
 * every line item of every line item master that is not excluded, adding prices, charges, taxes,
 * surtax, insurance bases and retentions into one QuotePricingTotals. After that it adds the setup
 * charges, rounds the taxes, applies the quote's dealer overrides and derives the grand totals.
 * ProcessQuoteTotals runs GetQuoteTotals, copies the results onto the quote and then calls
 * UpdateDealerTaxAndChargeTotalsOnQuote, whose stored dealer values are the ones a later run reads
 * back when an override flag is set.
 */
using System;
using System.Collections.Generic;
using ZALDETIA.CommonLibrary.Quotation;

namespace ZALDETIA.CommonLibrary
{
	/// <summary>
	/// This module contains all the calculation functions, including all algorithms required to figure out a quote's selling prices.
	/// </summary>
	public abstract partial class Pricing
	{
		/// <summary>
		/// Calculates the totals of the quote.
		/// </summary>
		/// <remarks>returns a pricingTotals class that contains all the TOTALS of the quote.
		/// The reason this is being moved in to one location is that we do not want to rely
		/// on the Web interface to print the totals.</remarks>
		public static QuotePricingTotals GetQuoteTotals(clsQuotation quote, QuotePricingParams pricingParams)
		{
			#region TRACING
			// Indents the trace here; the matching unindent is only written on the normal return
			// at the end, so an early return leaves the trace indented.
			if (EnablePriceTotalsTrace)
			{
				WritePriceTrace("GetQuoteTotals", PriceTraceIndent.Indent);
			}
			#endregion

			// The totals object is returned even when pricing stops early, so callers can receive
			// a partly filled result whose fields are still at their defaults.
			var pricingTotals = new QuotePricingTotals();

			// Each AbortPricingTotals check below follows the same rule: once it reports true, the
			// totals gathered so far are returned as they stand.
			if (AbortPricingTotals())
				return pricingTotals;

			// Must come first: the line loop reads QuoteDiscountTotals by LineItemID for every
			// priced line, and the grand totals use its TotalCustomerDiscount and
			// TotalDealerDiscount.
			pricingTotals.QuoteDiscountTotals = CalculateQuoteDiscounts(quote, pricingParams);

			if (AbortPricingTotals())
				return pricingTotals;


			// insCharges becomes true only when insurance charges are requested and the quote's
			// percentage-based charge has exclusions; only then are insurance bases gathered piece
			// by piece, otherwise the grand total is used later.
			var insCharges = false;
			// ipo stays null unless a percentage-based charge exists; every later use sits behind
			// insCharges or isInsLIM, which are false in that case, so it is never read while
			// null.
			PricingOptions ipo = null;
			if (AbortPricingTotals())
				return pricingTotals;
			if (pricingParams.InsuranceCharges)
			{
				if (quote.InsuranceCharges.HasPercentageBasedCharge())
				{
					ipo = quote.InsuranceCharges.GetPercentageBasedCharge().PricingOptions;
					insCharges = ipo.HasExclusions();
				}
				else
				{
					insCharges = false;
				}
			}

			if (AbortPricingTotals())
				return pricingTotals;
			// Clears the template option retention totals before the loop refills them from the
			// map built below, so options with no retentions this run do not keep old values.
			if (quote.WasCreatedFromTemplate)
			{
				quote.TemplateInfo.ResetRetentionTotals();
			}

			if (AbortPricingTotals())
				return pricingTotals;
			// Sums retention values per OptionQuoteID across all lines; it is written to the
			// template options only after the loop.
			var map = new Dictionary<Guid, double>();
			// With no tax code both rate and limit are 0, which turns off the whole surtax block
			// inside the loop.
			pricingTotals.SurTaxRate = pricingParams.TaxCode == null ? 0.0M : pricingParams.TaxCode.SurTaxRate;
			pricingTotals.SurTaxLimit = pricingParams.TaxCode == null ? 0.0M : pricingParams.TaxCode.SurTaxLimit;
			// Running dealer amount over every priced line, used to cap the quote-wide surtax at
			// the limit.
			var surTaxableAmt = 0.0M;
			// Passed by ref to every markup call, so the value left by the last call decides
			// whether markups count as markup or discount and sets CustomerHasDiscount.
			var cd = true;
			if (AbortPricingTotals())
				return pricingTotals;
				foreach (clsLineItemMaster lim in quote)
				{
					// Masters whose ID appears in ExludedLIMList are skipped entirely; a null list
					// excludes nothing.
					if ((pricingParams.ExludedLIMList == null || !pricingParams.ExludedLIMList.Contains(lim.LineItemMasterID)))
					{
						// Marks a master whose lines count toward the insurance base; masters
						// listed in the charge's ExcludedLineItemMasters are left out.
						var isInsLIM = insCharges && !ipo.ExcludedLineItemMasters.Contains(lim.LineItemMasterID);
                        
                        if(AbortPricingTotals())
				            return pricingTotals;

						foreach (clsLineItem li in lim)
						{
							// Sum of this line's taxes, charges and price, used only to value the
							// line's retentions at the end of the loop body.
							double lineTotal = 0d;
							// Ignore canceled and deleted lineitems when pricing.
							// Trying a weird one here, to restructure the 'if' statement to handle the else case
							if (li.Canceled == CanceledStatus.True)
							{
								// ignore this item in pricing.
								continue;
							}
							// Deleted lines, like canceled ones, add nothing to any total,
							// including retentions.
							if (li.Deleted)
							{
								// ignore this item in pricing.
								continue;
							}

							// Extended customer markup of the main line; value adds under it are
							// added next so the pair counts as one line.
							var customerMarkupPerLine = GetExtendedCustomerMarkup(li, ref cd, pricingParams.TwoStepUser, pricingParams.TwoStep, quote.MarkupType, quote.QuoteType, pricingParams.UseCustomerPrice, pricingParams.CopyDealerPriceToCustomerPriceForManualLines, quote.TwoStepCompanyMarkupPriceType);

                            if (AbortPricingTotals())
                                return pricingTotals;

							// Only children of type ValueAdd add markup here; other child types
							// are ignored.
							foreach (clsLineItem cli in li.LineItems)
							{
                                if (AbortPricingTotals())
                                    return pricingTotals;
                                
								if (cli.ConfiguratorType == ConfiguratorTypes.ValueAdd)
								{
									//roll up the customer price/Markpup for the value adds on to the Main Item LineItem
									customerMarkupPerLine += GetExtendedCustomerMarkup(cli, ref cd, pricingParams.TwoStepUser, pricingParams.TwoStep, quote.MarkupType, quote.QuoteType, pricingParams.UseCustomerPrice, pricingParams.CopyDealerPriceToCustomerPriceForManualLines, quote.TwoStepCompanyMarkupPriceType);
								}
							} // For each valueAdd Item
                            
                            if (AbortPricingTotals())
                                return pricingTotals;

							// Because cd may change on every call, a line's markup goes to markup
							// or discount depending on the value left by its last call.
							if (cd)
							{
								pricingTotals.CustomerTotalMarkup += customerMarkupPerLine;
							}
							else
							{
								pricingTotals.CustomerTotalDiscount += customerMarkupPerLine;
							}

							// Item tax applies only to lines whose customer is taxable.
							if (li.CustomerIsTaxable)
							{
								if (AbortPricingTotals())
									return pricingTotals;
								double lineTax1; 
								double lineTax2;
								// Two-step pricing taxes the two-step price as is; otherwise the
								// per-unit customer discount is taken off first. E.g. Tax1 0.06,
								// price 100, discount 10, quantity 2 gives 0.06 × 90 × 2 = 10.8.
								if (pricingParams.UseTwoStepPrice)
								{
									lineTax1 = li.Tax1 * li.TwoStepPriceIncludingValueAdds() * li.Quantity;
									lineTax2 = li.Tax2 * li.TwoStepPriceIncludingValueAdds() * li.Quantity;
								}
								else
								{
									lineTax1 = li.Tax1 * (li.CustomerPriceIncludingValueAdds() - Convert.ToDouble(pricingTotals.QuoteDiscountTotals[li.LineItemID].CustomerPriceDiscount)) * li.Quantity;
									lineTax2 = li.Tax2 * ((li.CustomerPriceIncludingValueAdds() - Convert.ToDouble(pricingTotals.QuoteDiscountTotals[li.LineItemID].CustomerPriceDiscount))) * li.Quantity;
								}

								if (AbortPricingTotals())
									return pricingTotals;
								pricingTotals.CustomerTax1 += lineTax1;
								pricingTotals.CustomerTax2 += lineTax2;

								// Item tax joins the insurance base unless the insurance options
								// exclude customer taxes.
								if (isInsLIM && !ipo.ExcludeCustomerTaxes)
								{
									pricingTotals.CustomerInsuranceTotal += lineTax1 + lineTax2;
								}
                                
                                if (AbortPricingTotals())
                                    return pricingTotals;

								lineTotal += lineTax1 + lineTax2;
							}

							double lineFreight = 0;
							// Freight is only counted without two-step pricing; otherwise
							// lineFreight stays 0, so freight tax and freight insurance below also
							// add 0. E.g. FreightPct 0.05, price 100, charge discount 10, quantity
							// 2 gives 9, plus (FreightCharge 5 − discount 1) × 2 = 8, so 17.
							if (!pricingParams.UseTwoStepPrice)
							{
								lineFreight = li.FreightPct * (li.CustomerPriceIncludingValueAdds() - Convert.ToDouble(pricingTotals.QuoteDiscountTotals[li.LineItemID].CustomerPriceDiscountForChargeCalculation)) * li.Quantity;
								lineFreight += (li.FreightCharge - Convert.ToDouble(pricingTotals.QuoteDiscountTotals[li.LineItemID].CustomerFreightAmountDiscount)) * li.Quantity;
								pricingTotals.CustomerTotalFreightCharge += lineFreight;
								lineTotal += lineFreight;
							}

							if (AbortPricingTotals())
								return pricingTotals;
							if (isInsLIM && !ipo.ExcludeCustomerFreight)
							{
								pricingTotals.CustomerInsuranceTotal += lineFreight;
							}

							if (AbortPricingTotals())
								return pricingTotals;

							// Freight tax needs both a taxable freight flag and a taxable
							// customer; it goes into the sales tax total and into each of the two
							// tax buckets.
							if (li.FreightTaxable && li.CustomerIsTaxable)
							{
								var lineST = (li.Tax1 + li.Tax2) * lineFreight;
                                pricingTotals.CustomerTotalSalesTax += lineST;
                                
                                if (AbortPricingTotals())
                                    return pricingTotals;
                                
								pricingTotals.CustomerTax1 += li.Tax1 * lineFreight;
								pricingTotals.CustomerTax2 += li.Tax2 * lineFreight;
								if (isInsLIM && !ipo.ExcludeCustomerFreight && !ipo.ExcludeCustomerTaxes)
								{
									pricingTotals.CustomerInsuranceTotal += lineST;
								}
								if (AbortPricingTotals())
									return pricingTotals;
								lineTotal += lineST;
							}

							// Labor uses the same pattern as freight: a percentage of the
							// discounted price plus a per-unit amount, both times quantity, and 0
							// under two-step pricing.
							double lineL;
							ChargeList ilList;
							if (!pricingParams.UseTwoStepPrice)
							{
								lineL = li.LaborBucketPct * (li.CustomerPriceIncludingValueAdds() - Convert.ToDouble(pricingTotals.QuoteDiscountTotals[li.LineItemID].CustomerPriceDiscountForChargeCalculation)) * li.Quantity;
								lineL += (li.LaborBucketAmt - Convert.ToDouble(pricingTotals.QuoteDiscountTotals[li.LineItemID].CustomerLaborAmountDiscount)) * li.Quantity;
								pricingTotals.CustomerTotalLaborCharge += lineL;
							}
							else
							{
								lineL = 0;
							}
							
							if (AbortPricingTotals())
								return pricingTotals;
							
							// Labor joins the insurance base unless excluded; lineTotal takes it
							// either way, though it is 0 under two-step pricing.
							if (isInsLIM && !ipo.ExcludeCustomerLabor)
							{
								pricingTotals.CustomerInsuranceTotal += lineL;
							}
							lineTotal += lineL;
							if (AbortPricingTotals())
								return pricingTotals;
							// Labor tax, like freight tax, needs both the labor and the customer
							// taxable flags.
							if (li.LaborTaxable && li.CustomerIsTaxable)
							{
								var lineST = (li.Tax1 + li.Tax2) * lineL;

								pricingTotals.CustomerTotalSalesTax += lineST;

								if (AbortPricingTotals())
									return pricingTotals;
								pricingTotals.CustomerTax1 += li.Tax1 * lineL;
								pricingTotals.CustomerTax2 += li.Tax2 * lineL;
								if (isInsLIM && !ipo.ExcludeCustomerLabor && !ipo.ExcludeCustomerTaxes)
								{
									pricingTotals.CustomerInsuranceTotal += lineST;
								}
								if (AbortPricingTotals())
									return pricingTotals;
								lineTotal += lineST;
							}
							// Reset on every line so a line gets no stale surtax when the tax code
							// has no rate or limit.
							li.TotalSurtaxAmt = 0.0M;
							// Surtax uses the discounted dealer price with the rate as a
							// percentage, capped per line and quote-wide. E.g. rate 5, limit 1000:
							// a line of 1200 gets 5 × 1000 / 100 = 50; a second line of 300 gets
							// 15, while the running 1500 caps TotalSurtax at 50.
							if (pricingTotals.SurTaxLimit > 0 && pricingTotals.SurTaxRate > 0)
							{
								var dealerBeforeSurTax = Convert.ToDecimal((li.DealerPriceIncludingValueAdds() - Convert.ToDouble(pricingTotals.QuoteDiscountTotals[li.LineItemID].DealerPriceDiscount)) * li.Quantity);
								if (dealerBeforeSurTax >= pricingTotals.SurTaxLimit)
								{
									li.TotalSurtaxAmt = (pricingTotals.SurTaxRate * pricingTotals.SurTaxLimit) / 100;
								}
								else
								{
									li.TotalSurtaxAmt = (pricingTotals.SurTaxRate * dealerBeforeSurTax) / 100; // applies only to the Goods in the QIP
								}

								if (AbortPricingTotals())
									return pricingTotals;
								// surTaxableAmt keeps growing across lines, so TotalSurtax is
								// recomputed after each line and ends at the value for all lines
								// seen.
								surTaxableAmt += dealerBeforeSurTax;
								if (surTaxableAmt >= pricingTotals.SurTaxLimit)
								{
									pricingTotals.TotalSurtax = (pricingTotals.SurTaxRate * pricingTotals.SurTaxLimit) / 100;
								}
								else
								{
									pricingTotals.TotalSurtax = (pricingTotals.SurTaxRate * surTaxableAmt) / 100; // applies to all QIPs in the quote
								}
							}
							//--------------

							if (AbortPricingTotals())
								return pricingTotals;

							// Dealer Stuff - 3 Step
							if (pricingParams.TwoStep || pricingParams.TwoStepUser)
							{
								// Two-step dealer tax is either the plain two-step price times tax
								// rate and quantity, or the same dealer calculation as the
								// non-two-step branch, chosen by
								// CalculateTwoStepTaxesUsingDealerData.
								if (!pricingParams.CalculateTwoStepTaxesUsingDealerData)
								{
									pricingTotals.DealerTotalSalesTax1 += li.Tax1 * li.TwoStepPriceIncludingValueAdds() * li.Quantity;
									pricingTotals.DealerTotalSalesTax2 += li.Tax2 * li.TwoStepPriceIncludingValueAdds() * li.Quantity;
								}
								else
								{
									pricingTotals.DealerTotalSalesTax1 += CalculateDealerTax1(li, Convert.ToDouble(pricingTotals.QuoteDiscountTotals[li.LineItemID].DealerPriceDiscount), Convert.ToDouble(pricingTotals.QuoteDiscountTotals[li.LineItemID].DealerShippingChargeDiscount), Convert.ToDouble(pricingTotals.QuoteDiscountTotals[li.LineItemID].DealerHandlingChargeDiscount), Convert.ToDouble(pricingTotals.QuoteDiscountTotals[li.LineItemID].DealerMiscChargeDiscount));
									pricingTotals.DealerTotalSalesTax2 += CalculateDealerTax2(li, Convert.ToDouble(pricingTotals.QuoteDiscountTotals[li.LineItemID].DealerPriceDiscount), Convert.ToDouble(pricingTotals.QuoteDiscountTotals[li.LineItemID].DealerShippingChargeDiscount), Convert.ToDouble(pricingTotals.QuoteDiscountTotals[li.LineItemID].DealerHandlingChargeDiscount), Convert.ToDouble(pricingTotals.QuoteDiscountTotals[li.LineItemID].DealerMiscChargeDiscount));
								}
							}
							else
							{
								// -----------2 Step / Dealer ------------
								pricingTotals.DealerTotalSalesTax1 += CalculateDealerTax1(li, Convert.ToDouble(pricingTotals.QuoteDiscountTotals[li.LineItemID].DealerPriceDiscount), Convert.ToDouble(pricingTotals.QuoteDiscountTotals[li.LineItemID].DealerShippingChargeDiscount), Convert.ToDouble(pricingTotals.QuoteDiscountTotals[li.LineItemID].DealerHandlingChargeDiscount), Convert.ToDouble(pricingTotals.QuoteDiscountTotals[li.LineItemID].DealerMiscChargeDiscount));
								pricingTotals.DealerTotalSalesTax2 += CalculateDealerTax2(li, Convert.ToDouble(pricingTotals.QuoteDiscountTotals[li.LineItemID].DealerPriceDiscount), Convert.ToDouble(pricingTotals.QuoteDiscountTotals[li.LineItemID].DealerShippingChargeDiscount), Convert.ToDouble(pricingTotals.QuoteDiscountTotals[li.LineItemID].DealerHandlingChargeDiscount), Convert.ToDouble(pricingTotals.QuoteDiscountTotals[li.LineItemID].DealerMiscChargeDiscount));
							}

							if (AbortPricingTotals())
								return pricingTotals;
							// Dealer misc and handling are added once per line net of their
							// discounts, with no quantity factor.
							pricingTotals.DealerTotalMiscCharge += (li.DealerMisc - Convert.ToDouble(pricingTotals.QuoteDiscountTotals[li.LineItemID].DealerMiscChargeDiscount));
							pricingTotals.DealerTotalHandlingCharge += (li.DealerHandling - Convert.ToDouble(pricingTotals.QuoteDiscountTotals[li.LineItemID].DealerHandlingChargeDiscount));

							if (AbortPricingTotals())
								return pricingTotals;
							// Packing is only counted when positive. With
							// PackingChargeIncludeQuantity, 10.456 less a 0.2 discount rounds to
							// 10.26 and times quantity 3 gives 30.78; without it, 10.256 is added
							// once. It goes into handling or its own packing total.
							if (li.PackingCharge > 0)
							{
								var packingCharge = pricingParams.PackingChargeIncludeQuantity ? (Math.Round(li.PackingCharge - Convert.ToDouble(pricingTotals.QuoteDiscountTotals[li.LineItemID].DealerPackingChargeDiscount), 2) * li.Quantity)
										: (li.PackingCharge - Convert.ToDouble(pricingTotals.QuoteDiscountTotals[li.LineItemID].DealerPackingChargeDiscount));
								if (pricingParams.PackingChargeIncludedInHandling)
								{
									pricingTotals.DealerTotalHandlingCharge += packingCharge;
                                }
                                else
                                {
									pricingTotals.DealerTotalPackingCharge += packingCharge;
                                }
							}

							if (AbortPricingTotals())
								return pricingTotals;
							// Dealer freight is net of the dealer shipping discount and, like misc
							// and handling, is not multiplied by quantity.
							pricingTotals.DealerTotalFreightCharge += (li.DealerFreight - Convert.ToDouble(pricingTotals.QuoteDiscountTotals[li.LineItemID].DealerShippingChargeDiscount));

							// ilList holds the line's installation charges for the dealer and
							// customer install-tax calls further down.
							ilList = li.InstallationCharges;
							pricingTotals.DealerTotalInstallCharge += li.InstallationCharges.DealerExtendedPrice(li, false);
							if (AbortPricingTotals())
								return pricingTotals;

							// Customer installation charges are 0 under two-step pricing, while
							// dealer installation charges above are always added.
							var lineIC = 0.0;
							if (!pricingParams.UseTwoStepPrice)
							{
								lineIC = li.InstallationCharges.CustomerExtendedPrice(li, false);
							}

							if (AbortPricingTotals())
								return pricingTotals;
							pricingTotals.CustomerTotalInstallCharge += lineIC;
							if (isInsLIM && !ipo.ExcludeInstallationCharges)
							{
								pricingTotals.CustomerInsuranceTotal += lineIC;
							}
							lineTotal += lineIC;

							if (AbortPricingTotals())
								return pricingTotals;
							// Dealer install taxes are added for every line, whichever pricing
							// mode is in use.
							pricingTotals.DealerTotalSalesTax1 += ilList.TotalDlrSalesTax1(li, true);
							pricingTotals.DealerTotalSalesTax2 += ilList.TotalDlrSalesTax2(li, true);
							//--------

							if (AbortPricingTotals())
								return pricingTotals;
							// Only window-and-door and non-configured part lines feed these
							// buckets; the per-unit discount is scaled by ItemQty from the
							// discount totals, and value adds are not included.
							switch (li.ConfiguratorType)
                            {
								case ConfiguratorTypes.WindowAndDoor:
									pricingTotals.CustomerUnitTotal += li.CustomerExtendedPrice - Convert.ToDouble(pricingTotals.QuoteDiscountTotals[li.LineItemID].CustomerPriceDiscount * pricingTotals.QuoteDiscountTotals[li.LineItemID].ItemQty);
									//ignore value add items for unit counting.
									pricingTotals.DealerUnitTotal += li.DealerExtendedPrice - Convert.ToDouble(pricingTotals.QuoteDiscountTotals[li.LineItemID].DealerPriceDiscount * pricingTotals.QuoteDiscountTotals[li.LineItemID].ItemQty);
									break;
								case ConfiguratorTypes.NonConfigPart:
									pricingTotals.CustomerNonConfigPartsTotal += li.CustomerExtendedPrice - Convert.ToDouble(pricingTotals.QuoteDiscountTotals[li.LineItemID].CustomerPriceDiscount * pricingTotals.QuoteDiscountTotals[li.LineItemID].ItemQty);
									pricingTotals.DealerNonConfigPartsTotal += li.DealerExtendedPrice - Convert.ToDouble(pricingTotals.QuoteDiscountTotals[li.LineItemID].DealerPriceDiscount * pricingTotals.QuoteDiscountTotals[li.LineItemID].ItemQty);
									break;
							}
							
							if (AbortPricingTotals())
								return pricingTotals;
							// Customer install sales tax counts toward the total only without
							// two-step pricing, but the two tax buckets below take the install
							// taxes in both modes.
							double lineISalesTax = 0;
							if (!pricingParams.UseTwoStepPrice)
							{
								lineISalesTax = ilList.TotalCustSalesTax(li, true);
							}
							
							pricingTotals.CustomerTotalSalesTax += lineISalesTax;
							if (AbortPricingTotals())
								return pricingTotals;
							pricingTotals.CustomerTax1 += ilList.TotalCustSalesTax1(li, true);
							pricingTotals.CustomerTax2 += ilList.TotalCustSalesTax2(li, true);
							// Install tax joins the insurance base only when neither install
							// charges nor customer taxes are excluded.
							if (isInsLIM && !ipo.ExcludeInstallationCharges && !ipo.ExcludeCustomerTaxes)
							{
								pricingTotals.CustomerInsuranceTotal += lineISalesTax;
							}
							lineTotal += lineISalesTax;
							if (AbortPricingTotals())
								return pricingTotals;
							// List price includes value adds, while customer list price gets value
							// adds through the separate call below.
							pricingTotals.TotalListPrice += ComputeExtendedPrice(li.Quantity, li.ListPriceIncludingValueAdds());
							pricingTotals.TotalManufacturerPrice += li.ManufacturerExtendedPrice;
							pricingTotals.TotalCustomerListPrice += ComputeExtendedPrice(li.Quantity, li.CustomerListPrice);
							if (AbortPricingTotals())
								return pricingTotals;
							// Value-add lines skip the value-add list roll-up so their own
							// children are not counted into the customer list total.
							if (li.ConfiguratorType != ConfiguratorTypes.ValueAdd) // reset value add counting to prevent multiple extensions.
							{
								pricingTotals.TotalCustomerListPrice += li.Quantity * GetValueAddTotalListPrices(li);
							}
							// Saving is the gap between customer list and customer price times
							// quantity, without value adds or discounts.
							pricingTotals.TotalSaving += (li.CustomerListPrice - li.CustomerPrice) * li.Quantity;
							// Dealer subtotal uses the two-step price when either two-step flag is
							// set, otherwise the dealer price, both including value adds.
							if (pricingParams.TwoStep || pricingParams.TwoStepUser)
							{
								pricingTotals.DealerSubTotal += li.TwoStepExtendedPriceIncludingValueAdds();
							}
							else
							{
								pricingTotals.DealerSubTotal += li.DealerExtendedPriceIncludingValueAdds();
							}   

							if (AbortPricingTotals())
								return pricingTotals;
							// CustomerSubTotal and CustomerSubTotalExtended take the same line
							// amount here; they only diverge through the install charges added to
							// CustomerSubTotal after the loop.
							if (pricingParams.UseTwoStepPrice)
							{
								pricingTotals.CustomerSubTotal += li.TwoStepExtendedPriceIncludingValueAdds();
								pricingTotals.CustomerSubTotalExtended += li.TwoStepExtendedPriceIncludingValueAdds();
							}
							else
							{
								pricingTotals.CustomerSubTotal += li.CustomerExtendedPriceIncludingValueAdds(); // Non Taxable
								pricingTotals.CustomerSubTotalExtended += li.CustomerExtendedPriceIncludingValueAdds();
							}
                            
                            if (AbortPricingTotals())
                                return pricingTotals;

							// The insurance base takes the line price without value adds; value
							// adds are added one by one in the loop below so ExcludeValueAdd can
							// leave them out.
							if (isInsLIM && !pricingParams.UseTwoStepPrice)
							{
								pricingTotals.CustomerInsuranceTotal += li.CustomerExtendedPrice;
							}
							lineTotal += li.CustomerExtendedPriceIncludingValueAdds();
							if (AbortPricingTotals())
								return pricingTotals;

							// Each value add's extended price uses its quantity times the parent's
							// quantity, priced at two-step or customer price, and only feeds the
							// insurance base.
							foreach (clsLineItem cii in li.LineItems)
							{
								if (cii.ConfiguratorType == ConfiguratorTypes.ValueAdd)
								{
									double customerExtendedPrice;
									if (pricingParams.UseTwoStepPrice)
									{
										customerExtendedPrice = ComputeExtendedPrice(cii.Quantity * li.Quantity, cii.TwoStepPrice);
									}
									else
									{
										customerExtendedPrice = ComputeExtendedPrice(cii.Quantity * li.Quantity, cii.CustomerPrice);
									}

									if (AbortPricingTotals())
										return pricingTotals;
									//roll up the customer price/Markup for the value adds

									if (isInsLIM && !ipo.ExcludeValueAdd)
									{
										pricingTotals.CustomerInsuranceTotal += customerExtendedPrice;
									}
                                }
							}
							if (AbortPricingTotals())
								return pricingTotals;

							// AnyLinesDisplayTBD is set when any special-order unit has no special
							// pricing yet, unless the setting shows prices at all three levels.
							if (pricingParams.SpecialOrderBeforePricingSetDisplayTBD != SpecialOrderBeforePricingSetDisplayTBD.CustomerDealerManufacturer)
							{
								pricingTotals.AnyLinesDisplayTBD |= (li.SpecialOrderUnit && !li.SpecialUnitPricingSet);
							}

							// Each non-deleted retention is a share of this line's lineTotal. E.g.
							// Percentage 0.1 on a lineTotal of 500 gives 50, which is then scaled
							// by ret.Quantity / li.Quantity when ret.Quantity is positive.
							foreach (LineItemRetention ret in li.Retentions)
							{
								//Mantis 4244: Calculation for upgrade on billing retention lines.
								if (!ret.Deleted)
								{
									var step1 = ret.Percentage * lineTotal;
									var step2 = (ret.Quantity > 0) ? step1 * (ret.Quantity / li.Quantity) : step1;
									if (AbortPricingTotals())
										return pricingTotals;
									ret.RetentionValue = step2;
									// If quote is an option, apply any retentions to the primary
									if (ret.OptionQuoteID != Guid.Empty && quote.WasCreatedFromTemplate)
									{
										// Retentions of template option quotes are summed per
										// option in map and also added to TotalRetention.
										if (map.ContainsKey(ret.OptionQuoteID))
										{
											map[ret.OptionQuoteID] += step2;
										}
										else
										{
											map.Add(ret.OptionQuoteID, step2);
										}
									}
									pricingTotals.TotalRetention += ret.RetentionValue;
								}
							}
						} // For each line item
					} // Is this line already excluded?
				} // For each lineitem master
			// Round 2 digits! - bug #719
			pricingTotals.CustomerTotalSalesTax = Math.Round(pricingTotals.CustomerTotalSalesTax, 2, MidpointRounding.AwayFromZero);

			// Writes each option's summed retention back; options not found in the template info
			// are skipped.
			if (quote.WasCreatedFromTemplate)
			{
				foreach (var kvp in map)
				{
					if (AbortPricingTotals())
						return pricingTotals;
					var info = quote.TemplateInfo.FindOptionByQuoteID(kvp.Key);
					if (info != null) info.RetentionTotal = kvp.Value;
				}
			}
			// Install charges are added to both subtotals only after the loop, so
			// CustomerSubTotalExtended never includes them.
			pricingTotals.CustomerSubTotal += pricingTotals.CustomerTotalInstallCharge;
			pricingTotals.DealerSubTotal += pricingTotals.DealerTotalInstallCharge;

			if (AbortPricingTotals())
				return pricingTotals;

				// Setup charge markup uses the same shared cd flag as the line loop, so the last
				// setup charge can change which bucket later markups go to and the final
				// CustomerHasDiscount.
				foreach (SetupCharge setupCharge in quote.SetupCharges)
				{
					if (AbortPricingTotals())
						return pricingTotals;
					double customerMarkupPerLine;
					if (pricingParams.UseTwoStepPrice)
					{
						customerMarkupPerLine = GetCustomerMarkup(setupCharge, setupCharge.TwoStepPrice, ref cd, pricingParams.TwoStepUser, pricingParams.TwoStep, quote.MarkupType, quote.QuoteType, pricingParams.UseCustomerPrice, pricingParams.CopyDealerPriceToCustomerPriceForManualLines, quote.TwoStepCompanyMarkupPriceType);
					}
					else
					{
						customerMarkupPerLine = GetCustomerMarkup(setupCharge, setupCharge.CustomerPrice, ref cd, pricingParams.TwoStepUser, pricingParams.TwoStep, quote.MarkupType, quote.QuoteType, pricingParams.UseCustomerPrice, pricingParams.CopyDealerPriceToCustomerPriceForManualLines, quote.TwoStepCompanyMarkupPriceType);
					}

					if (cd)
					{
						pricingTotals.CustomerTotalMarkup += customerMarkupPerLine;
					}
					else
					{
						pricingTotals.CustomerTotalDiscount += customerMarkupPerLine;
					}
				}

			double taxableSetupTax = 0;
			var taxableSetupST = 0.0;
			var taxableSetupFreight = 0.0;
			var taxableSetupLabor = 0.0;
			var setupFreight = 0.0;
			var setupLabor = 0.0;
			double cst1 = 0, cst1TaxableFreight = 0, cst1TaxableLabor = 0, cst2 = 0, cst2TaxableFreight = 0, cst2TaxableLabor = 0;
			// Under two-step pricing only the setup sales taxes are taken; setup freight, labor
			// and their taxes stay 0.
			if (pricingParams.UseTwoStepPrice)
			{
				taxableSetupTax = quote.SetupCharges.GetTwoStepSalesTax();
				cst1 = quote.SetupCharges.GetTwoStepSalesTax1();
				cst2 = quote.SetupCharges.GetTwoStepSalesTax2();
			}
			else
			{
				taxableSetupTax = quote.SetupCharges.GetCustomerSalesTax();
				taxableSetupFreight = quote.SetupCharges.GetTaxableCustomerFreightCharge();
				taxableSetupLabor = quote.SetupCharges.GetTaxableCustomerLaborCharge();
				setupFreight = quote.SetupCharges.GetCustomerFreightCharge();
				setupLabor = quote.SetupCharges.GetCustomerLaborCharge();

				if (AbortPricingTotals())
					return pricingTotals;

				cst1 = quote.SetupCharges.GetCustomerSalesTax1();
				cst1TaxableFreight = quote.SetupCharges.GetTaxableCustomerFreightCharge1();
				cst1TaxableLabor = quote.SetupCharges.GetTaxableCustomerLaborCharge1();
				cst2 = quote.SetupCharges.GetCustomerSalesTax2();
				cst2TaxableFreight = quote.SetupCharges.GetTaxableCustomerFreightCharge2();
				cst2TaxableLabor = quote.SetupCharges.GetTaxableCustomerLaborCharge2();
			}

			if (AbortPricingTotals())
				return pricingTotals;
			// Setup taxes, including the taxes on taxable setup freight and labor, join the
			// running sales tax and the two tax buckets.
			pricingTotals.CustomerTotalSalesTax += (taxableSetupTax + taxableSetupFreight + taxableSetupLabor);
			pricingTotals.CustomerTotalFreightCharge += setupFreight;
			pricingTotals.CustomerTotalLaborCharge += setupLabor;
			pricingTotals.CustomerTax1 += (cst1 + cst1TaxableFreight + cst1TaxableLabor);
			pricingTotals.CustomerTax2 += (cst2 + cst2TaxableFreight + cst2TaxableLabor);

			double taxableSetupPrice;
			if (pricingParams.UseTwoStepPrice)
			{
				taxableSetupPrice = quote.SetupCharges.GetTwoStepPrice();
			}
			else
			{
				taxableSetupPrice = quote.SetupCharges.GetCustomerPrice();
			}

			if (AbortPricingTotals())
				return pricingTotals;
			// Setup price is added to both customer subtotals.
			pricingTotals.CustomerSubTotal += taxableSetupPrice;   //  already added include inventory items
			pricingTotals.CustomerSubTotalExtended += taxableSetupPrice;

			// Setup charges feed the insurance base unless excluded; each tax part also needs
			// customer taxes, and freight or labor, to be included.
			if (insCharges && !ipo.ExcludeSetupCharges)
			{
				pricingTotals.CustomerInsuranceTotal += taxableSetupPrice;
				if (!ipo.ExcludeCustomerTaxes)
				{
					pricingTotals.CustomerInsuranceTotal += taxableSetupTax;
				}
				if (!ipo.ExcludeCustomerTaxes && !ipo.ExcludeCustomerFreight)
				{
					pricingTotals.CustomerInsuranceTotal += taxableSetupFreight;
				}
				if (!ipo.ExcludeCustomerTaxes && !ipo.ExcludeCustomerLabor)
				{
					pricingTotals.CustomerInsuranceTotal += taxableSetupLabor;
				}
				if (!ipo.ExcludeCustomerFreight)
				{
					pricingTotals.CustomerInsuranceTotal += setupFreight;
				}
				if (!ipo.ExcludeCustomerLabor)
				{
					pricingTotals.CustomerInsuranceTotal += setupLabor;
				}
			}

			if (AbortPricingTotals())
				return pricingTotals;

			// Dealer setup taxes and charges are added before rounding and before the overrides
			// below.
			pricingTotals.DealerTotalSalesTax1 += quote.SetupCharges.GetDealerTax1();
			pricingTotals.DealerTotalSalesTax2 += quote.SetupCharges.GetDealerTax2();
			pricingTotals.DealerTotalMiscCharge += quote.SetupCharges.GetDealerMisc();

			if (AbortPricingTotals())
				return pricingTotals;

			pricingTotals.DealerTotalHandlingCharge += quote.SetupCharges.GetDealerHandling();
			pricingTotals.DealerTotalFreightCharge += quote.SetupCharges.GetDealerFreight();

			//0003637 assures that cst1 + cst2 calcs come to the same total as the csttotal to help avoid discrepancies regarding csttotal and the total of cst1 + cst2
			pricingTotals.CustomerTotalSalesTax = (double)Math.Round((decimal)pricingTotals.CustomerTax1, 2, MidpointRounding.AwayFromZero);
			// With the line above, this replaces the running CustomerTotalSalesTax with the sum of
			// the two tax buckets, each rounded to cents away from zero, so the total always
			// equals the shown tax 1 plus tax 2. E.g. 12.345 and 3.004 give 12.35 + 3.00 = 15.35.
			pricingTotals.CustomerTotalSalesTax += (double)Math.Round((decimal)pricingTotals.CustomerTax2, 2, MidpointRounding.AwayFromZero);
			pricingTotals.DealerTotalSalesTax1 = (double)Math.Round((decimal)pricingTotals.DealerTotalSalesTax1, 2, MidpointRounding.AwayFromZero);
			pricingTotals.DealerTotalSalesTax2 = (double)Math.Round((decimal)pricingTotals.DealerTotalSalesTax2, 2, MidpointRounding.AwayFromZero);
			// Setup dealer price follows the same two-step choice as the line dealer subtotal.
			if (pricingParams.TwoStep || pricingParams.TwoStepUser)
			{
				pricingTotals.DealerSubTotal += quote.SetupCharges.GetTwoStepPrice();
			}
			else
			{
				pricingTotals.DealerSubTotal += quote.SetupCharges.GetDealerPrice();
			}

			if (AbortPricingTotals())
				return pricingTotals;

			// The setup charges receive the quote and the surtax so far and return the new quote
			// surtax total.
			pricingTotals.TotalSurtax = quote.SetupCharges.GetDealerSurTaxAmt(quote, pricingTotals.TotalSurtax);
			pricingTotals.TotalListPrice += quote.SetupCharges.GetListPrice();
			pricingTotals.TotalManufacturerPrice += quote.SetupCharges.GetListPrice();

			if (AbortPricingTotals())
				return pricingTotals;
			// Profit is the net customer subtotal minus the net dealer subtotal. E.g. 1000 − 50 −
			// (800 − 20) = 170.
			pricingTotals.TotalProfit = pricingTotals.CustomerSubTotal - Convert.ToDouble(pricingTotals.QuoteDiscountTotals.TotalCustomerDiscount) - (pricingTotals.DealerSubTotal - Convert.ToDouble(pricingTotals.QuoteDiscountTotals.TotalDealerDiscount));
			pricingTotals.CustomerTotalChargesCost = pricingTotals.CustomerTotalSalesTax + pricingTotals.CustomerTotalLaborCharge + pricingTotals.CustomerTotalFreightCharge;
			// Markup counts as a charge only when cd is left true.
			if (cd)
			{
				pricingTotals.CustomerTotalChargesCost += pricingTotals.CustomerTotalMarkup; // Corrected for Discount - bug #478
			}

			if (AbortPricingTotals())
				return pricingTotals;
			// The grand total without discount leaves out markup, which is already inside the
			// subtotal prices; the grand total then takes off the quote's total customer discount.
			pricingTotals.CustomerGrandTotalWithoutDiscount = pricingTotals.CustomerSubTotal + pricingTotals.CustomerTotalSalesTax + pricingTotals.CustomerTotalLaborCharge + pricingTotals.CustomerTotalFreightCharge;
			pricingTotals.CustomerGrandTotal = pricingTotals.CustomerSubTotal + pricingTotals.CustomerTotalSalesTax + pricingTotals.CustomerTotalLaborCharge + pricingTotals.CustomerTotalFreightCharge - Convert.ToDouble(pricingTotals.QuoteDiscountTotals.TotalCustomerDiscount);
			// Reflects the final cd value only, not whether any single line carried a discount.
			pricingTotals.CustomerHasDiscount = !cd;

			if (AbortPricingTotals())
				return pricingTotals;
			//re-working of the TotalTax Override Calculations.
			if (quote.TotalDealerTax1OverRide)
			{
				// Overrides replace the computed, rounded dealer values with the values stored on
				// the quote; they come before the dealer charge totals so those use the overridden
				// figures.
				pricingTotals.DealerTotalSalesTax1 = quote.TotalDealerTax1;
			}
			if (quote.TotalDealerTax2OverRide)
			{
				pricingTotals.DealerTotalSalesTax2 = quote.TotalDealerTax2;
			}
			if (AbortPricingTotals())
				return pricingTotals;
			if (quote.TotalDealerSHOverRide)
			{
				pricingTotals.DealerTotalFreightCharge = quote.TotalDealerSH;
			}
			if (quote.TotalDealerMiscOverRide)
			{
				pricingTotals.DealerTotalMiscCharge = quote.TotalDealerMisc;
			}
			if (quote.TotalDealerHOverRide)
			{
				pricingTotals.DealerTotalHandlingCharge = quote.TotalDealerH;
			}
			//----------------------------------
			if (AbortPricingTotals())
				return pricingTotals;
			// Dealer charges include both tax buckets, misc, handling, freight, surtax and
			// packing; packing that went into handling is only counted there.
			pricingTotals.DealerTotalChargesCost = pricingTotals.DealerTotalSalesTax1 + pricingTotals.DealerTotalSalesTax2 + pricingTotals.DealerTotalMiscCharge + pricingTotals.DealerTotalHandlingCharge + pricingTotals.DealerTotalFreightCharge + Convert.ToDouble(pricingTotals.TotalSurtax)+ pricingTotals.DealerTotalPackingCharge;
			pricingTotals.DealerGrandTotalWithoutDiscount = pricingTotals.DealerSubTotal + pricingTotals.DealerTotalChargesCost;
			pricingTotals.DealerGrandTotal = pricingTotals.DealerSubTotal + pricingTotals.DealerTotalChargesCost - Convert.ToDouble(pricingTotals.QuoteDiscountTotals.TotalDealerDiscount);

			if (AbortPricingTotals())
				return pricingTotals;
			// Payments are reported alongside the totals and are not subtracted from any grand
			// total here.
			pricingTotals.TotalPayments = quote.CashDepositsTotal(pricingParams.IncludeIncompletePaymentsInTotals);

			if (pricingParams.InsuranceCharges)
			{
				//If it's to exclude customer total, then we didn't cache out the CustomerInsuranceTotal yet
				if (!insCharges)
				{
					// Without exclusions the insurance base is the whole customer grand total
					// instead of the piecewise sum built above.
					pricingTotals.CustomerInsuranceTotal = pricingTotals.CustomerGrandTotal;
				}

				// The insurance charges are recomputed from the base; the insurance amount is then
				// added to the customer grand total only after every other customer total is
				// final.
				pricingTotals.CustomerInsuranceUpdated = quote.InsuranceCharges.UpdateInsuranceCharges(pricingTotals.CustomerInsuranceTotal);

				if (AbortPricingTotals())
					return pricingTotals;
				pricingTotals.CustomerGrandTotal += quote.InsuranceCharges.CustomerInsuranceTotal();
			}

			// Set on the normal return path only; an early return leaves this flag as it was.
			quote.SetupCharges.IncludeQuoteDiscounts = false;

			#region TRACING
			// Logs the finished totals and closes the indent opened at the start.
			if (EnablePriceTotalsTrace)
			{
				WritePriceTrace("Total Prices", (object)pricingTotals);
				WritePriceTrace("GetQuoteTotals", PriceTraceIndent.UnIndent);
			}
			#endregion

			return pricingTotals;
		}

		/// <summary>
		/// Updates the quote totals after you Price the Quote.
		/// </summary>
		/// <param name="quote">The quote.</param>
		/// <param name="pricingTotals">The pricing totals from a call to PriceQuote.</param>
		public static void UpdateDealerTaxAndChargeTotalsOnQuote(clsQuotation quote, QuotePricingTotals pricingTotals)
		{
			// Stores the dealer totals on the quote; the override branches in GetQuoteTotals read
			// these same fields, so once an override flag is set, later runs reuse the values
			// stored here.
			quote.TotalDealerTax1 = pricingTotals.DealerTotalSalesTax1;
			quote.TotalDealerTax2 = pricingTotals.DealerTotalSalesTax2;
			quote.TotalDealerSH = pricingTotals.DealerTotalFreightCharge;
			quote.TotalDealerMisc = pricingTotals.DealerTotalMiscCharge;
			quote.TotalDealerH = pricingTotals.DealerTotalHandlingCharge;
			// Surtax amount, rate and limit are stored as the decimals computed from the tax code.
			quote.TotalSurtaxAmt = pricingTotals.TotalSurtax;
			quote.TotalSurtaxRate = pricingTotals.SurTaxRate;
			quote.TotalSurtaxLimit = pricingTotals.SurTaxLimit;
		}
		
		/// <summary>
		/// Processes the quote totals. You can use one or the other of:
		/// ProcessQuoteTotals or GetQuoteTotals depending on if you want some statistics as well.
		/// </summary>
		/// <param name="quote">The quote.</param>
		/// <param name="pricingParams">The pricing params.</param>
		public static QuotePricingTotals ProcessQuoteTotals(clsQuotation quote, QuotePricingParams pricingParams)
		{
			// Totals are written to the quote whether or not GetQuoteTotals stopped early, so an
			// aborted run can store partial values.
			var pricingTotals = GetQuoteTotals(quote, pricingParams);
			
			quote.TotalSalesTax = pricingTotals.CustomerTotalSalesTax;
			quote.TotalFreightCharges = pricingTotals.CustomerTotalFreightCharge;
			// The quote keeps the grand totals after discounts, and for the customer after
			// insurance as well.
			quote.TotalDealerPrice = pricingTotals.DealerGrandTotal;
			quote.TotalCustomerPrice = pricingTotals.CustomerGrandTotal;
			
			// Runs last so the dealer tax and charge fields reflect this run, including any
			// overridden values.
			UpdateDealerTaxAndChargeTotalsOnQuote(quote, pricingTotals);
			
			return pricingTotals;
		}
	}
}
