using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia.WebCommon;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;

namespace ZALDETIA.CommonLibrary
{
    public abstract partial class Pricing
    {
        private static bool HasOverride(clsNameValueVisibleList alList)
        {
            bool ret = false;
            foreach (clsNameValueVisible oNV in alList)
            {
                if (oNV.Override)
                {
                    ret = true;
                    break;
                }
            }
            return ret;
        }

        #region ConfiguratorSyncPricing

        #region Static Methods

        public static void ConfiguratorSyncPricing(clsLineItem oNewLI, clsLineItem oOldLI, 
            bool KeepOverriddenDealer, bool KeepOverriddenCustomer, 
            bool RecalculateDiscounts, 
            bool copyLM, bool PKSetsSpecialOrderPrice,
            bool respectLockSetting,
            clsQuotation oQuote)
        {
            // This records the price the configurator produced before any overrides from the old
            // line are carried over. Every later step can change CustomerPrice.
            oNewLI.OriginalCustomerPrice = oNewLI.CustomerPrice;

            //********************************************
            // Keep DealerMarkup...
            // ******************************************
            if (KeepOverriddenDealer)
            {
                // The overridden dealer price is copied whether or not a quote is given. Only the
                // markup unwinding below needs the quote.
                oNewLI.OverriddenDealerPrice = oOldLI.OverriddenDealerPrice;

                if (oQuote != null)
                {
                    if (oOldLI.DealerMarkupAmt != 0 || oOldLI.DealerMarkupPct != 0)
                    {
                        //Need to 'unwind' the dealermarkup that got applied in the copy process...
                        oNewLI.DealerMarkupAmt = oOldLI.DealerMarkupAmt;
                        oNewLI.DealerMarkupPct = oOldLI.DealerMarkupPct;
                        oNewLI.ApplyDiscToOverriddenDealerPrice = oOldLI.ApplyDiscToOverriddenDealerPrice;
                        if (oQuote.MarkupType == MarkupTypes.Markup)
                        {

                            // Reverses the non-cataloged markup on the old line, whose price was
                            // built as base * (1 + pct) + amt. Example: 120 with amt 10 and pct
                            // 0.10 gives (120 - 10) / 1.1 = 100. The markup fields are cleared
                            // just below, so running this twice would divide again.
                            oOldLI.DealerPrice = (oOldLI.DealerPrice - oOldLI.DealerMarkupAmt) / (1 + oOldLI.DealerMarkupPct);
                        }
                        else
                        {
                            // Reverses the discount-direction markup, whose price was built as
                            // base * (1 - pct) - amt. Example: 85 with amt 5 and pct 0.10 gives
                            // (85 + 5) / 0.9 = 100. A pct of exactly 1 would divide by zero.
                            oOldLI.DealerPrice = (oOldLI.DealerPrice + oOldLI.DealerMarkupAmt) / (1 - oOldLI.DealerMarkupPct);
                        }
                        // The markup is zeroed once the old dealer price has been unwound. The
                        // markup block near the end of the method copies the new line's markup
                        // back onto the old line and reapplies it.
                        oOldLI.DealerMarkupAmt = 0;
                        oOldLI.DealerMarkupPct = 0;


                        //we have to recompute the discounts, because othewise, the dealer markup amount might overwrite past discount values. this happens if a quote is a 'special order', and has a dealer markup on it,
                        //then you bring in configured product with a discount price. Then, the discounts are not updated to the correct values...

                        if (!oOldLI.ManufacturerPricingLocked)
                        {
                            // The discount total is rebuilt from the old line's discounts. This
                            // stops a dealer markup from overwriting earlier discount values when
                            // a special-order line brings in discounted configured product.
                            double discTotal = TotalValue(oOldLI.Discounts);
                            clsNameValueVisible discountOverride = FindOverriddenDiscount(oOldLI.Discounts);
                            if (discountOverride != null)
                            {
                                discTotal -= discountOverride.ValueD;// this is now the new value in any case
                                //apply dealerPrice overr stuff...
                                // need the dealerDiscountOverride as total discount...doing it here because the dealer markup happens above...
                                double oldDealerDiscount = Math.Round(oOldLI.ListPrice - oOldLI.DealerPrice, 2, MidpointRounding.AwayFromZero);
                                discTotal = Math.Round(discTotal, 2, MidpointRounding.AwayFromZero);
                                // The overridden discount is dropped when the list-minus-dealer
                                // gap already equals the other discounts, or when the dealer price
                                // itself is overridden. Otherwise the gap is pushed back into a
                                // dealer discount override.
                                if ((oldDealerDiscount == discTotal) || oOldLI.OverrideDealerPrice)
                                {
                                    //remove the existing discounts...
                                    //old LI might have been user overridden, but not 'keep' OVERRIDDDEN_DSICOUNT'
                                    oOldLI.Discounts.Remove(discountOverride);
                                    oOldLI.OverrideDealerDiscount = false;
                                }
                                else
                                {
                                    OverrideDealerDiscounts(oOldLI, oOldLI.ListPrice - oOldLI.DealerPrice, false, PriceModOverrideType.Unknown, true);
                                }
                            }
                        }
                    }
                }
            }

            // ******************************************************************
            // keep customer price...
            // ******************************************************************
            if (KeepOverriddenCustomer)
            {
                if (oOldLI.OverrideCustomerPrice)
                {
                    oNewLI.OverrideCustomerPrice = oOldLI.OverrideCustomerPrice;
                    oNewLI.CustomerPrice = oOldLI.CustomerPrice;
                }
            }

            clsNameValueVisibleList oldOverRideList;
            clsNameValueVisibleList oldCustomOverRideDiscounts;
            clsNameValueVisibleList oldCustomOverRideCustomerPriceMods;
            clsNameValueVisibleList newPriceMods = null;

            // ******************************************************************
            // keep dealer price, customer and discounts...
            // ******************************************************************
            if (KeepOverriddenDealer)
            {
                // These lists hold the old line's custom overrides. newPriceMods takes a copy of
                // the new modifiers now, before SyncOverRidePriceMods replaces them, so
                // UpdateDiscounts sees the product's own set.
                oldOverRideList = GetCustomPriceMods(oOldLI.PricingModifiers);
                oldCustomOverRideDiscounts = GetCustomDiscounts(oOldLI.Discounts);
                oldCustomOverRideCustomerPriceMods = GetCustomPriceModsCustomer(oOldLI.PricingModifiersCustomer);
                newPriceMods = new clsNameValueVisibleList(oNewLI.PricingModifiers, true);
            }
            else
            {
                // When dealer overrides are not kept, the lists are empty rather than null, so the
                // Count checks below stay valid and skip every override branch.
                oldOverRideList = new clsNameValueVisibleList();
                oldCustomOverRideDiscounts = new clsNameValueVisibleList();
                oldCustomOverRideCustomerPriceMods = new clsNameValueVisibleList();
            }
            if (KeepOverriddenDealer && !oOldLI.ManufacturerPricingLocked)
            {

                // Price modifiers must be synced before discounts, because SyncOverRideDiscounts
                // checks grouper membership against both the old and new modifier lists.
                oNewLI.PricingModifiers = SyncOverRidePriceMods(oNewLI, oOldLI.PricingModifiers, oNewLI.PricingModifiers, oldOverRideList);
                //old override discounts were on old product, but not applicable to new
                oNewLI.Discounts = SyncOverRideDiscounts(oNewLI, oOldLI.Discounts, oNewLI.Discounts, oldCustomOverRideDiscounts, oOldLI.PricingModifiers, oNewLI.PricingModifiers);
                //these would be all the mods not pk'd for the new product.
                oNewLI.PricingModifiersCustomer = SyncOverRidePriceModsCustomer(oNewLI, oOldLI.PricingModifiersCustomer, oNewLI.PricingModifiersCustomer);
                if (RecalculateDiscounts)
                {
                    // The list price is adjusted before the old override modifiers are appended,
                    // so each difference counts once.
                    UpdateListPrice(oNewLI, oldOverRideList);
                    oNewLI.PricingModifiers.AddRange(oldOverRideList);
                    UpdateDiscounts(oNewLI, newPriceMods);
                }
            }


            // A custom discount is kept when it has no grouper or is not custom, when its grouper
            // is among the old overridden modifiers, when its grouper is on the new product, or
            // when the grouper belongs to neither product. This drops only grouped discounts whose
            // modifier the new product lost.
            if (oldCustomOverRideDiscounts.Count > 0)
            {
                clsNameValueVisibleList newCustomOverRideDiscounts = new clsNameValueVisibleList();
                bool add = false;
                foreach (clsNameValueVisible oNV in oldCustomOverRideDiscounts)
                {
                    if (!oNV.Custom || string.IsNullOrEmpty(oNV.Grouper))
                    {
                        add = true;
                    }
                    else
                    {
                        if (IsGrouperInList(oNV, oldOverRideList))
                        {
                            add = true;
                        }
                        else if (IsGrouperInList(oNV, oNewLI.PricingModifiers) || (!IsGrouperInList(oNV, oOldLI.PricingModifiers) && !IsGrouperInList(oNV, oNewLI.PricingModifiers)))
                        {
                            add = true;
                        }
                    }
                    if (add)
                    {
                        newCustomOverRideDiscounts.Add(oNV);
                        // The flag is reset for each element because it is declared outside the
                        // loop.
                        add = false;
                    }
                }
                //these guys were left out, because they were overidden but didn't apply to this new product.
                oldCustomOverRideDiscounts.Clear();
                oldCustomOverRideDiscounts = newCustomOverRideDiscounts;
            }


            bool PKSetsListPrice = oNewLI.OverrideDealerPrice;
            // Number 0 marks a sub-line item of a contractor product. An override on any child
            // counts as the list price being set, because quote pricing factors are not applied to
            // them.
            if (oNewLI.Number == 0)//if its a sub-line item of a contractor product, need to check if any of the line items have overridden prices to all of them -- since we don't mess with the quote pricing factors on them.
            {
                foreach (clsLineItem oSubli in oNewLI.LineItems)
                {
                    if (oSubli.OverrideDealerPrice)
                    {
                        PKSetsListPrice = true;
                        break;
                    }
                }
            }

            // *********************************************
            // Update Quote Level Parameters
            // *********************************************
            if (oNewLI.SpecialOrderUnit && !oNewLI.SpecialUnitPricingSet && !PKSetsListPrice && !PKSetsSpecialOrderPrice)
            {
                oNewLI.ListPrice = 0;
                oNewLI.DealerPrice = 0;
                oNewLI.ManufacturerPrice = 0;
                oNewLI.CustomerPrice = 0;
            }
            //New quote copy results in specialorder & Copy Customer Markups
            //  this causes special pricing to be ignore,
            //  and forces -all- of the price modifiers from the old quote to be copied into the new
            //  -- discounts from old product are not valid for the new product and cause tremendous pain                        
            else if ((oldOverRideList.Count > 0) || (oldCustomOverRideDiscounts.Count > 0) || (copyLM && KeepOverriddenDealer) || (oNewLI.SpecialOrderUnit && oNewLI.SpecialUnitPricingSet && !PKSetsSpecialOrderPrice && KeepOverriddenDealer))
            {
                //for unlocking lines that have the price form factors reset when locked - don't want to do event this if price form factors are locked
                if (!oOldLI.ManufacturerPricingLocked)
                {
                    // When RecalculateDiscounts is set, the list price and modifiers were already
                    // merged above. Doing it again would add each override difference twice.
                    if (!RecalculateDiscounts)
                    {
                        UpdateListPrice(oNewLI, oldOverRideList);
                        oNewLI.PricingModifiers.AddRange(oldOverRideList);
                    }

                    //Check if new line item is a special order and copied price not on price factor 3 (increased pricing) 
                    //or old price factor is still zero
                    if ((oNewLI.SpecialOrderUnit && oNewLI.SpecialUnitPricingSet && !PKSetsSpecialOrderPrice && oOldLI.ListPrice != oOldLI.OriginalListPrice) || (oOldLI.ListPrice == 0))
                    {
                        oNewLI.ListPrice = oOldLI.ListPrice;
                    }
                    oNewLI.ManufacturerPrice = oNewLI.ListPrice;

                    if (oOldLI.OverrideDealerDiscount)
                    {
                        clsNameValueVisible discOverride = FindOverriddenDiscount(oOldLI.Discounts);
                        if (discOverride != null)
                        {
                            oNewLI.OverrideDealerDiscount = oOldLI.OverrideDealerDiscount; //This is not clearing the override of dealer price
                            // The overridden discount is rescaled from the old list price to the
                            // new one before it is reused. The dealer price is then derived from
                            // the rescaled value.
                            UpdateDiscount(discOverride, oOldLI.ListPrice, oNewLI.ListPrice);
                            oNewLI.Discounts.Add(discOverride);
                            oNewLI.DealerPrice = oNewLI.ListPrice - discOverride.ValueD;
                            // The same discount object may also be in the custom list. It is
                            // removed there so the AddRange below does not add it a second time.
                            if (oldCustomOverRideDiscounts.Contains(discOverride))
                            {
                                //Discount was added to other existing custom overriden discounts but belongs to the next line item
                                oldCustomOverRideDiscounts.Remove(discOverride);
                            }
                        }
                    }//If not using dealer overriden price then need to recalculate instead of using the same one from the old line item
                    else if (!oOldLI.OverrideDealerPrice)
                    {
                        // The custom override discounts are not yet in oNewLI.Discounts at this
                        // point, so their total is added by hand.
                        double discTotal = TotalValue(oNewLI.Discounts);
                        discTotal += TotalValue(oldCustomOverRideDiscounts);
                        oNewLI.DealerPrice = oNewLI.ListPrice - discTotal;
                    }
                    else
                    {
                        oNewLI.DealerPrice = oOldLI.DealerPrice;
                        oNewLI.OverrideDealerPrice = true;
                    }

                    //Discounts change the price let's do this last
                    oNewLI.Discounts.AddRange(oldCustomOverRideDiscounts);
                    oNewLI.PricingModifiersCustomer.AddRange(oldCustomOverRideCustomerPriceMods);
                }
            }
            //If the new line isn't a LM copy or special order unit then only change those pricing things specified in overridden
            else if ((HasOverride(oNewLI.PricingModifiers) || HasOverride(oNewLI.PricingModifiersCustomer) || HasOverride(oNewLI.Discounts)) && KeepOverriddenDealer)
            {
                //for unlocking lines that have the price form factors reset when locked - don't want to do event this if price form factors are locked
                if (!oOldLI.ManufacturerPricingLocked)
                {
                    if (!oOldLI.OverrideDealerPrice)//overwritten so no change here
                    {
                        if (!oOldLI.OverrideDealerDiscount)
                        {
                            //All we know is the new price is not overwritten. This means we need to make sure it's discount is and any others
                            //but it doesn't matter what they are overwritten to be since we don't need to worry what the value would have been.
                            //Ratio is not going to change the price if the dealer price is not overwritten
                            double discTotal = TotalValue(oNewLI.Discounts);
                            oNewLI.DealerPrice = oNewLI.ListPrice - discTotal;
                        }
                        else //Dealer Discount is overridden
                        {
                            clsNameValueVisible discOverride = FindOverriddenDiscount(oOldLI.Discounts);
                            if (discOverride != null)
                            {
                                oNewLI.OverrideDealerDiscount = oOldLI.OverrideDealerDiscount;
                                //Insert the discount that the old line had.
                                //The applied discount as a whole will be respected
                                //When the markup or list price changes it needs to be updated to be the same amount applied to the lineitem.
                                //When the quantity changes the discount total gets scaled by the change in quantity
                                UpdateDiscount(discOverride, oOldLI.ListPrice, oNewLI.ListPrice);
                                oNewLI.Discounts.Add(discOverride);
                                oNewLI.DealerPrice = oNewLI.ListPrice - discOverride.ValueD;
                            }
                        }
                    }
                    else
                    {
                        oNewLI.DealerPrice = oOldLI.DealerPrice;
                        oNewLI.OverrideDealerPrice = oOldLI.OverrideDealerPrice;
                    }
                }
            }
            else if (oldOverRideList.Count == 0 && oldCustomOverRideDiscounts.Count == 0 && KeepOverriddenDealer && oOldLI.OverrideDealerPrice)
            {
                oNewLI.DealerPrice = oOldLI.DealerPrice;
                oNewLI.OverrideDealerPrice = oOldLI.OverrideDealerPrice;
            }

            if (KeepOverriddenDealer && oQuote != null)
            {
                // The markup is taken from the new line, which is set earlier in this method when
                // the old line had one. It is mirrored onto the old line, and both dealer prices
                // are then re-marked-up in the quote's direction. Example: non-cataloged, 100 with
                // pct 0.10 and amt 10 gives 100 * 1.1 + 10 = 120.
                if (oNewLI.DealerMarkupAmt != 0 || oNewLI.DealerMarkupPct != 0)
                {
                    //for unlocking lines that have the price form factors reset when locked - don't want to do event this if price form factors are locked
                    if (!oOldLI.ManufacturerPricingLocked)
                    {
                        oOldLI.DealerMarkupAmt = oNewLI.DealerMarkupAmt;
                        oOldLI.DealerMarkupPct = oNewLI.DealerMarkupPct;

                        //Check direction of markup - price calculation differs accordingly
                        if (oQuote.MarkupType == MarkupTypes.Markup)
                        {
                            oNewLI.DealerPrice = (oNewLI.DealerPrice * (1 + oNewLI.DealerMarkupPct) + oNewLI.DealerMarkupAmt);
                            oOldLI.DealerPrice = (oOldLI.DealerPrice * (1 + oOldLI.DealerMarkupPct) + oOldLI.DealerMarkupAmt);
                        }
                        else
                        {
                            oNewLI.DealerPrice = (oNewLI.DealerPrice * (1 - oNewLI.DealerMarkupPct) - oNewLI.DealerMarkupAmt);
                            oOldLI.DealerPrice = (oOldLI.DealerPrice * (1 - oOldLI.DealerMarkupPct) - oOldLI.DealerMarkupAmt);
                        }

                        //We need update the dealer discount and recalculate the special order price and list price
                        OverrideDealerDiscounts(oNewLI, (oNewLI.ListPrice - oNewLI.DealerPrice), false, PriceModOverrideType.DealerMarkup, true);//forceAmountChange = true so it will overright markup
                        OverrideDealerDiscounts(oOldLI, (oOldLI.ListPrice - oOldLI.DealerPrice), false, PriceModOverrideType.DealerMarkup, true);
                    }
                }//End If
            }//End If

            // Locked prices are restored last so that nothing above can override them.
            if (respectLockSetting)
            {
                if (oOldLI.CustomerPriceLocked)
                {
                    oNewLI.CustomerPrice = oOldLI.CustomerPrice;
                }

                if (oOldLI.DealerPriceLocked)
                {
                    oNewLI.DealerPrice = oOldLI.DealerPrice;
                }

                if (oOldLI.DealerQuotePriceLocked)
                {
                    oNewLI.DealerQuotePrice = oOldLI.DealerQuotePrice;
                }

                if (oOldLI.CustomerListPriceLocked)
                {
                    oNewLI.CustomerListPrice = oOldLI.CustomerListPrice;
                }
            }
        }

