/*
 * Provides the Pricing class's helpers for price modifiers, customer promotions and customer
 * markup or discount. For customer promotions, the item list is narrowed to promotional,
 * non-tiered items of the line's brand. Each customer price modifier is then matched to its
 * discount codes, and DetermineModValueAdderAndMultiplier folds the matching codes into one
 * multiplier and one adder, recording which promotion produced each share. AssignAmountsSaved and
 * AddOrUpdatePromotion split a total saving across those promotions and merge entries that share
 * description and dates. GetCustomerBasePrice picks the base price from the markup type, two-step
 * flags and manual-line settings, and the markup, extended-markup and customer-price methods all
 * build on that base. They apply one shared test for whether the line is priced as a markup or a
 * discount.
 */
using System;
using System.Diagnostics;
using System.Collections;
using System.Collections.Generic;
using ZALDETIA.CommonLibrary.NameValue;
using WeltaRia.WebCommon;


namespace ZALDETIA.CommonLibrary
{
    public abstract partial class Pricing
    {
        /// <summary>
        /// Builds a new list of the items that are promotional, either auto-applied or manually
        /// applied, belong to brandID and whose Exclusive flag equals the argument exactly. Calling
        /// it once with exclusive true and once with false splits the applied promotions into two
        /// disjoint sets. An empty input gives an empty list, and the input list is not changed.
        /// </summary>
        private static CustomerPriceItemList FilterPriceItemsByPromotions(CustomerPriceItemList priceItems, int brandID, bool exclusive)
        {
            CustomerPriceItemList list = new CustomerPriceItemList();
            foreach (CustomerPriceItem item in priceItems)
            {
                if (item.Promotional)
                {
                    if (item.AutoApply || item.ManuallyApplied)
                    {
                        if (item.BrandID == brandID && item.Exclusive == exclusive)
                        {
                            list.Add(item);
                        }
                    }
                }
            }

            return list;
        }

        /// <summary>
        /// Returns the modifier groups to price this line by, or null when it should be priced
        /// ungrouped. When null, GetModDealerPrice falls back to a proportional share of the dealer
        /// price. When no modifier list is passed, the line's own PricingModifiers are used.
        /// </summary>
        private static Dictionary<string, ZALDETIA.CommonLibrary.NameValue.ModGroup> DeterminePriceModGroupingForMarkup(Quotation.clsLineItem lineItem, bool supportsDiscountWithNoMod, NameValue.clsNameValueVisibleList pricingModifiers = null)
        {
            if (pricingModifiers == null)
                pricingModifiers = lineItem.PricingModifiers;

            bool needsModGrouping = false;
            // A dealer price or dealer discount that has been overridden turns grouping off,
            // whatever groupers the modifiers carry.
            if (lineItem.OverrideDealerPrice || lineItem.OverrideDealerDiscount)
            {
                needsModGrouping = false;
            }
            else
            {
                for (int x = 0; x < pricingModifiers.Count; x++)
                {
		            NameValue.clsNameValueVisible mod = pricingModifiers[x];
                    // One modifier with a non-empty Grouper is enough, so the scan stops at the
                    // first one found.
                    needsModGrouping = mod.Grouper != null && mod.Grouper.Length > 0;
                    if (needsModGrouping)
                        break;
                }
            }

            Dictionary<string, NameValue.ModGroup> modGroups = null;
            if (needsModGrouping)
            {
                // The default price modifier returned through the out parameter is not used here;
                // only the dictionary of groups is kept.
                modGroups = ZALDETIA.CommonLibrary.NameValue.ModGroup.Split(pricingModifiers, lineItem.Discounts, out ZALDETIA.CommonLibrary.NameValue.clsNameValueVisible defaultPriceMod);

                if (!supportsDiscountWithNoMod)
                {
                    foreach (string key in modGroups.Keys)
                    {
                        NameValue.ModGroup modGroup = modGroups[key];

                        // When the caller cannot handle a group that has discounts but no price
                        // modifier to attach them to, one such group with a non-zero discount
                        // total drops grouping for the whole line. The method then returns null,
                        // and pricing falls back to the ungrouped path.
                        if (modGroup.HasNoPriceMod && TotalValue(modGroup.Discounts) != 0)
                        {
                            needsModGrouping = false;
                            modGroups = null;
                            break;
                        }
                    }
                }
            }
            return modGroups;
        }

        /// <summary>
        /// Gives the dealer-price share for one price modifier. With groups, the group keyed by the
        /// modifier's Grouper, with a null grouper read as the empty string, does the work. A key
        /// not in the dictionary makes the indexer throw KeyNotFoundException.
        /// </summary>
        private static double GetModDealerPrice(Quotation.clsLineItem lineItem, NameValue.clsNameValueVisible priceMod, Dictionary<string, ZALDETIA.CommonLibrary.NameValue.ModGroup> modGroups)
        {
            if (modGroups != null)
            {
                string grouper = priceMod.Grouper ?? string.Empty;

                return modGroups[grouper].GetDealerPrice(priceMod);
            }
            else
            {
                // With a zero list price no proportion can be formed, so the dealer price is split
                // evenly. For example, a dealer price of 600 across 3 modifiers gives 200 each.
                if (lineItem.ListPrice == 0)
                    return lineItem.DealerPrice / lineItem.PricingModifiers.Count;

                // Scales the modifier by the dealer-to-list ratio. For example, a modifier of 200
                // with a dealer price of 600 and a list price of 1000 gives 200 * 600 / 1000 =
                // 120.
                return (priceMod.ValueD * lineItem.DealerPrice / lineItem.ListPrice);
            }
        }

