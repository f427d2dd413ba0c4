using System;
using System.Collections.Generic;
using System.Linq;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.NameValue;
using System.Xml.XPath;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
    public abstract partial class Pricing
    {
        #region Private and Internal Methods
        #region Original UpdateMargin methods (actual updating of lines)

        /// <summary>
        /// Applies correct margin or markup to line and associated children.
        /// There should not be additional code before and/or after this method that is needed to update prices in a 
        /// specific context (foreground or background). If there is code that needs to be executed in a specific context
        /// that is not possible, make sure it is added to this method so all contexts handle situation correctly.
        /// If the code really needs to be outside of this method, make sure the call to update margin references 
        /// this single location and set correct flags.
        /// </summary>
        public static void UpdateMargin(IPriceFields lineItem, CustomerPriceItemList customerPriceItemList, bool twoStepUser,
                                        bool twoStepManager, MarkupTypes markupType, QuoteTypes quoteType, bool UseCustomerListPrice, 
                                        bool respectPriceLock, bool RecurseThroughChildren, bool UseCustomerListPriceCodes,
                                        DiscountCodeList CustomerListPriceCodes, DiscountCodeList DiscountCodes,
                                        bool UseBestDiscountCodePercentage, UserContexts UserContext,
                                        int BrandID, TwoStepCompanyMarkupPriceTypes twoStepBasePriceType,
                                        TwoStepCompanyDiscountList twoStepCompanyDiscounts)
        {
            // Passes false for copyDealerPriceToCustomerPriceForManualLines and null for
            // customerPricingPreferences, so callers of this overload get no profile-series price
            // items and no dealer-to-customer copy for manual lines.
            UpdateMargin(lineItem, customerPriceItemList, twoStepUser, twoStepManager, markupType, quoteType, UseCustomerListPrice,
                         respectPriceLock, RecurseThroughChildren, UseCustomerListPriceCodes, CustomerListPriceCodes, DiscountCodes,
                         UseBestDiscountCodePercentage, UserContext, BrandID, false, twoStepBasePriceType, twoStepCompanyDiscounts, null);

        }


        /// <summary>
        /// Same as the full overload but with no profile-series pricing preferences; only
        /// customerPriceItemList feeds the customer price item step.
        /// </summary>
        public static void UpdateMargin(IPriceFields lineItem, CustomerPriceItemList customerPriceItemList, bool twoStepUser,
                                       bool twoStepManager, MarkupTypes markupType, QuoteTypes quoteType, bool useCustomerListPrice,
                                       bool respectPriceLock, bool recurseThroughChildren, bool useCustomerListPriceCodes,
                                       DiscountCodeList customerListPriceCodes, DiscountCodeList discountCodes,
                                       bool useBestDiscountCodePercentage, UserContexts userContext,
                                       int brandID, bool copyDealerPriceToCustomerPriceForManualLines,
                                       TwoStepCompanyMarkupPriceTypes twoStepBasePriceType, 
                                       TwoStepCompanyDiscountList twoStepCompanyDiscounts)
        {
            UpdateMargin(lineItem, customerPriceItemList, twoStepUser, twoStepManager, markupType, quoteType, useCustomerListPrice, 
                         respectPriceLock, recurseThroughChildren, useCustomerListPriceCodes, customerListPriceCodes, discountCodes,
                         useBestDiscountCodePercentage, userContext, brandID, copyDealerPriceToCustomerPriceForManualLines, 
                         twoStepBasePriceType, twoStepCompanyDiscounts, null);

        }


        /// <summary>
        /// Order matters: two-step price first, then customer list price, then customer price
        /// (which reads the customer list price and its modifiers), then price items and promotions
        /// (which can overwrite CustomerPrice), and only then the extended prices, which must see
        /// the final unit prices.
        /// </summary>
        public static void UpdateMargin(IPriceFields lineItem, CustomerPriceItemList customerPriceItemList, bool twoStepUser,
                        bool twoStepManager, MarkupTypes markupType, QuoteTypes quoteType, bool useCustomerListPrice,
                        bool respectPriceLock, bool recurseThroughChildren, bool useCustomerListPriceCodes,
                        DiscountCodeList customerListPriceCodes, DiscountCodeList discountCodes,
                        bool useBestDiscountCodePercentage, UserContexts userContext,
                        int brandID, bool copyDealerPriceToCustomerPriceForManualLines,
                        TwoStepCompanyMarkupPriceTypes twoStepBasePriceType, TwoStepCompanyDiscountList twoStepCompanyDiscounts,
                        CustomerPriceItemList customerPricingPreferences)
        {
            bool customerListPriceLocked = false;
            bool customerPriceLocked = false;

            // The exact type check means subclasses of clsLineItem never read their lock flags, so
            // both locks stay false for them even when respectPriceLock is set.
            if (respectPriceLock && lineItem.GetType() == typeof(clsLineItem))
            {
                customerListPriceLocked = ((clsLineItem)lineItem).CustomerListPriceLocked;
                customerPriceLocked = ((clsLineItem)lineItem).CustomerPriceLocked;
            }

            // Two-step quotes and two-step users or managers are treated as markup unless the
            // markup type is Discount and AllowDiscountTypeForTwoStepQuotes permits it. For
            // example, a TwoStep quote with markup type Discount and the setting off still counts
            // as markup.
            bool usingMarkup = markupType == MarkupTypes.Markup 
                            || ((quoteType == QuoteTypes.TwoStep || twoStepUser || twoStepManager) && (markupType != MarkupTypes.Discount || !AllowDiscountTypeForTwoStepQuotes));

            // Runs before the customer prices and does not depend on them; it rebuilds
            // TwoStepCompanyDiscounts from scratch on every call.
            UpdateMarginSetTwoStepPricing(lineItem, twoStepCompanyDiscounts, twoStepUser);
            
            
            // If configurator line, then child lines apply anything pertaining to the child, so passing in these setting to the configurator line should not matter, as it does not have the
            //      data to look for anyway. We don't want to wipe out an existing pricing modifier list because we are not supposed to use customer list price codes.
            // Further: We only want to use customer list price codes if we are talking about non-configurator lines or configurator child lines. Top level configurator
            //      lines aren't supposed to have individual prices component mods applied to them; they are supposed to use the total of the child pricing.
            bool childUseCustomerListPriceCodes = useCustomerListPriceCodes;
            useCustomerListPriceCodes = useCustomerListPriceCodes && lineItem is clsLineItem && (lineItem.ConfiguratorType == ConfiguratorTypes.NoConfigurator
                                                                                               || lineItem.ConfiguratorType == ConfiguratorTypes.Part);

            // Must run before the customer price step, because with list price codes the customer
            // price discounts are applied to the PricingModifiersCustomer and CustomerListPrice
            // built here.
            UpdateMarginSetCustomerListPrice(lineItem, customerListPriceLocked, useCustomerListPriceCodes, useCustomerListPrice, 
                                             useBestDiscountCodePercentage, customerListPriceCodes, brandID);

            UpdateMarginSetCustomerPrice(lineItem,  customerPriceLocked, useCustomerListPriceCodes, useCustomerListPrice,
                                         useBestDiscountCodePercentage, discountCodes, brandID, copyDealerPriceToCustomerPriceForManualLines,
                                         markupType, quoteType, twoStepUser, twoStepManager, twoStepBasePriceType, usingMarkup);

            // Reset on every pass so promotions from an earlier pricing run never remain once the
            // line no longer qualifies; only the promotional step adds to it again.
            lineItem.AppliedCustomerPromotions = new AppliedCustomerPromotionList();
            if (lineItem is clsLineItem)
            {
                // May replace CustomerPrice and CustomerListPrice set just above when price items
                // apply, so the extended prices below must be computed after this call.
                UpdateMarginSetCustomerPriceItemPricing(lineItem as clsLineItem, customerPricingPreferences, 
                                                        customerPriceItemList, brandID, usingMarkup);
            }

            // Customer and dealer extended prices are computed before installation charges are
            // priced; manufacturer extended values follow afterwards.
            lineItem.CustomerExtendedPrice = ComputeExtendedPrice(lineItem.Quantity, lineItem.CustomerPrice);            
            lineItem.DealerExtendedPrice = ComputeExtendedPrice(lineItem.Quantity, lineItem.DealerPrice);

            if (lineItem is clsLineItem)
            {
                ((clsLineItem)lineItem).InstallationCharges.ComputePricing((clsLineItem)lineItem, false, markupType, false, userContext);                
            }

            lineItem.ManufacturerExtendedPrice = ComputeExtendedPrice(lineItem.Quantity, lineItem.ManufacturerPrice);
            lineItem.ManufacturerExtendedCost = ComputeExtendedPrice(lineItem.Quantity, lineItem.ManufacturerCost);

            // Children get the same settings, with useCustomerListPriceCodes as it was passed in,
            // before it was narrowed for this line, so each child narrows it for itself.
            if (recurseThroughChildren && lineItem.GetType() == typeof(clsLineItem))
            {
                foreach (clsLineItem childLine in ((clsLineItem)lineItem).LineItems)
                {
                    UpdateMargin(childLine, customerPriceItemList, twoStepUser, twoStepManager, markupType, quoteType,
                                 useCustomerListPrice, respectPriceLock, recurseThroughChildren, childUseCustomerListPriceCodes,
                                 customerListPriceCodes, discountCodes, useBestDiscountCodePercentage, userContext,
                                 brandID, copyDealerPriceToCustomerPriceForManualLines, twoStepBasePriceType, 
                                 twoStepCompanyDiscounts, customerPricingPreferences);
                }
            }
        }

        /// <summary>
        /// Computes TwoStepPrice from the list price less company discounts, from the dealer price
        /// plus two-step markup, or from the plain list price, in that order of precedence.
        /// </summary>
        private static void UpdateMarginSetTwoStepPricing(IPriceFields lineItem, TwoStepCompanyDiscountList twoStepCompanyDiscounts, bool isTwoStepUser)
        {
            lineItem.TwoStepCompanyDiscounts.Clear();
            decimal discountAmtToSubtract = 0;

            // ManualLines can't have two step/step markup pricing, they only use the ListPrice
            if (lineItem.ConfiguratorType == ConfiguratorTypes.ManualLineType && isTwoStepUser)
            {
                // ListPrice is fine for ManualLine (it doesn't have component pricing)
                lineItem.TwoStepPrice = lineItem.ListPrice;
                // Manual lines for two-step users get no company discounts;
                // TwoStepCompanyDiscounts stays empty after the Clear above.
                lineItem.TwoStepExtendedPrice = ComputeExtendedPrice(lineItem.Quantity, lineItem.TwoStepPrice);
                return;
            }

            // Take any discounts configured in the TwoStepCompanyDiscountsSetup screen subject and apply them to the discounts in the prospect's line item
            // TwoStepMarkupAmt, as percentage
            if (twoStepCompanyDiscounts.Count > 0)
            {
                // Each matching pair of line discount name and company discount adds one entry.
                // Duplicate names in either list add once per match, so the amount subtracted can
                // count twice.
                foreach (clsNameValueVisible lineItemDiscount in lineItem.Discounts)
                {
                    foreach (TwoStepCompanyDiscount companyDiscount in twoStepCompanyDiscounts)
                    {
                        if (lineItemDiscount.Name == companyDiscount.DiscountName)
                        {
                            // The company percentage is given in whole numbers. For example, a
                            // line discount of 40.00 with a company discount of 25 gives 40 × 0.25
                            // = 10.00 to subtract.
                            decimal calculatedDiscount = System.Convert.ToDecimal(lineItemDiscount.ValueD) * (companyDiscount.DiscountPercentage / 100);
                            // Zero results are skipped so no empty discount rows are listed.
                            if (calculatedDiscount != decimal.Zero)
                            {
                                lineItem.TwoStepCompanyDiscounts.Add(new clsNameValueVisible(lineItemDiscount.Name, calculatedDiscount.ToString()));
                                discountAmtToSubtract += calculatedDiscount;
                            }
                        }
                    }
                }
            }
            
            // The purpose of the list price is to ensure that any business rules that modify the retail price affect the two step price.  For manual lines, an 
            // inserted list price value is directly used as the two step selling price.  They will have a list price of 0, however, the 2 step user handled above
            // should have a manual list price (a user that is configuring a quote and has both the 2 step and the manual line types)
            if (twoStepCompanyDiscounts.Count > 0)
            {
                // When company discounts exist, the markup is based on the list price less
                // discounts rather than the dealer price. For example, a list price of 100 less 10
                // with a markup of 20% and a markup amount of 5 goes through ComputeMarkupPrice on
                // 90 and then adds 5.
                double listPriceLessDiscounts = lineItem.ListPrice - Convert.ToDouble(discountAmtToSubtract);
                lineItem.TwoStepPrice = ComputeMarkupPrice(lineItem.TwoStepMarkupPct, listPriceLessDiscounts);
                lineItem.TwoStepPrice += lineItem.TwoStepMarkupAmt;

            }
            else if (lineItem.TwoStepMarkupAmt == 0 && lineItem.TwoStepMarkupPct == 0)
            {
                // A quote may have been created without a two-step/multi-step user, thus leaving the Two-Step markup fields zeroed out
                lineItem.TwoStepPrice = lineItem.ListPrice;
            }
            else
            {
                // Without company discounts but with a two-step markup set, the base is the dealer
                // price.
                lineItem.TwoStepPrice = ComputeMarkupPrice(lineItem.TwoStepMarkupPct, lineItem.DealerPrice);
                lineItem.TwoStepPrice += lineItem.TwoStepMarkupAmt;
            }

            lineItem.TwoStepExtendedPrice = ComputeExtendedPrice(lineItem.Quantity, lineItem.TwoStepPrice);
        }

        /// <summary>
        /// Sets CustomerListPriceService from the customer modifiers, then, unless the value is
        /// locked, sets CustomerListPrice from list price codes, from the service total, or from
        /// ListPrice.
        /// </summary>
        private static void UpdateMarginSetCustomerListPrice(IPriceFields lineItem, bool customerListPriceLocked, bool useCustomerListPriceCodes,
                                                             bool useCustomerListPrice, bool useBestDiscountCodePercentage,
                                                             DiscountCodeList customerListPriceCodes, int brandID)
        {
            double customerListPriceService = 0;

            // The service total is refreshed only for plain lines; configurator lines keep their
            // earlier value unless the code path below sets it.
            if (lineItem.ConfiguratorType == ConfiguratorTypes.NoConfigurator)
            {
                // This sum uses the customer modifiers as they stood before this call; the code
                // path below clears and rebuilds them.
                foreach (clsNameValueVisible pricingMod in lineItem.PricingModifiersCustomer)
                {
                    customerListPriceService += pricingMod.ValueD;
                }
                lineItem.CustomerListPriceService = customerListPriceService;
            }
            

            if (!customerListPriceLocked)
            {
                if (useCustomerListPriceCodes)
                {
                    // The cast holds because UpdateMargin only allows useCustomerListPriceCodes
                    // for clsLineItem.
                    clsLineItem line = (clsLineItem)lineItem;
                    line.PricingModifiersCustomer.Clear();

                    // A zero list price leaves the customer modifiers empty and the customer list
                    // price at 0. The customer price step then skips its discount branch because
                    // CustomerListPrice is 0.
                    if (line.ListPrice == 0)
                    {
                        line.CustomerListPrice = 0;
                        return;
                    }

                    Dictionary<string, ModGroup> modGroups = DeterminePriceModGroupingForMarkup(line, true, null);

                    double newCustomerListPrice = 0;
                    double dealerPriceForMods = 0;
                    double multiplier;
                    double totalCustomerModValues;
                    // Best takes one percentage from the matching codes, while Sum adds them. The
                    // multiplier is 1 + percentage, so a positive value raises the price above the
                    // dealer price.
                    DiscountCodePercentageType discountCodePercentageType = useBestDiscountCodePercentage ? DiscountCodePercentageType.UseHighestValue : DiscountCodePercentageType.UseSum;

                    foreach (clsNameValueVisible dealerPricingMod in line.PricingModifiers)
                    {
                        multiplier = 1 + GetDiscountCodePercentage(line.DiscountCodes, customerListPriceCodes, dealerPricingMod.Name,
                                                                    discountCodePercentageType, brandID);
                        // The dealer price share of this modifier, taken from its modifier group.
                        double modDealerPrice = GetModDealerPrice(line, dealerPricingMod, modGroups);


                        // For example, a modifier dealer price of 50 with a percentage of 0.2
                        // gives 50 × 1.2 = 60 as the customer list price of that modifier.
                        double customerModValue = modDealerPrice * multiplier;
                        dealerPriceForMods += modDealerPrice;
                        newCustomerListPrice += customerModValue;
                        clsNameValueVisible newPricingMod = (clsNameValueVisible) dealerPricingMod.Clone();
                        newPricingMod.ValueD = customerModValue;
                        line.PricingModifiersCustomer.Add(newPricingMod);
                    }

                    // The part of the dealer price that no modifier covers gets the general
                    // percentage, found with a null modifier name. For example, a dealer price of
                    // 200 with modifiers totalling 150 leaves 50; at 0.1 that adds 55.
                    totalCustomerModValues = lineItem.DealerPrice - dealerPriceForMods;
                    multiplier = 1 + GetDiscountCodePercentage(line.DiscountCodes, customerListPriceCodes, null,
                                                                    discountCodePercentageType, brandID);
                    newCustomerListPrice += totalCustomerModValues * multiplier;

                    line.CustomerListPrice = newCustomerListPrice;
                    // The service value is set to the same total, overwriting the sum computed
                    // above.
                    line.CustomerListPriceService = newCustomerListPrice;
                }
                else if (useCustomerListPrice)
                {
                    // Non-single use of customer list price
                    if (lineItem.ConfiguratorType == ConfiguratorTypes.NoConfigurator)
                    {
                        // For single line, this is the most straightforward.
                        lineItem.CustomerListPrice = customerListPriceService;
                    }
                    else if (lineItem.ConfiguratorType == ConfiguratorTypes.CustomLineItem)
                    {
                        // I don't know what the list price would be here - play ball!
                        clsLineItem cLine = (clsLineItem)lineItem;
                        // Custom lines reuse their current customer price as the list price, so
                        // this must read CustomerPrice before the customer price step changes it.
                        lineItem.CustomerListPrice = cLine.CustomerPrice;
                    }
                }
                else
                {
                    // Probably not required while these bits of code are running in the background, but for completeness' sake, mimic what UpdateMargin does when neither use customer list price nor customer list price codes is used
                    lineItem.CustomerListPrice = lineItem.ListPrice;
                }
            }
        }


        /// <summary>
        /// Recomputes CustomerPrice unless it is overridden or locked. In discount mode with list
        /// price codes, it first derives MarkupPct from discount codes applied to the customer list
        /// price modifiers.
        /// </summary>
        private static void UpdateMarginSetCustomerPrice(IPriceFields lineItem, bool customerPriceLocked, bool useCustomerListPriceCodes,
                                                         bool useCustomerListPrice, bool useBestDiscountCodePercentage,
                                                         DiscountCodeList discountCodes, int brandID,
                                                         bool copyDealerPriceToCustomerPriceForManualLines,
                                                         MarkupTypes markupType, QuoteTypes quoteType, bool twoStepUser, 
                                                         bool twoStepManager, TwoStepCompanyMarkupPriceTypes twoStepBasePriceType,
                                                         bool usingMarkup)
        {
            if (!lineItem.OverrideCustomerPrice && !customerPriceLocked)
            {
                if (useCustomerListPriceCodes)
                {
                    clsLineItem line = (clsLineItem)lineItem;
                    
                    double newCustomerPriceBase = 0;    // set only by the discount updates

                    // Skipped in markup mode and for a zero customer list price; the zero check
                    // also keeps the MarkupPct division below from dividing by zero.
                    if (!usingMarkup && line.CustomerListPrice != 0)
                    {
                        double priceModValueSubtotal = 0;
                        DiscountCodePercentageType discountCodePercentageType = useBestDiscountCodePercentage ? DiscountCodePercentageType.UseHighestValue : DiscountCodePercentageType.UseSum;
                        line.PricingModifiersCustomerBase.Clear();

                        double multiplier;
                        foreach (clsNameValueVisible customerPricingMod in line.PricingModifiersCustomer)
                        {
                            clsNameValueVisible newPricingMod = (clsNameValueVisible)customerPricingMod.Clone();
                            double priceModValue = customerPricingMod.ValueD;
                            // The multiplier here is 1 − percentage, the reverse of the list price
                            // step: codes lower the price from the customer list price.
                            multiplier = 1 - GetDiscountCodePercentage(line.DiscountCodes, discountCodes, customerPricingMod.Name, discountCodePercentageType, brandID);

                            double priceItemValue = priceModValue * multiplier;
                            priceModValueSubtotal += priceModValue;
                            newCustomerPriceBase += priceItemValue;
                            newPricingMod.ValueD = priceItemValue;
                            line.PricingModifiersCustomerBase.Add(newPricingMod);
                        }

                        // The part of the customer list price not covered by modifiers gets the
                        // general discount, found with a null modifier name.
                        double modifierValuesSurplus = lineItem.CustomerListPrice - priceModValueSubtotal;
                        multiplier = 1 - GetDiscountCodePercentage(line.DiscountCodes, discountCodes, null, discountCodePercentageType, brandID);
                        newCustomerPriceBase += multiplier * modifierValuesSurplus;

                        if (lineItem.Discountable)
                        {
                            // Stored as a fraction of the customer list price. For example, a list
                            // price of 100 and a base of 80 give 0.2, and ComputeCustomerPrice
                            // then applies it. Lines that are not discountable keep their current
                            // MarkupPct and MarkupAmt.
                            lineItem.MarkupPct = (lineItem.CustomerListPrice - newCustomerPriceBase) / lineItem.CustomerListPrice;
                            lineItem.MarkupAmt = 0;
                        }
                    }
                }

                lineItem.CustomerPrice = ComputeCustomerPrice(lineItem, lineItem.MarkupAmt, lineItem.MarkupPct, twoStepUser, twoStepManager, 
                                                              markupType, quoteType, useCustomerListPrice || useCustomerListPriceCodes, 
                                                              copyDealerPriceToCustomerPriceForManualLines,
                                                              twoStepBasePriceType);
                // Keeps the computed price as the reference before any price item or promotion
                // overwrites CustomerPrice.
                lineItem.OriginalCustomerPrice = lineItem.CustomerPrice;
            }
        }

        /// <summary>
        /// Updates customer price pricing item mods and totals. This is done by finding each mod and its associated maching price item for both promotional and nonpromotional
        /// prices; the mod is treated differently based on the type of price item (adder, multiplier, amount saved considerations, etc.).
        /// </summary>
        /// <param name="lineItem">The working line item.</param>
        /// <param name="customerPricingPreferences">A container of discount codes related to profile series codes and CustomerPriceItems. This container is represented by the p2_pprofile_series_dcode and pprofile_series_all tables.</param>
        /// <param name="customerPriceItemList">A container of CustomerPriceItems</param>
        private static void UpdateMarginSetCustomerPriceItemPricing(clsLineItem lineItem, CustomerPriceItemList customerPricingPreferences,
                                                                   CustomerPriceItemList customerPriceItemList, int brandID, bool quoteIsMarkup)
        {
            // Custom lines never take price items, so CustomerPrice and the base modifiers are
            // left as the earlier steps set them.
            if (lineItem.ConfiguratorType == ConfiguratorTypes.CustomLineItem)
            {
                return;
            }

            CustomerPriceItemList finalCustomerPriceItemList = new CustomerPriceItemList();

            // Bit-flag test: profile items are used unless IgnoreProfiles is set. Explicit
            // customer price items below are always added.
            if ((lineItem.CustomerPricingOption & CustomerPricingOptions.IgnoreProfiles) != CustomerPricingOptions.IgnoreProfiles)
            {
                CustomerPriceItemList customerPriceItemsOfProfile = FilterPriceItemsByProfileSeries(customerPricingPreferences, FindNameOfProfileSeriesCode(lineItem.DiscountCodes));
                if (customerPriceItemsOfProfile != null)
                {
                    finalCustomerPriceItemList.AddRange(customerPriceItemsOfProfile);
                }
            }

            if (customerPriceItemList != null)
            {
                finalCustomerPriceItemList.AddRange(customerPriceItemList);
            }

            // With no items, CustomerPrice, CustomerListPrice and the modifiers stay as the
            // earlier steps computed them.
            if (finalCustomerPriceItemList.Count > 0)
            {
                CustomerPriceItemList customerListPriceItems = new CustomerPriceItemList();
                CustomerPriceItemList customerListPromotionalPriceItems = new CustomerPriceItemList();
                CustomerPriceItemList customerPriceItems = new CustomerPriceItemList();

                bool customerListPricePreCalculated = false;

                // 04/22/2019 - WI 10116 - bug fix - Since CLPC has higher priority than any other ProfileSeries type, CustomerPriceItems of this type will run against data
                // CLPC. We also need to cover the edge case where the same ProfileSeries code has a CLPC type CPI and another price based type CPI. Because both types exist, we are
                // using the first one we come across.
                foreach (CustomerPriceItem customerPriceItem in finalCustomerPriceItemList)
                {
                    // One CustomerListPricePreCalculated item anywhere in the list stops the
                    // customer list price from being recomputed below. That check ignores the
                    // brand; the other items must match brandID.
                    CustomerPriceItem.Types determinedType = customerPriceItem.DeterminePricingType();

                    if (determinedType == CustomerPriceItem.Types.CustomerListPricePreCalculated)
                    {
                        customerListPricePreCalculated = true;
                    }
                    else if (customerPriceItem.BrandID == brandID)
                    {
                        // Promotional items are sorted before their type is checked, so a
                        // promotional item never lands in the list price or customer price lists.
                        if (customerPriceItem.Promotional)
                        {
                            customerListPromotionalPriceItems.Add(customerPriceItem);
                        }
                        else if (determinedType == CustomerPriceItem.Types.DiscountListPriceToCreateCustomerListPrice
                                 || determinedType == CustomerPriceItem.Types.MarkupDealerPriceToCreateCustomerListPrice)
                        {
                            customerListPriceItems.Add(customerPriceItem);
                        }
                        else if (determinedType == CustomerPriceItem.Types.DiscountCustomerListPriceToCreateCustomerPrice 
                                 || determinedType == CustomerPriceItem.Types.DiscountListPriceToCreateCustomerPrice
                                 || determinedType == CustomerPriceItem.Types.MarkupDealerPriceToCreateCustomerPrice)
                        {
                            customerPriceItems.Add(customerPriceItem);
                        }
                    }
                }             

                // Cleared here because the promotional step always adds the final base modifiers
                // back, both with and without a promotion.
                lineItem.PricingModifiersCustomerBase.Clear();

                CustomerPriceItemList customerPriceItemsByMarkup;
                clsNameValueVisibleList nonPromoCustomerPriceMods;

                if (!customerListPricePreCalculated)
                {
                    lineItem.PricingModifiersCustomer.Clear();
                    // Rebuilds the customer list price from the list price items. This must come
                    // before the customer price filtering below, which can take its base modifiers
                    // from PricingModifiersCustomer.
                    customerPriceItemsByMarkup = FilterPriceItemsByMarkupType(lineItem, quoteIsMarkup, customerListPriceItems, true, out nonPromoCustomerPriceMods);
                    lineItem.PricingModifiersCustomer = UpdateMarginSetNonPromotionalPricing(lineItem, nonPromoCustomerPriceMods, customerPriceItemsByMarkup);
                    // The list price becomes the sum of the rebuilt customer modifiers.
                    lineItem.CustomerListPrice = TotalValue(lineItem.PricingModifiersCustomer);
                }

                // nonPromoCustomerPriceMods is reused as the out value; it now holds the base for
                // the customer price items, not for the list price items.
                customerPriceItemsByMarkup = FilterPriceItemsByMarkupType(lineItem, quoteIsMarkup, customerPriceItems, false, out nonPromoCustomerPriceMods);
                clsNameValueVisibleList baseCustomerPriceMods = UpdateMarginSetNonPromotionalPricing(lineItem, nonPromoCustomerPriceMods, customerPriceItemsByMarkup);
                // Always called, with or without promotions, because it is the step that writes
                // PricingModifiersCustomerBase and CustomerPrice.
                UpdateMarginSetPromotionalPricing(lineItem, customerListPromotionalPriceItems, brandID, baseCustomerPriceMods, quoteIsMarkup);
            }
        }

        /// <summary>
        /// Returns one modifier per input modifier, in the same order. The promotional step pairs
        /// modifiers by index, so the count and order must stay unchanged.
        /// </summary>
        private static clsNameValueVisibleList UpdateMarginSetNonPromotionalPricing(clsLineItem lineItem, clsNameValueVisibleList pricingModifiers, CustomerPriceItemList priceItems)
        {
            // Shared across all modifiers so each discount code is used only for its first
            // matching modifier.
            HashSet<DiscountCode> usedDiscountCodes = new HashSet<DiscountCode>();
            clsNameValueVisibleList finalPricingModifiers = new clsNameValueVisibleList();

            if (priceItems.Count == 0)
            {
                // If the price item list has no items, it means the price is the same as dealer.
                finalPricingModifiers = (clsNameValueVisibleList)pricingModifiers.Clone();
            }
            else
            {
                foreach (clsNameValueVisible dealerPricingMod in pricingModifiers)
                {
                    DiscountCodeList associatedCodes = GetAssociatedDiscountCodes(lineItem.DiscountCodes, dealerPricingMod);
                    double addend;
                    double multiplier;
                    CustomerPriceItem.Types type;
                    DetermineModValueAdderAndMultiplier(priceItems, associatedCodes, usedDiscountCodes, includeTieredPromotions: true, 
                                                        adder: out addend, multiplier: out multiplier, 
                                                        chosenType: out type);
                    double modifierPrice = GetPriceModValueForPriceItemType(dealerPricingMod, type, addend, multiplier); 
                    if (clsQuotation.RoundPricesBeforeStoring)
                    {
                        // Rounded to cents here and again in the amount-saved comparison, so both
                        // sides compare the same rounded values.
                        modifierPrice = Math.Round(modifierPrice, 2, MidpointRounding.AwayFromZero);
                    }

                    clsNameValueVisible nonPromoMod = (clsNameValueVisible)dealerPricingMod.Clone();
                    nonPromoMod.ValueD = modifierPrice;
                    // OriginalValue records this computed value as the starting point for later
                    // edits.
                    nonPromoMod.OriginalValue = nonPromoMod.Value;
                    finalPricingModifiers.Add(nonPromoMod);
                }
            }

            return finalPricingModifiers;
        }

        /// <summary>
        /// Iterates over the passed one or more CustomerPriceItems to find the price item which will set the customer price for the line item
        /// to produce the best margin/markup for the quote. The customer pricing modifiers will then be updated accordingly.
        /// </summary>
        /// <param name="lineItem"></param>
        /// <param name="customerPriceItems"></param>
        private static void UpdateMarginSetPromotionalPricing(clsLineItem lineItem, CustomerPriceItemList customerPriceItems, int brandID, 
                                                              clsNameValueVisibleList nonPromoMods, bool quoteIsMarkup)
        {
            // The best promotion is tracked through ref parameters across every candidate: each
            // tiered or single promotion, then the remaining promotions as one group.
            clsNameValueVisibleList bestPromoMods = new clsNameValueVisibleList();
            AppliedCustomerPromotionList bestCustomerPromotions = null;
            // MinValue means no candidate has won yet. Any candidate that is evaluated beats it,
            // even with zero or negative savings.
            double bestTotalAmountSaved = double.MinValue;

            // Exclude dealer & enforce tiered quantity requirements before evaluating for customer pricing item values
            foreach (CustomerPriceItem tieredPromotion in FilterPriceItemsByPromotions(customerPriceItems, brandID, true))
            {
                if ((tieredPromotion.Type & CustomerPriceItem.Types.Tiered) == CustomerPriceItem.Types.Tiered)
                {
                    // Amount and AdditionalUnits tiers save a fixed TieredDiscountValue and skip
                    // the per-modifier evaluation. Other tiered types fall through and are
                    // evaluated like a single promotion.
                    if ((tieredPromotion.TieredDiscountType == CustomerPriceItem.TieredDiscountTypes.AdditionalUnits) ||
                                (tieredPromotion.TieredDiscountType == CustomerPriceItem.TieredDiscountTypes.Amount))
                    {
                        UpdateMarginSetAmountSavedByTieredPromotion(lineItem, tieredPromotion, ref bestTotalAmountSaved, ref bestPromoMods, ref bestCustomerPromotions);
                        continue;
                    }
                }

                CustomerPriceItemList fltrdCustomerPriceItems = new CustomerPriceItemList();
                fltrdCustomerPriceItems.Add(tieredPromotion);
                CustomerPriceItemList markupFilteredPriceItems = FilterPriceItemsByMarkupType(lineItem, quoteIsMarkup, fltrdCustomerPriceItems, false, out var basePriceMods);
                // Each promotion is evaluated alone so the best single one can win.
                UpdateMarginSetAmountSaved(lineItem, markupFilteredPriceItems, nonPromoMods, basePriceMods, ref bestTotalAmountSaved, ref bestPromoMods, ref bestCustomerPromotions);

            }
            // Remaining promo prices, no tiered quantity breaks involved
            CustomerPriceItemList promoPriceItems = FilterPriceItemsByPromotions(customerPriceItems, brandID, false);
            promoPriceItems = FilterPriceItemsByMarkupType(lineItem, quoteIsMarkup, promoPriceItems, false, out var unusedPriceMods);
            // The same items, now without the tiered quantity breaks, are evaluated together as
            // one group. unusedPriceMods is the base modifier list for this group.
            UpdateMarginSetAmountSaved(lineItem, promoPriceItems, nonPromoMods, unusedPriceMods, ref bestTotalAmountSaved, ref bestPromoMods, ref bestCustomerPromotions);


            // Assign pricing mods/total from best promotion or the default
            if (bestTotalAmountSaved > double.MinValue)
            {
                lineItem.PricingModifiersCustomerBase.AddRange(bestPromoMods);
                if (ReferenceEquals(bestPromoMods, lineItem.PricingModifiersCustomer))
                {
                    // Only a tiered winner's modifiers are the line's own customer modifier list.
                    // Tiered winners keep the full customer modifiers as their base, so the
                    // savings must be subtracted here. For example, modifiers totalling 500 and a
                    // tier value of 50 give 450.
                    lineItem.CustomerPrice = TotalValue(lineItem.PricingModifiersCustomerBase) - bestTotalAmountSaved;
                }
                else
                {
                    // Non-tiered winners' modifiers already have their discounts applied, so their
                    // total is the price.
                    lineItem.CustomerPrice = TotalValue(lineItem.PricingModifiersCustomerBase);
                }
                
                lineItem.AppliedCustomerPromotions.AddRange(bestCustomerPromotions);
            }
            else
            {
                lineItem.PricingModifiersCustomerBase.AddRange(nonPromoMods);
                // With no promotion, the customer price items or the unchanged base modifiers set
                // the final price.
                lineItem.CustomerPrice = TotalValue(lineItem.PricingModifiersCustomerBase); // Note that CustomerPrice was set previously
            }
        }

        /// <summary>
        /// In this method we are comparing the value of the input pricing modifiers versus different, previous modifiers to determine which promotion will create
        /// the best customer price for the client. In further notes, the client is always preferred. On certain occassions, the best promotion price is created by
        /// multiple pairs of modifiers and price items, so they are collected and stored in bestCustomerPromotions in case we need to access them in the future.
        /// The sum of all the mods/price item combinations will determine the customer price for the line item (total).
        /// While going through the given price items, we important to ignore price items that are not applicable to the brand or different type of customer pricing.
        /// This method is called multiple times per UpdateMarging call, so we maintain global modifiers, customer promotions and customer price across calls with ref.
        /// </summary>
        /// <param name="lineItem">The working line item to update margin for.</param>
        /// <param name="promotionalPriceItems">A customer price item that belongs to the client and has the Promotional flag set to true</param>
        /// <param name="nonPromoMods">If only the default promotions are availible, this is the container of modifiers that would be assigned</param>
        /// <param name="bestTotalAmountSaved">The total of which the item modifiers should be subtracted from.</param>
        /// <param name="bestPromoMods">A reference to the local container of modifers that are associated with the best promotion.</param>
        /// <param name="bestCustomerPromotions">A reference to the local container of customer promotions in case they are neccessary to access later for future retrieval of reward series codes.</param>
        private static void UpdateMarginSetAmountSaved(clsLineItem lineItem, CustomerPriceItemList promotionalPriceItems, 
                                                       clsNameValueVisibleList nonPromoMods, clsNameValueVisibleList baseModifiers,
                                                       ref double bestTotalAmountSaved, ref clsNameValueVisibleList bestPromoMods,
                                                       ref AppliedCustomerPromotionList bestCustomerPromotions)
        {
            // Modifiers are paired by index with nonPromoMods, so a base list of another length
            // cannot be compared and the candidate is dropped.
            if (baseModifiers.Count != nonPromoMods.Count)
            { 
                return; 
            }

            if (promotionalPriceItems.Count > 0)
            {
                // Each candidate set starts with fresh discount code use, so codes used by one
                // candidate do not block another.
                HashSet<DiscountCode> usedDiscountCodes = new HashSet<DiscountCode>();
                clsNameValueVisibleList finalPromotionalPricingModifiers = new clsNameValueVisibleList();
                AppliedCustomerPromotionList customerPromotions = new AppliedCustomerPromotionList();


                double totalAmountSaved = 0;
                for (int i = 0; i < baseModifiers.Count; i++)
                {
                    clsNameValueVisible promoMod = baseModifiers[i];
                    DiscountCodeList associatedCodes = GetAssociatedDiscountCodes(lineItem.DiscountCodes, promoMod);
                    double addend;
                    double multiplier;
                    CustomerPriceItem.Types type;
                    Dictionary<CustomerPriceItem, double> assocPromotionalPriceItems = DetermineModValueAdderAndMultiplier(promotionalPriceItems,
                                                                                       associatedCodes, usedDiscountCodes,
                                                                                       includeTieredPromotions: true, adder: out addend,
                                                                                       multiplier: out multiplier, chosenType: out type);
                    double modifierPrice = GetPriceModValueForPriceItemType(promoMod, type, addend, multiplier);
                    clsNameValueVisible nonPromoMod = nonPromoMods[i];

                    if (clsQuotation.RoundPricesBeforeStoring)
                    {
                        modifierPrice = Math.Round(modifierPrice, 2, MidpointRounding.AwayFromZero);
                        // This rounds the shared non-promotional modifier in place, so the rounded
                        // value persists into nonPromoMods, which becomes the final base when no
                        // promotion wins.
                        nonPromoMod.ValueD = Math.Round(nonPromoMod.ValueD, 2, MidpointRounding.AwayFromZero);
                    }

                    double amountSaved = nonPromoMod.ValueD - modifierPrice;

                    // Differences under half a cent count as no saving. The non-promotional value
                    // is kept so rounding noise neither creates a promotion nor shifts the price.
                    if (amountSaved > -0.005 && amountSaved < 0.005)
                    {
                        modifierPrice = nonPromoMod.ValueD;
                    }
                    else
                    {
                        totalAmountSaved += amountSaved;
                        AssignAmountsSaved(assocPromotionalPriceItems, addend, amountSaved, customerPromotions, nonPromoMod.ValueD);
                    }

                    clsNameValueVisible promotionalMod = (clsNameValueVisible)promoMod.Clone();
                    promotionalMod.ValueD = modifierPrice;
                    promotionalMod.OriginalValue = promotionalMod.Value;
                    finalPromotionalPricingModifiers.Add(promotionalMod);
                }
                // A strict comparison means that on equal savings the earlier candidate stays, so
                // the evaluation order above decides ties.
                if (totalAmountSaved > bestTotalAmountSaved)
                {
                    bestTotalAmountSaved = totalAmountSaved;
                    bestPromoMods = finalPromotionalPricingModifiers;
                    bestCustomerPromotions = customerPromotions;
                }
            }
        }

        private static void UpdateMarginSetAmountSavedByTieredPromotion(clsLineItem lineItem, CustomerPriceItem tieredPromotion,
                                                      ref double bestTotalAmountSaved, ref clsNameValueVisibleList bestPromoMods,
                                                      ref AppliedCustomerPromotionList bestCustomerPromotions)
        {
            if (tieredPromotion != null)
            {
                clsNameValueVisibleList finalPromotionalPricingModifiers = new clsNameValueVisibleList();
                AppliedCustomerPromotionList customerPromotions = new AppliedCustomerPromotionList();
                double totalAmountSaved = 0.0;

                var appliedPriceItems = new Dictionary<CustomerPriceItem, double>();
                // The saving is the fixed tier value, whatever the line's quantity or price.
                totalAmountSaved = tieredPromotion.TieredDiscountValue;
                appliedPriceItems.Add(tieredPromotion, tieredPromotion.TieredDiscountValue);
                AssignAmountsSaved(appliedPriceItems, totalAmountSaved, totalAmountSaved, 
                                   customerPromotions, lineItem.CustomerListPrice);

                // This is the line's live customer modifier list, not a copy; the caller later
                // adds it to the base modifiers.
                finalPromotionalPricingModifiers = lineItem.PricingModifiersCustomer;
                
                if (totalAmountSaved > bestTotalAmountSaved)
                {
                    bestTotalAmountSaved = totalAmountSaved;
                    bestPromoMods = finalPromotionalPricingModifiers;
                    bestCustomerPromotions = customerPromotions;
                }

            }
        }

        #endregion

        #region Support methods for pricing methods

        /// <summary>
        /// Returns the first profile-series code only; with none, it returns an empty string, and
        /// the caller then falls back to the default profile.
        /// </summary>
        private static string FindNameOfProfileSeriesCode(DiscountCodeList lineItemCodes)
        {
            foreach (DiscountCode item in lineItemCodes)
            {
                if (item.AutoGenerated == DiscountCode.AutoGeneratedTypes.ProfileSeries)
                {
                    return item.Name;
                }
            }
            return string.Empty;
        }

        private static CustomerPriceItemList FilterPriceItemsByProfileSeries(CustomerPriceItemList priceItems, string profileSeriesCodeFilter)
        {
            CustomerPriceItemList returnValue = new CustomerPriceItemList();
            if (priceItems == null || priceItems.Count == 0)
            {
                return returnValue;
            }

            if (string.IsNullOrEmpty(profileSeriesCodeFilter))
            {
                profileSeriesCodeFilter = "DEFAULT_PROFILE_CODE";
            }

            // Exact, case-sensitive matches on the profile series code.
            returnValue.AddRange(priceItems.FindAll(item => item.ProfileSeriesCode == profileSeriesCodeFilter));

            // If our returned searched container has no items with the given parameter, but the parameter isn't the default, search again for default.
            // If our returned searched container has no items and the currently searched parameter is the default, there are no items that match the given parameter.
            // We should break out here with an empty return.
            if (returnValue.Count == 0 && profileSeriesCodeFilter != "DEFAULT_PROFILE_CODE")
            {
                returnValue.AddRange(priceItems.FindAll(item => item.ProfileSeriesCode == "DEFAULT_PROFILE_CODE"));
            }

            return returnValue;
        }

        /// <summary>
        /// Keeps the first group of items sharing one pricing type. A later item of another type
        /// replaces that group only when it matches the quote's markup mode and the current group
        /// does not; otherwise it is dropped. The out value is the modifier list those items price
        /// against.
        /// </summary>
        private static CustomerPriceItemList FilterPriceItemsByMarkupType(clsLineItem lineItem, bool quoteIsMarkup,
                                                                          CustomerPriceItemList priceItems, bool forCustomerListPrice,
                                                                          out clsNameValueVisibleList basePriceMods)
        {
            bool firstMarkup = false;
            CustomerPriceItem.Types type = CustomerPriceItem.Types.None;
            CustomerPriceItemList finalPriceItems = new CustomerPriceItemList(priceItems.Count);
            foreach (CustomerPriceItem priceItem in priceItems)
            {
                CustomerPriceItem.Types currentType = priceItem.DeterminePricingType();
                bool currentIsMarkup = CustomerPriceItem.IsMarkup(currentType);
                if (type == CustomerPriceItem.Types.None)
                {
                    // Clear is a no-op on the first item; the list is always empty here.
                    finalPriceItems.Clear();
                    finalPriceItems.Add(priceItem);
                    type = currentType;
                    firstMarkup = currentIsMarkup;
                    continue;
                }

                if (type == currentType)
                {
                    finalPriceItems.Add(priceItem);
                    continue;
                }

                if (firstMarkup != quoteIsMarkup && currentIsMarkup == quoteIsMarkup)
                {
                    finalPriceItems.Clear();
                    finalPriceItems.Add(priceItem);
                    type = currentType;
                    firstMarkup = currentIsMarkup;
                    continue;
                }
            }

            // With no items, the base still has to be chosen: the dealer modifiers for list price,
            // or the customer list modifiers for customer price.
            if (finalPriceItems.Count == 0)
            {
                if (forCustomerListPrice)
                {
                    type = CustomerPriceItem.Types.DiscountListPriceToCreateCustomerListPrice;
                }
                else
                {
                    // 04/22/2019 - WI 10116 - bug fix - Since CLPC has higher priority than any other ProfileSeries type and all those other types run against CP, 
                    // in the we don't find any other CustomerPriceItem output cases, use CP.
                    type = CustomerPriceItem.Types.DiscountCustomerListPriceToCreateCustomerPrice;
                }
            }

            // Update and collect the relevant base modifiers and type that will be compared against. We don't need to know the markup/discount information, 
            // but should apply a correct toggle that reflects proper pricing and markup type.
            switch (type)
            {
                case CustomerPriceItem.Types.DiscountCustomerListPriceToCreateCustomerPrice:
                    basePriceMods = lineItem.PricingModifiersCustomer;
                    break;
                case CustomerPriceItem.Types.DiscountListPriceToCreateCustomerListPrice:
                case CustomerPriceItem.Types.DiscountListPriceToCreateCustomerPrice:
                    basePriceMods = lineItem.PricingModifiers;
                    break;
                case CustomerPriceItem.Types.MarkupDealerPriceToCreateCustomerListPrice:
                case CustomerPriceItem.Types.MarkupDealerPriceToCreateCustomerPrice:
                    // Markup types are based on dealer prices, so they work on a clone: writing
                    // dealer values into the line's own modifiers would corrupt the list prices.
                    basePriceMods = (clsNameValueVisibleList)lineItem.PricingModifiers.Clone();
                    Dictionary<string, ModGroup> modGroups = DeterminePriceModGroupingForMarkup(lineItem, supportsDiscountWithNoMod: false, basePriceMods);
                    foreach (clsNameValueVisible pricingMod in basePriceMods)
                    {
                        pricingMod.ValueD = GetModDealerPrice(lineItem, pricingMod, modGroups);
                    }
                    break;
                default:
                    // The out parameter must be assigned before the throw for the method to
                    // compile; any type not listed here is unsupported.
                    basePriceMods = null;
                    throw new NotImplementedException("Pricing type " + type.ToString() + " has not been implemented.");
            }


            return finalPriceItems;
        }

        #endregion
        #endregion
    }
}