        /// <summary>
        /// Overridden values on the old line are copied onto discounts with the same name on the
        /// new line. Old overrides that the new line lacks are appended afterwards. Discounts never
        /// change the list price.
        /// </summary>
        private static clsNameValueVisibleList SyncOverRideDiscounts(clsLineItem oLI, clsNameValueVisibleList OldList, clsNameValueVisibleList NewList, clsNameValueVisibleList customList, clsNameValueVisibleList oldPriceMods, clsNameValueVisibleList newPriceMods)
        {
            clsNameValueVisibleList ret = new clsNameValueVisibleList();
            //for each member of the new list, check and see if it exists in the OLd List and if it was an overridden value on the old LIst
            // if so, copy the overridden value over to the new one...
            foreach (clsNameValueVisible oNVNew in NewList)
            {
                foreach (clsNameValueVisible oNVOld in OldList)
                {
                    //if old was overridden and they're the same named value...
                    if (oNVOld.Override && (oNVOld.Name == oNVNew.Name))
                    {
                        oNVNew.Value = oNVOld.Value;
                        oNVNew.OriginalValue = oNVOld.OriginalValue;
                        oNVNew.Override = true;
                        break;
                    }
                }
                ret.Add(oNVNew);
            }
            // after all matches are done, if there are any overrideds in the old, add them into the new....
            AddOverridesFromOldLI(oLI, ref ret, OldList, customList, oldPriceMods, newPriceMods, true);
            return ret;
        }