        /// <summary>
        /// Concatenates the per-line results for every line of the master, using the master's
        /// BrandID for all of them. A promotion used by several lines, or by several modifiers of
        /// one line, appears once for each use.
        /// </summary>
        public static List<CustomerPriceItem> GetAvailableCustomerListToCustomerPromotions(Quotation.clsLineItemMaster oLIM, CustomerPriceItemList customerPriceItemList)
        {
            List<CustomerPriceItem> pricesUsed = new List<CustomerPriceItem>();
            for (int i = 0; i < oLIM.LineItems.Count; i++)
            {
                Quotation.clsLineItem lineItem = oLIM.LineItems[i] as Quotation.clsLineItem;
                pricesUsed.AddRange(GetAvailableCustomerListToCustomerPromotions(lineItem, customerPriceItemList, oLIM.BrandID));
            }
            return pricesUsed;
        }

        /// <summary>
        /// Lists the customer promotions that would take part in pricing this line's customer
        /// modifiers. It returns an empty list when the price list is null or empty, or when no
        /// item qualifies. Unlike FilterPriceItemsByPromotions, the AutoApply, ManuallyApplied and
        /// Exclusive flags are not checked here.
        /// </summary>
        public static List<CustomerPriceItem> GetAvailableCustomerListToCustomerPromotions(Quotation.clsLineItem lineItem, CustomerPriceItemList customerPriceItemList, int brandID)
        {
            List<CustomerPriceItem> pricesUsed = new List<CustomerPriceItem>();
            if (customerPriceItemList != null && customerPriceItemList.Count > 0)
            {
                CustomerPriceItemList listOfCustomerPromos = new CustomerPriceItemList();

                foreach (CustomerPriceItem p in customerPriceItemList)
                {
                    if (p.Promotional && p.BrandID == brandID)
                    {
                        // Types is tested as a bit mask, so any item with the Tiered bit set is
                        // left out, even if other bits are also set.
                        if ((p.Type & CustomerPriceItem.Types.Tiered) != CustomerPriceItem.Types.Tiered)
                            listOfCustomerPromos.Add(p);
                    }
                }
                if (listOfCustomerPromos.Count > 0)
                {
                    for (int i = 0; i < lineItem.PricingModifiersCustomer.Count; i++)
                    {
                        clsNameValueVisible customerPriceMod = lineItem.PricingModifiersCustomer[i];
                        DiscountCodeList modCodes = GetAssociatedDiscountCodes(lineItem.DiscountCodes, customerPriceMod);
                        // A fresh set is made for each modifier, so an amount code counted for one
                        // modifier can be counted again for the next one in this listing.
                        HashSet<DiscountCode> adderCodesUsedByLine = new HashSet<DiscountCode>();

                        double multiplier, adder;
                        CustomerPriceItem.Types typeChosen;
                        // Tiered promotions are excluded, and the multiplier, adder and chosen
                        // type are discarded. Only the keys, meaning which promotions matched, are
                        // kept.
                        Dictionary<CustomerPriceItem, double> saveAmount = DetermineModValueAdderAndMultiplier(listOfCustomerPromos, modCodes, adderCodesUsedByLine, false, out multiplier, out adder, out typeChosen);

                        foreach (CustomerPriceItem itemUsed in saveAmount.Keys)
                        {
                            pricesUsed.Add(itemUsed);
                        }
                    }

                }
            }
            return pricesUsed;
        }

        /// <summary>
        /// Applies a combined multiplier and adder to a customer modifier value. Discount types
        /// subtract the adder and markup types add it, with the multiplier applied first in both
        /// cases. For example, a value of 100 with multiplier 0.9 and adder 5 gives 85 as a
        /// discount and 95 as a markup.
        /// </summary>
        private static double GetPriceModValueForPriceItemType(clsNameValueVisible customerPriceMod, CustomerPriceItem.Types type, double adder, double multiplier)
        {
            double customerValue = customerPriceMod.ValueD;
            if (!CustomerPriceItem.IsMarkup(type))
            {
                customerValue = customerValue * multiplier - adder;
            }
            else
            {
                customerValue = customerValue * multiplier + adder;
            }
            return customerValue;
        }

        /// <summary>
        /// Records how much of totalSaved each promotion produced. The values in itemsToAmounts are
        /// the ones DetermineModValueAdderAndMultiplier returns: a factor for percentage items and
        /// a summed amount for amount items. With zero or one item the whole total goes to that
        /// item, or nowhere when there is none.
        /// </summary>
        private static void AssignAmountsSaved(Dictionary<CustomerPriceItem, double> itemsToAmounts, double totalAdder, double totalSaved, AppliedCustomerPromotionList promoValues, double NonPromoModValueD)
        {
            if (itemsToAmounts.Count < 2)
            {
                foreach (CustomerPriceItem itemUsed in itemsToAmounts.Keys)
                {
                    AddOrUpdatePromotion(promoValues, itemUsed, totalSaved);
                }
            }
            else
            {
                // With several items, percentage items are applied first, in sequence, each to the
                // value left by the one before. The last item processed (count reaches 0) absorbs
                // any remainder, so the recorded savings add up to totalSaved. Items whose
                // discount type is neither Percentage nor Amount get no entry.
                double originalValue = NonPromoModValueD;
                double totalAmountSaved = totalSaved;
                int count = itemsToAmounts.Count;
                foreach (CustomerPriceItem itemUsed in itemsToAmounts.Keys)
                {
                    if (itemUsed.DetermineDiscountType() == CustomerPriceItem.Types.Percentage)
                    {
                        count--;
                        // For example, starting at 100 with factors 0.9 and then 0.8 and a total
                        // of 28: the first item saves 10 and leaves 90, and the second saves 90 *
                        // 0.2 = 18, with nothing left over.
                        double amountSaved = originalValue * (1 - itemsToAmounts[itemUsed]);
                        originalValue -= amountSaved;
                        totalAmountSaved -= amountSaved;
                        if (count == 0)
                        {
                            amountSaved += totalAmountSaved;
                        }

                        AddOrUpdatePromotion(promoValues, itemUsed, amountSaved);
                    }
                }
                foreach (CustomerPriceItem itemUsed in itemsToAmounts.Keys)
                {
                    CustomerPriceItem.Types type = itemUsed.DetermineDiscountType();
                    if (type == CustomerPriceItem.Types.Amount)
                    {
                        // count carries on from the percentage pass, so it reaches 0 only at the
                        // last item across both passes.
                        count--;
                        System.Double amount = itemsToAmounts[itemUsed];
                        if (count == 0)
                        {
                            // The last amount item takes whatever is left of the total instead of
                            // its own stored amount. For example, a percentage saving of 10 out of
                            // a total of 15 leaves 5 for it, and the remainder drops to 0.
                            amount = totalAmountSaved;
                        }
                        totalAmountSaved -= amount;
                        if (count == 0)
                        {
                            amount += totalAmountSaved;
                        }
                        AddOrUpdatePromotion(promoValues, itemUsed, amount);
                    }
                }
            }
        }


        /// <summary>
        /// Adds savings to an existing entry whose description, start date and end date all equal
        /// the item's; the first match wins. Otherwise it appends a new entry copied from the item.
        /// Two items that differ only in ID merge into one entry that keeps the first item's
        /// PromotionID.
        /// </summary>
        private static void AddOrUpdatePromotion(AppliedCustomerPromotionList promos, CustomerPriceItem itemUsed, double amountSaved)
        {
            foreach (AppliedCustomerPromotion app in promos)
            {
                if (app.DefaultDescription == itemUsed.Description && app.StartDate == itemUsed.StartDate && app.EndDate == itemUsed.EndDate)
                {
                    app.Savings += amountSaved;
                    return;
                }
            }
            // IsTieredPromotion is read from the Tiered bit. TieredDiscountValue fills both
            // ExtraDataDouble and TieredDiscountValue.
            promos.Add(new AppliedCustomerPromotion() { DefaultDescription = itemUsed.Description, Savings = amountSaved, StartDate = itemUsed.StartDate, EndDate = itemUsed.EndDate, TranslatedDescriptions = itemUsed.TranslatedDescriptions, PromotionID = itemUsed.ID, IsTieredPromotion = (itemUsed.Type & CustomerPriceItem.Types.Tiered) == CustomerPriceItem.Types.Tiered, ExtraDataString = itemUsed.DescriptionDetails, ExtraDataDouble = itemUsed.TieredDiscountValue, TieredDiscountType = itemUsed.TieredDiscountType, TieredDiscountValue = itemUsed.TieredDiscountValue });
        }


        /// <summary>
        /// Picks the codes that apply to one modifier, in input order and each at most once. A code
        /// with no modifier list applies to every modifier. A code with a list applies only when
        /// the list contains the modifier's Name exactly.
        /// </summary>
        public static DiscountCodeList GetAssociatedDiscountCodes(DiscountCodeList codes, clsNameValueVisible mod)
        {
            DiscountCodeList associatedCodes = new DiscountCodeList();
            foreach (DiscountCode code in codes)
            {
                if (code.GetPricingModifiersCount() == 0)
                {
                    associatedCodes.Add(code);
                }
                else
                {
                    foreach (string name in code.GetPricingModifiers())
                    {
                        if (mod.Name == name)
                        {
                            associatedCodes.Add(code);
                            break;
                        }
                    }
                }
            }
            return associatedCodes;
        }