        /// <summary>
        /// Works like the discount sync, but each overridden value moves the list price by the
        /// difference. Example: old override 50 against new value 30 adds 20. Values must parse as
        /// doubles or this throws.
        /// </summary>
        private static clsNameValueVisibleList SyncOverRidePriceMods(clsLineItem oLI, clsNameValueVisibleList OldList, clsNameValueVisibleList NewList, clsNameValueVisibleList customList)
        {
            clsNameValueVisibleList ret = new clsNameValueVisibleList();
            //if the old list price and the passed in manufacturers price are the same, then we can assume they were the same and update them together. Only should happen when no overidden price mods.
            bool updateMfrPrice = oLI.ListPrice == oLI.ManufacturerPrice;

            var oldOverriddenListAdded = new System.Collections.ArrayList();

            //for each member of the new list, check and see if it exists in the OLd List and if it was an overridden value on the old LIst
            // if so, copy the overridden value over to the new one...
            foreach (clsNameValueVisible oNVNew in NewList)
            {
                foreach (clsNameValueVisible oNVOld in OldList)
                {
                    //if old was overridden and they're the same named value...
                    if (oNVOld.Name == oNVNew.Name && !oldOverriddenListAdded.Contains(oNVOld))
                    {
                        //this is a new pricing mod from the product, make sure oldnv hasn't been copied in yet.
                        if (oNVOld.Override)
                        {
                            double ValueDifference = (double.Parse(oNVOld.Value) - double.Parse(oNVNew.Value));

                            oNVNew.Value = oNVOld.Value;
                            oNVNew.OriginalValue = oNVOld.OriginalValue;
                            oNVNew.Override = true;
                            oLI.ListPrice += ValueDifference;

                        }
                        oldOverriddenListAdded.Add(oNVOld);
                        break;
                    }
                }
                ret.Add(oNVNew);
            }

            // after all matches are done, if there are any overrideds in the old, add them into the new....
            AddOverridesFromOldLI(oLI, ref ret, OldList, customList, OldList, ret, false);
            if (updateMfrPrice)
            {
                oLI.ManufacturerPrice = oLI.ListPrice;
            }

            return ret;
        }