        /// <summary>
        /// Combines a modifier's matching promotions into one multiplier and one summed adder, and
        /// returns each contributing promotion with its own amount or factor. Amount codes add to
        /// the adder and are recorded in addersAlreadyUsedByLine. The caller owns that set, and it
        /// is changed here, so a code is added at most once for as long as the caller keeps reusing
        /// the set.
        /// </summary>
        private static Dictionary<CustomerPriceItem, double> DetermineModValueAdderAndMultiplier(CustomerPriceItemList itemList, DiscountCodeList modCodes, HashSet<DiscountCode> addersAlreadyUsedByLine, bool includeTieredPromotions, out double multiplier, out double adder, out CustomerPriceItem.Types chosenType)
        {
            // double.MaxValue marks "no factor yet", so the first factor replaces it instead of
            // multiplying it.
            multiplier = double.MaxValue;
            adder = 0;
            chosenType = CustomerPriceItem.Types.None;
            Dictionary<CustomerPriceItem, double> itemsUsed = new Dictionary<CustomerPriceItem, double>();
            Dictionary<CustomerPriceItem, double> allotherItems = new Dictionary<CustomerPriceItem, double>();
            foreach (CustomerPriceItem item in itemList)
            {
                // chosenType is fixed by the first item that matches a code, or by a tiered item
                // when tiered promotions are included. Items whose pricing type differs after that
                // are skipped, so the order of the list decides which kind wins.
                CustomerPriceItem.Types types = item.DeterminePricingType();
                //just like discounts, percentages cannot share an item with lists
                if (chosenType != CustomerPriceItem.Types.None && types != chosenType)
                    continue;

                DiscountCode bestCodeMatch = null;
                DiscountCodeList discountCodes = new DiscountCodeList();
                foreach (DiscountCode code in item.DiscountCodes)
                {
                    foreach (DiscountCode modcode in modCodes)
                    {
                        if (code.Name == modcode.Name)
                        {
                            discountCodes.Add(code);
                            break;
                        }
                    }
                    // While none of this item's codes has matched the modifier's codes by name,
                    // the first code named DEFAULT_PROFILE_CODE is kept as a fallback.
                    if (discountCodes.Count == 0)
                    {
                        if (bestCodeMatch == null)
                        {
                            if (code.Name == "DEFAULT_PROFILE_CODE")
                            {
                                bestCodeMatch = code;
                            }
                        }
                    }
                }
                // The fallback is used only when no name matched at all. An item with neither a
                // match nor a fallback contributes nothing and does not set chosenType.
                if (discountCodes.Count == 0)
                {
                    if (bestCodeMatch != null)
                    {
                        discountCodes.Add(bestCodeMatch);
                    }
                }
                foreach (DiscountCode modcode in discountCodes)
                {
                    chosenType = types;
                    if (item.DetermineDiscountType() == CustomerPriceItem.Types.Amount)
                    {
                        // Each matched amount code is added once per line. If the item already has
                        // an entry, its recorded amount grows by the code's Percent.
                        if (!addersAlreadyUsedByLine.Contains(modcode))
                        {
                            adder += modcode.Percent;
                            addersAlreadyUsedByLine.Add(modcode);
                            if (!itemsUsed.ContainsKey(item))
                            {
                                itemsUsed.Add(item, modcode.Percent);
                            }
                            else
                            {
                                itemsUsed[item] += modcode.Percent;
                            }
                        }
                    }
                    else if (item.DetermineDiscountType() == CustomerPriceItem.Types.Percentage || 
                            item.DetermineDiscountType() == CustomerPriceItem.Types.Tiered && item.TieredDiscountType == CustomerPriceItem.TieredDiscountTypes.UpgradeItem)
                    {
                        // Factors multiply together. For example, two percentage items with codes
                        // of 0.9 and 0.95 give a multiplier of 0.855 and the entries {first: 0.9,
                        // second: 0.95}.
                        if (multiplier == double.MaxValue)
                        {
                            multiplier = modcode.Percent;
                        }
                        else
                        {
                            multiplier = multiplier * modcode.Percent;
                        }
                        if (!allotherItems.ContainsKey(item))
                        {
                            allotherItems.Add(item, modcode.Percent);
                        }
                        else
                        {
                            allotherItems[item] *= modcode.Percent;
                        }
                    }
                    else if (item.DetermineDiscountType() == CustomerPriceItem.Types.Tiered && item.TieredDiscountType == CustomerPriceItem.TieredDiscountTypes.Multiplier)
                    {
                        // Here the factor is the item's TieredDiscountValue, not the code's
                        // Percent, and it is applied once for every matched code.
                        if (multiplier == double.MaxValue)
                        {
                            multiplier = item.TieredDiscountValue;
                        }
                        else
                        {
                            multiplier = multiplier * item.TieredDiscountValue;
                        }

                        if (!allotherItems.ContainsKey(item))
                        {
                            allotherItems.Add(item, item.TieredDiscountValue);
                        }
                        else
                        {
                            allotherItems[item] *= item.TieredDiscountValue;
                        }
                    }
                }
                // With tiered promotions included, a tiered item always sets chosenType. A
                // Multiplier tier with no discount codes replaces the multiplier and any
                // percentage entries collected so far, so only that item's factor remains.
                if (includeTieredPromotions && (item.Type & CustomerPriceItem.Types.Tiered) == CustomerPriceItem.Types.Tiered)
                {
                    chosenType = types;
                    switch (item.TieredDiscountType)
                    {
                        case CustomerPriceItem.TieredDiscountTypes.Multiplier:
                            if (item.DiscountCodes.Count == 0)
                            {
                                multiplier = item.TieredDiscountValue;
                                allotherItems.Clear();
                                allotherItems.Add(item, item.TieredDiscountValue);
                            }
                            break;
                        case CustomerPriceItem.TieredDiscountTypes.UpgradeItem:
                            break;
                    }
                }
            }
            // When no factor was found the multiplier becomes the identity, so
            // GetPriceModValueForPriceItemType leaves the value unscaled.
            if (multiplier == double.MaxValue)
            {
                multiplier = 1;
            }

            // The returned dictionary lists the amount items first, then the multiplicative ones.
            // AssignAmountsSaved reads each value by the item's discount type.
            foreach (KeyValuePair<CustomerPriceItem, double> pair in allotherItems)
            {
                itemsUsed.Add(pair.Key, pair.Value);
            }
            return itemsUsed;
        }



        /// <summary>
        /// Returns the percentage that the entered discount codes give for one modifier, combined
        /// as PercentageType says; it returns 0 when nothing matches. Codes with a modifier list
        /// are skipped when PricingModifier is null. Codes with no list always qualify.
        /// </summary>
        private static double GetDiscountCodePercentage(DiscountCodeList DiscountCodes, DiscountCodeList DiscountCodesPreferences, string PricingModifier, DiscountCodePercentageType PercentageType, int LIMBrandID)
        {
            double percent = 0;
            bool MaxValueFound = false;
            double tempPercent = 0;

            for (int i = 0; i < DiscountCodes.Count; i++) // Loop through Discount Codes in order entered
            {
                bool IsAssociatedWithMod = false;
                DiscountCode dc1 = DiscountCodes[i];

                if (dc1.GetPricingModifiersCount() > 0)
                {
                    if (PricingModifier != null)
                    {
                        // Look through Pricing Modifiers associated with discount code
                        foreach (string name in dc1.GetPricingModifiers())
                        {
                            if (name.Equals(PricingModifier))
                            {
                                IsAssociatedWithMod = true;
                                break;
                            }
                        }
                    }
                    else
                    {
                        continue; // No PricingModifier for comparison
                    }
                }
                else
                {
                    IsAssociatedWithMod = true;
                }

                if (IsAssociatedWithMod)
                {
                    IsAssociatedWithMod = false;
                    // The percent is not read from the entered code. It comes from the first
                    // preference with the same name whose BrandID is LIMBrandID or -1.
                    string code1 = dc1.Name;

                    // Loop through preferences to make sure PricingModifier is mathced up with the right preferences (sales branch vs. line item brand)
                    for (int j = 0; j < DiscountCodesPreferences.Count; j++)
                    {
                        DiscountCode dc2 = DiscountCodesPreferences[j];
                        if (dc2.Name.Equals(code1))
                        {
                            if (dc2.BrandID.Equals(LIMBrandID) || dc2.BrandID.Equals(-1)) // -1 means we are in a two step quote and we don't know the brand to look for, so just choose the one it finds
                            {
                                IsAssociatedWithMod = true;
                                tempPercent = dc2.Percent;
                                break;
                            }
                        }
                    }

                    if (IsAssociatedWithMod)
                    {
                        // For example, matches of 5, 8 and 3 give 16 with UseSum, 8 with
                        // UseHighestValue and 3 with UseLowestValue. Any other type keeps the
                        // first match, 5.
                        if (PercentageType == DiscountCodePercentageType.UseSum)
                        {
                            percent += tempPercent;
                        }
                        else if (MaxValueFound == false)
                        {
                            percent = tempPercent;
                            MaxValueFound = true;
                        }
                        else
                        {
                            if (PercentageType == DiscountCodePercentageType.UseHighestValue)
                            {
                                if (tempPercent > percent)
                                    percent = tempPercent;
                            }
                            else if (PercentageType == DiscountCodePercentageType.UseLowestValue)
                            {
                                if (tempPercent < percent)
                                    percent = tempPercent;
                            }
                        }
                    }
                }
            }
            return percent;
        }


        /// <summary>
        /// Multiplies quantity by unit price. When RoundPricesBeforeStoring is set, the unit price
        /// is first rounded to 2 decimals with halves going away from zero. For example, 3 * 2.125
        /// becomes 3 * 2.13 = 6.39.
        /// </summary>
        public static double ComputeExtendedPrice(float qty, double price)
        {
            double extendedPrice = 0;
            if (Quotation.clsQuotation.RoundPricesBeforeStoring)
            {
                extendedPrice = (double)(qty * Math.Round(price, 2, MidpointRounding.AwayFromZero));
            }
            else
            {
                extendedPrice = (double)(qty * price);
            }
            return extendedPrice;
        }

        /// <summary>
        /// markupPct is a fraction: 0.25 on a price of 80 gives 100.
        /// </summary>
        public static double ComputeMarkupPrice(double markupPct, double price)
        {
            double p = (double)((1.0F + markupPct) * price);
            return p;
        }

        /// <summary>
        /// The discount counterpart of ComputeMarkupPrice: 0.1 on a price of 200 gives 180.
        /// </summary>
        public static double ComputeMarkupPriceDiscount(double markupPct, double price)
        {
            double amt = (double)(markupPct * price);
            double p = (double)price - amt;
            return p;

        }

        /// <summary>
        /// Sums ValueD over the list and returns 0 for null or empty input. Every element must be a
        /// clsNameValueVisible, because the foreach casts each one.
        /// </summary>
        public static double TotalValue(System.Collections.ArrayList NameValVisList)
        {

            if (NameValVisList == null)
                return 0;

            double tot = 0;

            foreach (NameValue.clsNameValueVisible nv in NameValVisList)
            {
                tot += nv.ValueD;
            }

            return tot;
        }

        /// <summary>
        /// Same sum as the ArrayList overload, for the typed list.
        /// </summary>
        public static double TotalValue(ZALDETIA.CommonLibrary.NameValue.clsNameValueVisibleList NameValVisList)
        {
            if (NameValVisList == null)
                return 0;

            double tot = 0;

            foreach (NameValue.clsNameValueVisible nv in NameValVisList)
            {
                tot += nv.ValueD;
            }

            return tot;
        }

        /// <summary>
        /// Adds every custom modifier's value to the line's ListPrice in place, so calling it twice
        /// adds them twice. The rounding applies only to the logged text; the stored price is not
        /// rounded.
        /// </summary>
        private static void UpdateListPrice(Quotation.clsLineItem oLI, NameValue.clsNameValueVisibleList customPriceModifiers)
        {
            System.Diagnostics.Debug.WriteLine("Updating list price");
            System.Diagnostics.Debug.WriteLine("Starting List Price: " + oLI.ListPrice);
            for (int x = 0; x < customPriceModifiers.Count; x++)
            {
                ZALDETIA.CommonLibrary.NameValue.clsNameValueVisible customPriceMod = customPriceModifiers[x];
                oLI.ListPrice += customPriceMod.ValueD;
                System.Diagnostics.Debug.WriteLine("   Price Mod Added: " + customPriceMod.ValueD);
            }
            System.Diagnostics.Debug.WriteLine("Ending List Price: " + Math.Round(oLI.ListPrice, clsISO4217.CurrencyDecimalNoFraction));
        }