        /// <summary>
        /// Clones each overridden old entry that the new list and the custom list do not have by
        /// name. With IsDiscount set, entries named with the overridden-discount prefix are
        /// skipped, and the list price is left alone.
        /// </summary>
        private static void AddOverridesFromOldLI(clsLineItem newLineItem, ref clsNameValueVisibleList newList, clsNameValueVisibleList oldList, clsNameValueVisibleList customList, clsNameValueVisibleList oldPriceMods, clsNameValueVisibleList newPriceMods, bool IsDiscount)
        {
            // item in the Old list, DNE in the new but is overridden, should add into the collection
            foreach (clsNameValueVisible oNVOld in oldList)
            {
                if (oNVOld.Override && !IsObjectInList(oNVOld, newList) && !IsObjectInList(oNVOld, customList))
                {
                    if (!IsDiscount || !oNVOld.Name.StartsWith(OVERRIDDEN_DISCOUNT))
                    {
                        clsNameValueVisible oNVOldClone = (clsNameValueVisible)oNVOld.Clone();
                        // Entries with a grouper are added only if that grouper is not among the
                        // old price modifiers, or is still among the new ones.
                        if (string.IsNullOrEmpty(oNVOld.Grouper) ||
                            !IsGrouperInList(oNVOld, oldPriceMods) || IsGrouperInList(oNVOld, newPriceMods))//have to examine ath the pm, only grouped discounts have grouypers
                        {
                            if (!IsDiscount)//don't want to change the listprice if its part of a discount
                            {
                                double valueDifference = oNVOldClone.ValueD;
                                newLineItem.ListPrice += valueDifference;
                            }
                            newList.Add(oNVOldClone);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Compares by Grouper. A null Grouper on nameValue throws, so callers check for empty
        /// first.
        /// </summary>
        private static bool IsGrouperInList(clsNameValueVisible nameValue, clsNameValueVisibleList list)
        {
            bool ret = false;
            foreach (clsNameValueVisible nv in list)
            {
                if (nameValue.Grouper.Equals(nv.Grouper))
                {
                    ret = true;
                    break;
                }
            }
            return ret;
        }

        /// <summary>
        /// Compares by Name only. Value and Override are ignored.
        /// </summary>
        private static bool IsObjectInList(clsNameValueVisible nameValue, clsNameValueVisibleList list)
        {
            bool ret = false;
            foreach (clsNameValueVisible nv in list)
            {
                if (nameValue.Name.Equals(nv.Name))
                {
                    ret = true;
                    break;
                }
            }
            return ret;
        }

        /// <summary>
        /// Only values are carried over. Customer modifiers never touch the list price, and old
        /// ones missing from the new list are not added here.
        /// </summary>
        private static clsNameValueVisibleList SyncOverRidePriceModsCustomer(clsLineItem oLI, clsNameValueVisibleList OldList, clsNameValueVisibleList NewList)
        {
            clsNameValueVisibleList ret = new clsNameValueVisibleList();
            //for each member of the new list, check and see if it exists in the OLd List and if it was an overridden value on the old LIst
            // if so, copy the overridden value over to the new one...
            foreach (clsNameValueVisible oNVNew in NewList)
            {
                foreach (clsNameValueVisible oNVOld in OldList)
                {
                    //if old was overridden and they're the same named value...
                    if (oNVOld.Override && (oNVOld.Name == oNVNew.Name))
                    {
                        double oldVal = double.Parse(oNVOld.Value);
                        double newVal = double.Parse(oNVNew.Value);
                        oNVNew.Value = oNVOld.Value;
                        oNVNew.OriginalValue = oNVOld.OriginalValue;
                        oNVNew.Override = true;
                        break;
                    }
                }
                ret.Add(oNVNew);
            }
            return ret;
        }

        #endregion //static - non-internal method
        #endregion //ConfiguratorSyncPricing
        #region Gross Margin related methods

        /// <summary> This method converts a given markup percent to a gross margin and returns it. </summary>
        /// <remarks> If the given value is not valid or is impossible, we return an empty string. </remarks>
        /// <param name="sMarkupPct"> The markup percent to convert to gross margin. </param>
        public static string MarkupPctToGrossMargin(string sMarkupPct)
        {
            double dMarkupPct = 0.0;

            // Input is parsed with the invariant culture, so a comma is not read as a decimal
            // separator.
            if (string.IsNullOrEmpty(sMarkupPct) || !double.TryParse(sMarkupPct, NumberStyles.Any, CultureInfo.InvariantCulture, out dMarkupPct))
            {
                return string.Empty;
            }
            else
            {
                return MarkupPctToGrossMargin(dMarkupPct).ToString();
            }
        }

        /// <summary>
        /// Markup percent to gross margin percent: m * 100 / (m + 100). Example: 25 gives 20.
        /// Values of -100 or below return 0.
        /// </summary>
        public static double MarkupPctToGrossMargin(double markupPct)
        {
            double grossMargin = 0.0;

            if (markupPct > -100)
            {
                grossMargin = (markupPct * 100) / (markupPct + 100);
                grossMargin = Math.Round(grossMargin, clsQuotation.GrossMarginRoundingPrecision, MidpointRounding.AwayFromZero);
            }

            return grossMargin;
        }

        /// <summary> This method converts a given gross margin to a markup percent and returns it. </summary>
        /// <remarks> If the given value is not valid or is impossible, we return an empty string. </remarks>
        /// <param name="sGrossMargin"> The gross margin to convert to markup percent. </param>
        public static string GrossMarginToMarkupPct(string sGrossMargin)
        {
            double dGrossMargin = 0.0;

            if (string.IsNullOrEmpty(sGrossMargin) || !double.TryParse(sGrossMargin, NumberStyles.Any, CultureInfo.InvariantCulture, out dGrossMargin))
            {
                return string.Empty;
            }
            else
            {
                return GrossMarginToMarkupPct(dGrossMargin).ToString();
            }
        }

        /// <summary>
        /// Gross margin to markup percent: 100g / (100 - g). Example: 20 gives 25. Margins of 100
        /// or more return 0.
        /// </summary>
        public static double GrossMarginToMarkupPct(double marginPct)
        {
            double markupPct = 0.0;

            if (marginPct < 100)
            {
                markupPct = (100 * marginPct) / (100 - marginPct);
                markupPct = Math.Round(markupPct, clsQuotation.GrossMarginRoundingPrecision, MidpointRounding.AwayFromZero);
            }

            return markupPct;
        }

        //Calculates the price given the cost and the desired gross margin.
        //cost should be positive.  If it is passed in as a negative, 
        //  a nonsensical number will be returned.
        //Margin must be between 0 (inclusive) and 1 (exclusive).
        //   If it's not within that range, it will be ignored, 
        //   and cost will be returned as the result.
        public static decimal CalculatePriceFromGrossMargin(decimal baseCost, decimal desiredMargin)
        {
            if (desiredMargin < 1m && desiredMargin >= 0m)
                return baseCost / (1m - desiredMargin);
            return baseCost;
        }

        //Calculates the margin given the cost and the price.
        //If the price is not positive the result will be 0 to avoid
        //   a division by zero
        public static decimal CalculateGrossMarginFromPrice(decimal cost, decimal price)
        {
            if (price > 0)
                return (price - cost) / price;
            return 0;
        }
        #endregion //Gross Margin related methods

        /// <summary>
        /// Sets Tax3 and Tax4 from whichever tax type is given. Customer and dealer types share the
        /// same current and new slots, and a later pair in the list overwrites an earlier one.
        /// Returns true if this object or any child changed.
        /// </summary>
        public static bool UpdateTaxField(List<KeyValuePair<TaxFieldTypes, double>> listTaxFieldTypesAndAmount, IPriceFields PricedObject, bool ForDefaulting)
        {
            //Have to take whichever one got set, so we can set both
            double currentCustomerTax = 0.0;
            double currentDealerTax = 0.0;

            double newCustomerTax = 0.0;
            double newDealerTax = 0.0;

            bool IsDealerTax = false;

            //Figure out the current and new tax amounts
            foreach (KeyValuePair<TaxFieldTypes, double> kvp in listTaxFieldTypesAndAmount)
            {
                switch (kvp.Key)
                {
                    case TaxFieldTypes.CustomerTax1:
                        currentCustomerTax = PricedObject.Tax1;
                        newCustomerTax = kvp.Value;
                        break;
                    case TaxFieldTypes.CustomerTax2:
                        currentDealerTax = PricedObject.Tax2;
                        newDealerTax = kvp.Value;
                        break;
                    case TaxFieldTypes.DealerTax1:
                        currentCustomerTax = PricedObject.Tax3;
                        newCustomerTax = kvp.Value;
                        IsDealerTax = true;
                        break;
                    case TaxFieldTypes.DealerTax2:
                        currentDealerTax = PricedObject.Tax4;
                        newDealerTax = kvp.Value;
                        IsDealerTax = true;
                        break;
                    default:
                        break;
                }
            }
            bool ret = false;
            //Really don't want to call the setter when it doesn't make a differernce, two reasons
            //One - no real reason to do so - performance reasons
            //Two - we don't have the price modifier lists, and we need these to be default for a 'new' record...
            if (IsDealerTax && PricedObject.Tax3Frozen && PricedObject.Tax4Frozen)
            {
                return ret;
            }

            // In defaulting mode, values are written only when both current taxes are effectively
            // zero (within 0.0001), so existing entries are not overwritten.
            if (!ForDefaulting || (Math.Abs(currentCustomerTax) <= 0.0001 && Math.Abs(currentDealerTax) <= 0.0001))
            {
                if (Math.Abs(currentCustomerTax - newCustomerTax) > 0.0001)
                {
                    if (!IsDealerTax || (IsDealerTax && !PricedObject.Tax3Frozen))
                    {
                        PricedObject.Tax3 = newCustomerTax;
                        ret = true;
                    }
                }
                if (Math.Abs(currentDealerTax - newDealerTax) > 0.0001)
                {
                    if (!IsDealerTax || (IsDealerTax && !PricedObject.Tax4Frozen))
                    {
                        PricedObject.Tax4 = newDealerTax;
                        ret = true;
                    }
                }
            }

            //Loop through the children if it's a line item
            if ((PricedObject is clsLineItem))
            {
                // Recurses into child line items with the same arguments.
                foreach (clsLineItem li in ((clsLineItem)PricedObject).LineItems)
                {
                    ret |= UpdateTaxField(listTaxFieldTypesAndAmount, li, ForDefaulting);
                }
            }
            return ret;
        }

        public static double CalculateDealerTax1(IPriceFields oLineItem, double DealerQuoteDiscountForLine, double DealerQuoteDiscountForFreight, double DealerQuoteDiscountForHandling, double DealerQuoteDiscountForMisc)
        {
            return CalculateDealerTax(oLineItem, oLineItem.Tax3, true, DealerQuoteDiscountForLine, DealerQuoteDiscountForFreight, DealerQuoteDiscountForHandling, DealerQuoteDiscountForMisc);
        }

        public static double CalculateDealerTax2(IPriceFields oLineItem, double DealerQuoteDiscountForLine, double DealerQuoteDiscountForFreight, double DealerQuoteDiscountForHandling, double DealerQuoteDiscountForMisc)
        {
            return CalculateDealerTax(oLineItem, oLineItem.Tax4, false, DealerQuoteDiscountForLine, DealerQuoteDiscountForFreight, DealerQuoteDiscountForHandling, DealerQuoteDiscountForMisc);
        }

        private static double CalculateDealerTax(IPriceFields lineItem, double tax, bool IsTax1, double DealerQuoteDiscountForLine, double DealerQuoteDiscountForFreight, double DealerQuoteDiscountForHandling, double DealerQuoteDiscountForMisc)
        {
            double ret = 0;
            double lineTax = 0;

            if (lineItem.DealerIsTaxable)
            {
                TaxCalculationTypes taxCalculation = (IsTax1) ? TaxCalculationTypes.Tax1Only : TaxCalculationTypes.Tax2Only;


                // The line tax is (dealer price - line discount) * rate% * quantity. Freight,
                // handling and misc are taxed once and are not multiplied by quantity.
                lineTax = (lineItem.DealerPrice - DealerQuoteDiscountForLine) * (tax / 100) * lineItem.Quantity;

                // A charge counts toward this tax when it is taxable for both taxes (Yes) or for
                // this tax in particular.
                if (lineItem.DealerFreightTaxable == TaxCalculationTypes.Yes || lineItem.DealerFreightTaxable == taxCalculation)
                {
                    ret += lineItem.DealerFreight - DealerQuoteDiscountForFreight;
                }
                if (lineItem.DealerHandlingTaxable == TaxCalculationTypes.Yes || lineItem.DealerHandlingTaxable == taxCalculation)
                {
                    ret += lineItem.DealerHandling - DealerQuoteDiscountForHandling;
                }
                if (lineItem.DealerMiscTaxable == TaxCalculationTypes.Yes || lineItem.DealerMiscTaxable == taxCalculation)
                {
                    ret += lineItem.DealerMisc - DealerQuoteDiscountForMisc;
                }
                ret *= (tax / 100);

                ret += lineTax;
            }

            return ret;
        }

        public static decimal CalculateDealerSurTaxAmt(IPriceFields oLineItem, clsQuotation oQuote, QuoteDiscountTotals discountTotals)
        {
            decimal surTaxRate = 0.0m;
            decimal priceAfterDiscount = 0.0m;
            if (discountTotals != null)
            {
                // Assumes discountTotals has an entry for this line's ID.
                priceAfterDiscount = Convert.ToDecimal((oLineItem.DealerPrice - Convert.ToDouble(discountTotals[oLineItem.ID].DealerPriceDiscount)) * oLineItem.Quantity);
            }
            else
            {
                priceAfterDiscount = Convert.ToDecimal(oLineItem.DealerPrice * oLineItem.Quantity);
            }
            oLineItem.TotalSurtaxAmt = 0.0m;
            // The surtax is rate% of the discounted extended price, capped at the limit. Example:
            // rate 2 with limit 1000 caps at 20. A price of 500 gives 10. It stays 0 unless both
            // the limit and the rate are positive.
            if ((oQuote.TotalSurtaxLimit > 0) && (oQuote.TotalSurtaxRate > 0))
            {
                if (priceAfterDiscount >= oQuote.TotalSurtaxLimit)
                {
                    oLineItem.TotalSurtaxAmt = surTaxRate = (oQuote.TotalSurtaxRate * oQuote.TotalSurtaxLimit) / 100;
                }
                else
                {
                    oLineItem.TotalSurtaxAmt = surTaxRate = (oQuote.TotalSurtaxRate * priceAfterDiscount) / 100;
                }
            }
            return surTaxRate;
        }

        public static void ApplyCostPlusPricingToLI(clsLineItem oLI, string sVinylSeries, string sFreight, string vinylFreight, string adder, MarkupTypes eMarkupType, bool twoStepQuote)
        {
            // The non-short-circuit | still works here because both sides are plain bools.
            if (oLI.Discountable | twoStepQuote)
            {
                // For two-step quotes that are not discountable, the discountable amount is 0.
                oLI.CustomerDiscountableAmount = oLI.Discountable ? oLI.CustomerListPrice : 0;

                if (eMarkupType == MarkupTypes.Discount)
                {
                    if (twoStepQuote)
                    {
                        oLI.TwoStepPrice = oLI.CustomerListPriceService - (oLI.CustomerListPriceService * oLI.TwoStepMarkupPct);
                    }
                    else
                    {
                        oLI.CustomerPrice = oLI.CustomerListPrice - (oLI.CustomerListPrice * oLI.MarkupPct);
                    }
                }

                if (eMarkupType == MarkupTypes.Markup)
                {

                    if ((oLI.ConfiguratorType == ConfiguratorTypes.Blank) || (oLI.ConfiguratorType == ConfiguratorTypes.NCPCatalog))
                    {//Mark Up
                        if (string.IsNullOrEmpty(sFreight))
                        {
                            sFreight = "0";
                        }
                        if (string.IsNullOrEmpty(adder))
                        {
                            adder = "0";
                        }
                        if (string.IsNullOrEmpty(vinylFreight))
                        {
                            vinylFreight = "0";
                        }
                        double adderValue = 0;
                        double freightValue = 0;
                        double vinylValue = 0;
                        double.TryParse(adder, NumberStyles.Any, CultureInfo.InvariantCulture, out adderValue);
                        double.TryParse(sFreight, NumberStyles.Any, CultureInfo.InvariantCulture, out freightValue);
                        double.TryParse(vinylFreight, NumberStyles.Any, CultureInfo.InvariantCulture, out vinylValue);

                        // The percent inputs become fractions. Unparseable text stays 0 after
                        // TryParse. Example: adder 5 and freight 3 turn 200 into 200 * 1.08 = 216.
                        adderValue = adderValue / 100;//it's a percent so change it to a fraction...
                        freightValue = freightValue / 100;
                        vinylValue = vinylValue / 100;// it's a percent,


                        string thisProdSeries = oLI.Series;
                        // An empty series falls back to the first child's series. This assumes
                        // Series is never null.
                        if (thisProdSeries.Length == 0)
                        {
                            if (oLI.LineItems.Count > 0)
                            {
                                thisProdSeries = oLI.LineItems[0].Series;
                            }
                        }

                        // A vinyl series uses vinyl freight instead of standard freight. The match
                        // is a case-insensitive substring test.
                        if (thisProdSeries.ToUpper().Contains(sVinylSeries.ToUpper()))
                        {
                            if (twoStepQuote)
                            {
                                oLI.TwoStepPrice = oLI.DealerQuotePrice * (1 + adderValue + vinylValue);
                            }
                            else
                            {
                                oLI.CustomerListPrice = oLI.DealerQuotePrice * (1 + adderValue + vinylValue);
                            }
                        }
                        else
                        {
                            if (twoStepQuote)
                            {
                                oLI.TwoStepPrice = oLI.DealerQuotePrice * (1 + adderValue + freightValue);
                            }
                            else
                            {
                                oLI.CustomerListPrice = oLI.DealerQuotePrice * (1 + adderValue + freightValue);
                            }
                        }
                    }
                    else if ((oLI.ConfiguratorType == ConfiguratorTypes.Catalog) || (oLI.ConfiguratorType == ConfiguratorTypes.ValueAdd))
                    {
                        // Catalog prices copy the dealer quote price only when it is nonzero.
                        // Otherwise the existing price is kept.
                        if (oLI.DealerQuotePrice != 0)
                        {
                            if (twoStepQuote)
                            {
                                oLI.TwoStepPrice = oLI.DealerQuotePrice;
                            }
                            else
                            {
                                oLI.CustomerListPrice = oLI.DealerQuotePrice;
                            }
                        }
                    }

                    // The service list price is captured before markup, so it holds the pre-markup
                    // base.
                    if (twoStepQuote)
                    {
                        oLI.CustomerListPriceService = oLI.TwoStepPrice;
                    }
                    else
                    {
                        oLI.CustomerListPriceService = oLI.CustomerListPrice;
                    }

                    //And apply the markup
                    if (eMarkupType == MarkupTypes.Markup)
                    {
                        if (twoStepQuote)
                        {
                            oLI.TwoStepPrice = oLI.TwoStepPrice + (oLI.TwoStepPrice * oLI.TwoStepMarkupPct);
                        }
                        else
                        {
                            oLI.CustomerPrice = oLI.CustomerListPrice + (oLI.CustomerListPrice * oLI.MarkupPct);
                        }
                    }
                    else if (twoStepQuote)
                    {
                        oLI.TwoStepPrice = oLI.TwoStepPrice - (oLI.TwoStepPrice * oLI.TwoStepMarkupPct);
                    }
                    else
                    {
                        oLI.CustomerPrice = oLI.CustomerListPrice - (oLI.CustomerListPrice * oLI.MarkupPct);
                    }
                }

                if (twoStepQuote)
                {
                    oLI.TwoStepExtendedPrice = oLI.TwoStepPrice * oLI.Quantity;
                }
                else
                {
                    oLI.CustomerExtendedPrice = oLI.CustomerPrice * oLI.Quantity;
                }

                // For two-step quotes, the customer price is computed again by
                // ComputeCustomerPrice, which overrides the values set above. Manual contractor
                // lines always take this path.
                if (twoStepQuote && oLI.ConfiguratorType != ConfiguratorTypes.ManualLineForContractor)
                {
                    oLI.CustomerPrice = ComputeCustomerPrice(oLI, oLI.MarkupAmt, oLI.MarkupPct, true, true, eMarkupType, QuoteTypes.TwoStep, false, TwoStepCompanyMarkupPriceTypes.NotSet);
                    oLI.CustomerExtendedPrice = ComputeExtendedPrice(oLI.Quantity, oLI.CustomerPrice);
                }
                else if (oLI.ConfiguratorType == ConfiguratorTypes.ManualLineForContractor)
                {
                    oLI.CustomerPrice = ComputeCustomerPrice(oLI, oLI.MarkupAmt, oLI.MarkupPct, true, true, eMarkupType, QuoteTypes.TwoStep, !twoStepQuote, TwoStepCompanyMarkupPriceTypes.NotSet);
                    oLI.CustomerExtendedPrice = ComputeExtendedPrice(oLI.Quantity, oLI.CustomerPrice);
                }

                // This records the final customer price as the original for later override checks.
                oLI.OriginalCustomerPrice = oLI.CustomerPrice;
            }
        }
    }
}