        /// <summary>
        /// Sums the modifiers that GetBasePriceMods keeps, meaning those without "(Custom)" in
        /// their name.
        /// </summary>
        public static double GetBaseListPrice(System.Collections.ArrayList priceModifiers)
        {
            double basePrice = 0;
            System.Collections.ArrayList listOfBasePriceMods = GetBasePriceMods(priceModifiers);
            for (int x = 0; x < listOfBasePriceMods.Count; x++)
            {
                clsNameValueVisible basePriceMod = (clsNameValueVisible)(listOfBasePriceMods[x]);
                basePrice += basePriceMod.ValueD;
            }
            return basePrice;
        }
        /// <summary>
        /// Builds one tag per line that has at least one custom modifier, pairing the LineItemID
        /// with those modifiers. Lines without custom modifiers are left out.
        /// </summary>
        public static System.Collections.ArrayList SaveCustomPriceMods(Quotation.clsLineItemMaster lineItemMaster)
        {
            System.Collections.ArrayList customLineItemMods = new System.Collections.ArrayList();
            for (int x = 0; x < lineItemMaster.LineItems.Count; x++)
            {
                Quotation.clsLineItem oLI = (Quotation.clsLineItem)lineItemMaster.LineItems[x];
                clsNameValueVisibleList customPriceMods = GetCustomPriceMods(oLI.PricingModifiers);
                if (customPriceMods.Count > 0)
                {
                    CustomPriceModifierTag customModTag = new CustomPriceModifierTag();
                    customModTag.LineItemID = oLI.LineItemID;
                    customModTag.CustomPriceModifiers = customPriceMods;
                    customLineItemMods.Add(customModTag);
                }
            }
            return customLineItemMods;
        }

        /// <summary>
        /// Takes an arraylist of name value visibles and returns a list of the
        /// ones that identifiers that have a custom in their names
        /// </summary>
        /// <param name="pricingMods"></param>
        /// <returns>An arraylist of type clsNameValue</returns>
        public static System.Collections.ArrayList GetCustomPriceMods(System.Collections.ArrayList pricingMods)
        {
            System.Collections.ArrayList customMods;
            customMods = new System.Collections.ArrayList();

            for (int x = 0; x < pricingMods.Count; x++)
            {
                clsNameValueVisible discount = (clsNameValueVisible)pricingMods[x];
                // Either the "(Custom)" marker in the name or the Custom flag makes a modifier
                // custom.
                if (discount.Name.IndexOf("(Custom)") != -1 || discount.Custom)
                {
                    customMods.Add(discount);
                }
            }
            return customMods;
        }

        /// <summary>
        /// Typed-list form of the same custom test.
        /// </summary>
        public static NameValue.clsNameValueVisibleList GetCustomPriceMods(NameValue.clsNameValueVisibleList pricingMods)
        {
            NameValue.clsNameValueVisibleList customMods = new NameValue.clsNameValueVisibleList();

            for (int x = 0; x < pricingMods.Count; x++)
            {
                NameValue.clsNameValueVisible discount = pricingMods[x];
                if (discount.Name.IndexOf("(Custom)") != -1 || discount.Custom)
                {
                    customMods.Add(discount);
                }
            }
            return customMods;
        }


        /// <summary>
        /// Applies the same custom test to a line's customer modifiers.
        /// </summary>
        public static NameValue.clsNameValueVisibleList GetCustomPriceModsCustomer(NameValue.clsNameValueVisibleList pricingModsCustomer)
        {
            NameValue.clsNameValueVisibleList customMods = new NameValue.clsNameValueVisibleList();

            for (int x = 0; x < pricingModsCustomer.Count; x++)
            {
                NameValue.clsNameValueVisible discount = pricingModsCustomer[x];
                if (discount.Name.IndexOf("(Custom)") != -1 || discount.Custom)
                {
                    customMods.Add(discount);
                }
            }
            return customMods;
        }

        /// <summary>
        /// Takes an arraylist of name value visibles and returns a list of the
        /// ones that identifiers that have a custom in their names
        /// </summary>
        /// <param name="discounts"></param>
        /// <returns>An arraylist of type clsNameValue</returns>
        public static System.Collections.ArrayList GetCustomDiscounts(System.Collections.ArrayList discounts)
        {
            System.Collections.ArrayList discountList = new System.Collections.ArrayList();

            for (int x = 0; x < discounts.Count; x++)
            {
                clsNameValueVisible discount = (clsNameValueVisible)discounts[x];
                if (discount.Name.IndexOf("(Custom)") != -1 || discount.Custom)
                {
                    discountList.Add(discount);
                }
            }
            return discountList;
        }

        /// <summary>
        /// Typed-list form of GetCustomDiscounts, with the same test.
        /// </summary>
        public static ZALDETIA.CommonLibrary.NameValue.clsNameValueVisibleList GetCustomDiscounts(ZALDETIA.CommonLibrary.NameValue.clsNameValueVisibleList discounts)
        {
            ZALDETIA.CommonLibrary.NameValue.clsNameValueVisibleList discountList = new NameValue.clsNameValueVisibleList();

            for (int x = 0; x < discounts.Count; x++)
            {
                NameValue.clsNameValueVisible discount = discounts[x];
                if (discount.Name.IndexOf("(Custom)") != -1 || discount.Custom)
                {
                    discountList.Add(discount);
                }
            }
            return discountList;
        }

        /// <summary>
        /// Keeps the modifiers whose name lacks "(Custom)". The Custom flag is not checked, so a
        /// flagged modifier without the marker counts as both base and custom.
        /// </summary>
        public static System.Collections.ArrayList GetBasePriceMods(System.Collections.ArrayList pricingMods)
        {
            System.Collections.ArrayList basePriceMods;
            basePriceMods = new System.Collections.ArrayList();

            for (int x = 0; x < pricingMods.Count; x++)
            {
                clsNameValueVisible discount = (clsNameValueVisible)pricingMods[x];
                if (discount.Name.IndexOf("(Custom)") == -1)
                {
                    basePriceMods.Add(discount);
                }
            }
            return basePriceMods;
        }

        /// <summary>
        /// Sums ValueD over the line's discounts and returns 0 when there are none.
        /// </summary>
        public static double DiscountTotal(Quotation.clsLineItem oLI)
        {
            double totalDiscounts = 0;
            foreach (NameValue.clsNameValueVisible item in oLI.Discounts)
            {
                totalDiscounts += item.ValueD;
            }
            return totalDiscounts;
        }

        /// <summary>
        /// Defaults to not copying the dealer price to manual lines and to using the two-step price
        /// as the two-step base.
        /// </summary>
        private static double GetCustomerBasePrice(Quotation.IPriceFields oLI, bool twoStepUser, bool twoStepManager, Quotation.MarkupTypes markupType, Quotation.QuoteTypes quoteType, bool UseCustomerListPrice)
        {
            return GetCustomerBasePrice(oLI, twoStepUser, twoStepManager, markupType, quoteType, UseCustomerListPrice, false, TwoStepCompanyMarkupPriceTypes.TwoStepPrice);
        }
        /// <summary>
        /// Chooses the price that customer markup or discount is measured from. A manual line with
        /// the copy flag set, and not using the customer list price, takes the dealer price before
        /// any other rule. A customer list price that is requested or independent wins next.
        /// Outside two-step work a markup uses the dealer price and anything else uses the list
        /// price. In two-step work twoStepBasePriceType decides, and any value other than
        /// DealerPrice or ListPrice gives the two-step price.
        /// </summary>
        private static double GetCustomerBasePrice(Quotation.IPriceFields oLI, bool twoStepUser, bool twoStepManager, Quotation.MarkupTypes markupType, Quotation.QuoteTypes quoteType, bool UseCustomerListPrice, bool CopyDealerPriceToCustomerPriceForManualLines, TwoStepCompanyMarkupPriceTypes twoStepBasePriceType)
        {
            if (oLI.ConfiguratorType == ConfiguratorTypes.ManualLineType)
            {
                if (CopyDealerPriceToCustomerPriceForManualLines)
                {
                    if (!UseCustomerListPrice)
                    {
                        return oLI.DealerPrice;
                    }
                }
            }


            if (!UseCustomerListPrice && !oLI.IndependentCustomerPrice)
            {
                if (markupType == ZALDETIA.CommonLibrary.Quotation.MarkupTypes.Markup && twoStepUser == false && twoStepManager == false && quoteType != Quotation.QuoteTypes.TwoStep)
                {
                    return oLI.DealerPrice;
                }
                else if (markupType != ZALDETIA.CommonLibrary.Quotation.MarkupTypes.Markup && twoStepUser == false && twoStepManager == false && quoteType != Quotation.QuoteTypes.TwoStep)
                {
                    return oLI.ListPrice;
                }
                else
                {
                    if (twoStepBasePriceType == TwoStepCompanyMarkupPriceTypes.DealerPrice)
                    {
                        return oLI.DealerPrice;
                    }
                    else if (twoStepBasePriceType == TwoStepCompanyMarkupPriceTypes.ListPrice)
                    {
                        return oLI.ListPrice;
                    }
                    else
                    {
                        return oLI.TwoStepPrice;
                    }
                }
            }
            else
            {
                return oLI.CustomerListPrice;
            }
        }

        /// <summary>
        /// Same as the full overload, with the manual-line copy flag off.
        /// </summary>
        public static double GetExtendedCustomerMarkup(Quotation.IPriceFields oLI, ref bool IsMarkup, bool twoStepUser, bool twoStepManager, Quotation.MarkupTypes markupType, Quotation.QuoteTypes quoteType, bool UseCustomerListPrice, TwoStepCompanyMarkupPriceTypes twoStepBasePriceType)
        {
            // Passes false for the manual-line copy flag.
            return GetExtendedCustomerMarkup(oLI, ref IsMarkup, twoStepUser, twoStepManager, markupType, quoteType, UseCustomerListPrice, false, twoStepBasePriceType);
        }
        /// <summary>
        /// Returns the markup or discount over the whole quantity and reports through IsMarkup
        /// which one it is. For example, a base of 80, a quantity of 3 and an extended customer
        /// price of 300 give a markup of 60.
        /// </summary>
        public static double GetExtendedCustomerMarkup(Quotation.IPriceFields oLI, ref bool IsMarkup, bool twoStepUser, bool twoStepManager, Quotation.MarkupTypes markupType, Quotation.QuoteTypes quoteType, bool UseCustomerListPrice, bool CopyDealerPriceToCustomerPriceForManualLines, TwoStepCompanyMarkupPriceTypes twoStepBasePriceType)
        {

            double extendedCustomerMarkup = 0;
            double basePrice = GetCustomerBasePrice(oLI, twoStepUser, twoStepManager, markupType, quoteType, UseCustomerListPrice, CopyDealerPriceToCustomerPriceForManualLines, twoStepBasePriceType);

            // A line is a markup when its type is Markup, or in any two-step context unless it is
            // of type Discount and discounts are allowed for two-step quotes.
            IsMarkup = markupType == Quotation.MarkupTypes.Markup ||
                ((quoteType == Quotation.QuoteTypes.TwoStep || twoStepUser || twoStepManager) && (markupType != Quotation.MarkupTypes.Discount || !Pricing.AllowDiscountTypeForTwoStepQuotes));

            if (IsMarkup)
                extendedCustomerMarkup = oLI.CustomerExtendedPrice - basePrice * oLI.Quantity;
            else
                extendedCustomerMarkup = (basePrice * oLI.Quantity) - oLI.CustomerExtendedPrice;

            return extendedCustomerMarkup;

        }
        public static double GetCustomerMarkup(Quotation.IPriceFields oLI, double dCustomerPrice, ref bool IsMarkup, bool twoStepUser, bool twoStepManager, Quotation.MarkupTypes markupType, Quotation.QuoteTypes quoteType, bool UseCustomerListPrice, TwoStepCompanyMarkupPriceTypes twoStepBasePriceType)
        {
            // Passes false for the manual-line copy flag.
            return GetCustomerMarkup(oLI, dCustomerPrice, ref IsMarkup, twoStepUser, twoStepManager, markupType, quoteType, UseCustomerListPrice, false, twoStepBasePriceType);
        }
        /// <summary>
        /// Per-unit form of GetExtendedCustomerMarkup: the difference between dCustomerPrice and
        /// the base price, signed so that a markup or discount comes out positive. For example, a
        /// base of 100 and a customer price of 90 give a discount of 10.
        /// </summary>
        public static double GetCustomerMarkup(Quotation.IPriceFields oLI, double dCustomerPrice, ref bool IsMarkup, bool twoStepUser, bool twoStepManager, Quotation.MarkupTypes markupType, Quotation.QuoteTypes quoteType, bool UseCustomerListPrice, bool CopyDealerPriceToCustomerPriceForManualLines, TwoStepCompanyMarkupPriceTypes twoStepBasePriceType)
        {
            double customerMarkup = 0;
            double basePrice = GetCustomerBasePrice(oLI, twoStepUser, twoStepManager, markupType, quoteType, UseCustomerListPrice, CopyDealerPriceToCustomerPriceForManualLines, twoStepBasePriceType);

            // Same markup-or-discount rule as GetExtendedCustomerMarkup.
            IsMarkup = markupType == Quotation.MarkupTypes.Markup ||
                ((quoteType == Quotation.QuoteTypes.TwoStep || twoStepUser || twoStepManager) && (markupType != Quotation.MarkupTypes.Discount || !Pricing.AllowDiscountTypeForTwoStepQuotes));

            if (IsMarkup)
                customerMarkup = dCustomerPrice - basePrice;
            else
                customerMarkup = (basePrice) - dCustomerPrice;

            return customerMarkup;

        }

        public static double ComputeCustomerPrice(Quotation.IPriceFields oLI, double dMarkupAmt, double dMarkupPct, bool twoStepUser, bool twoStepManager, Quotation.MarkupTypes markupType, Quotation.QuoteTypes quoteType, bool UseCustomerListPrice, TwoStepCompanyMarkupPriceTypes twoStepBasePriceType)
        {
            // Passes false for the manual-line copy flag.
            return ComputeCustomerPrice(oLI, dMarkupAmt, dMarkupPct, twoStepUser, twoStepManager, markupType, quoteType, UseCustomerListPrice, false, twoStepBasePriceType);
        }
        /// <summary>
        /// Builds the customer price from the base price, which is the inverse of
        /// GetCustomerMarkup. For example, a base of 100 with pct 0.2 and amt 5 gives 125 as a
        /// markup, a markup of 25 over base. As a discount it gives 75.
        /// </summary>
        public static double ComputeCustomerPrice(Quotation.IPriceFields oLI, double dMarkupAmt, double dMarkupPct, bool twoStepUser, bool twoStepManager, Quotation.MarkupTypes markupType, Quotation.QuoteTypes quoteType, bool UseCustomerListPrice, bool CopyDealerPriceToCustomerPriceForManualLines, TwoStepCompanyMarkupPriceTypes twoStepBasePriceType)
        {

            double customerPrice = 0;
            double basePrice = GetCustomerBasePrice(oLI, twoStepUser, twoStepManager, markupType, quoteType, UseCustomerListPrice, CopyDealerPriceToCustomerPriceForManualLines, twoStepBasePriceType);

            bool IsMarkup = markupType == Quotation.MarkupTypes.Markup ||
                ((quoteType == Quotation.QuoteTypes.TwoStep || twoStepUser || twoStepManager) && (markupType != Quotation.MarkupTypes.Discount || !Pricing.AllowDiscountTypeForTwoStepQuotes));

            // Non-discountable lines in discount mode, and contractor manual lines, keep the base
            // price with no markup or discount applied.
            if ((!IsMarkup && !oLI.Discountable) || oLI.ConfiguratorType == ConfiguratorTypes.ManualLineForContractor)
            {
                return basePrice;
            }
            else if (IsMarkup)
            {
                customerPrice = ComputeMarkupPrice(dMarkupPct, basePrice);
                // ValueAdd lines take the percentage but not the fixed amount.
                if (oLI.ConfiguratorType != ConfiguratorTypes.ValueAdd)
                {
                    customerPrice += (double)dMarkupAmt;
                }
            }
            else
            {
                // The percentage is taken off first, then the fixed amount, except on ValueAdd
                // lines.
                customerPrice = ComputeMarkupPriceDiscount(dMarkupPct, basePrice);
                if (oLI.ConfiguratorType != ConfiguratorTypes.ValueAdd)
                {
                    customerPrice -= (double)dMarkupAmt;
                }
            }

            return customerPrice;
        }
    }
}
