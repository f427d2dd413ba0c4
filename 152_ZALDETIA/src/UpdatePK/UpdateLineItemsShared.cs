/*
 * Compares the priced contents of a line item master before and after an update to the latest
 * product data, and turns the differences into change records for pricing, promotions, and
 * customer or two-step summaries. Totals are built by summing top-level line item prices and then
 * walking nested value-add sub-items through the recursive GetValueAddTotals overloads.
 * ShouldPriceBeHidden decides for each price type whether the current user may see a price. Both
 * GetPricingChanges and RemovePricingChangesFromResults use it, so a hidden price neither produces
 * nor keeps a change row. A remove list of part numbers lets callers leave package options and
 * value-adds out of the new totals. The code also looks up the quote's customer discount and runs
 * a configurator to bring a single line up to the latest data.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.Security;
using ZALDETIA.CallOldParadigm;
using ZALDETIA.UpdatePKBusinessLogic;
using ZALDETIA.HelperClasses;
using ZALDETIA.HelperClasses.Resources;
using WeltaRia;
using System.IO;
using System.Xml;
using WeltaRia.ProgrammingPoints;
using ZALDETIA.CommonLibrary.ConfiguratorAndEditor;
using System.Globalization;

namespace ZALDETIA.UpdatePK
{
    /// <summary>
    /// Stateless helper: every member is static and works only on the arguments passed in.
    /// </summary>
    public class UpdateLineItemsShared
    {
        /// <summary>
        /// Builds one change row for each price type whose old and new totals differ by more than
        /// 0.001, names it from configuration or resource strings, and optionally lets programming
        /// points rewrite or veto it. Each total is a sum over the top-level line items. Customer
        /// totals then add value-add extended prices, and on simplified negotiation quotes two-step
        /// totals add value-add customer list prices. Package options whose part number is in
        /// lRemoveList are left out of every new total, so removing a 500 package option lowers the
        /// new list total by 500.
        /// </summary>
        public static List<UpdatePKChange> GetPricingChanges(clsApplicationObject appObject, clsQuotation quote, clsLineItemMaster oldLIM, clsLineItemMaster newLIM, List<int> lRemoveList, AProgrammingPoints programmingPoints)
        {
            List<UpdatePKChange> lChanges = new List<UpdatePKChange>();

            // Keyed by every PriceType value and seeded with zero; a type that is not summed below
            // stays 0 on both sides and so never differs.
            Dictionary<PriceType, double> oldPrices = new Dictionary<PriceType, double>();
            Dictionary<PriceType, double> newPrices = new Dictionary<PriceType, double>();

            foreach (PriceType pt in Enum.GetValues(typeof(PriceType)))
            {
                oldPrices.Add(pt, 0);
                newPrices.Add(pt, 0);
            }
            // Old totals include every top-level item; the remove list applies only to the new
            // side.
            foreach (clsLineItem item in oldLIM.LineItems)
            {
                oldPrices[PriceType.List] = oldPrices[PriceType.List] + item.ListPrice;
                oldPrices[PriceType.Manufacturer] = oldPrices[PriceType.Manufacturer] + item.ManufacturerPrice;
                oldPrices[PriceType.Dealer] = oldPrices[PriceType.Dealer] + item.DealerPrice;
                oldPrices[PriceType.Customer] = oldPrices[PriceType.Customer] + item.CustomerPrice;
                oldPrices[PriceType.TwoStep] = oldPrices[PriceType.TwoStep] + item.TwoStepPrice;
            }

            // On the old side, value-adds are added without quantity scaling (bExtended false),
            // using each sub-item's CustomerExtendedPrice.
            double oldCustomer = oldPrices[PriceType.Customer];
            foreach (clsLineItem item in oldLIM.LineItems)
            {
                GetValueAddTotals(item, item.Quantity, false, ref oldCustomer);
            }

            oldPrices[PriceType.Customer] = oldCustomer;

            foreach (clsLineItem item in newLIM.LineItems)
            {
                // Skips package options marked for removal; the same filter repeats in each
                // new-side loop, so list, value-add and two-step totals all leave out the same
                // items.
                if (item.ConfiguratorType == ConfiguratorTypes.PackageOption && lRemoveList.Count > 0 && lRemoveList.Contains(item.PartNumber))
                    continue;
                newPrices[PriceType.List] = newPrices[PriceType.List] + item.ListPrice;
                newPrices[PriceType.Manufacturer] = newPrices[PriceType.Manufacturer] + item.ManufacturerPrice;
                newPrices[PriceType.Dealer] = newPrices[PriceType.Dealer] + item.DealerPrice;
                newPrices[PriceType.Customer] = newPrices[PriceType.Customer] + item.CustomerPrice;
                newPrices[PriceType.TwoStep] = newPrices[PriceType.TwoStep] + item.TwoStepPrice;
            }

            double newCustomer = newPrices[PriceType.Customer];
            foreach (clsLineItem item in newLIM.LineItems)
            {
                if (item.ConfiguratorType == ConfiguratorTypes.PackageOption && lRemoveList.Count > 0 && lRemoveList.Contains(item.PartNumber))
                    continue;
                // Passing lRemoveList also drops value-add sub-items whose part number is listed
                // from the new customer total.
                GetValueAddTotals(item, item.Quantity, lRemoveList, false, ref newCustomer);
            }

            newPrices[PriceType.Customer] = newCustomer;
            // Either security setting marks the user as two-step.
            bool isTwoStepUser = appObject.User.ValidateSecurity("TwoStepUser") || appObject.User.ValidateSecurity("TwoStep");

            // Two step is a special case because where we should get pricing from depends on whether the user
            // is a two step user or not.
            if (quote.QuoteType == QuoteTypes.SimplifiedNegotiation)
            {
                // Seeded with the summed TwoStepPrice, then value-adds are added at
                // CustomerListPrice without quantity scaling.
                double oldTwoStepPrice = oldPrices[PriceType.TwoStep];
                foreach (clsLineItem item in oldLIM.LineItems)
                {
                    // The true flag makes GetValueAddTotals use CustomerListPrice instead of
                    // CustomerExtendedPrice, so the two-step total picks up value-adds at their
                    // customer list price.
                    GetValueAddTotals(item, item.Quantity, new List<int>(), false, true, ref oldTwoStepPrice);
                }

                oldPrices[PriceType.TwoStep] = oldTwoStepPrice;

                double newTwoStepPrice = newPrices[PriceType.TwoStep];
                foreach (clsLineItem item in newLIM.LineItems)
                {
                    if (item.ConfiguratorType == ConfiguratorTypes.PackageOption && lRemoveList.Count > 0 && lRemoveList.Contains(item.PartNumber))
                        continue;
                    GetValueAddTotals(item, item.Quantity, lRemoveList, false, true, ref newTwoStepPrice);
                }

                newPrices[PriceType.TwoStep] = newTwoStepPrice;
            }

            foreach (PriceType pt in Enum.GetValues(typeof(PriceType)))
            {
                double oldPrice = oldPrices[pt];
                double newPrice = newPrices[pt];
                // Starts true so that, when the totals do not differ, the override hook below
                // still runs for this price type without a visibility check.
                bool isClassicUpdatePriceChange = true;

                // The tolerance absorbs floating-point drift from summing doubles; 100.0004
                // against 100.0 counts as unchanged.
                if (Math.Abs(oldPrice - newPrice) > .001)
                {
                    string name = string.Empty;

                    // On simplified negotiation quotes a non-two-step user sees two-step totals in
                    // place of whichever type changed. If dealer moved from 100 to 120 while
                    // two-step moved from 90 to 95, the dealer row reports 90 to 95. The swapped
                    // values also flow to both hooks.
                    if (quote.QuoteType == QuoteTypes.SimplifiedNegotiation && !isTwoStepUser)
                    {
                        // Normal user gets two step pricing if they aren't two step
                        oldPrice = oldPrices[PriceType.TwoStep];
                        newPrice = newPrices[PriceType.TwoStep];
                    }

                    // A hidden price produces no row and skips both hooks; a line with no dealer
                    // vendor is checked as vendor 0.
                    isClassicUpdatePriceChange = !ShouldPriceBeHidden(pt, appObject, quote.QuoteType, quote.ClientID, isTwoStepUser, newLIM.DealerVendor?.VendorID ?? 0);
                    if (isClassicUpdatePriceChange)
                    {
                        // Manufacturer and customer names prefer the translation configuration
                        // when it holds a non-empty label, otherwise the system name plus the
                        // price suffix. Any type not listed keeps an empty name.
                        switch (pt)
                        {
                            case (PriceType.Manufacturer):
                                if (appObject.TranslationConfig != null && string.IsNullOrEmpty(appObject.TranslationConfig.ManufacturerPrice) == false)
                                    name = appObject.TranslationConfig.ManufacturerPrice;
                                else
                                    name = appObject.AppConfig.SystemNameManufacturerPriceSingular + Strings.PriceSuffix;
                                break;
                            case (PriceType.Dealer):
                                name = appObject.AppConfig.SystemNameDealerPriceSingular + Strings.PriceSuffix;
                                break;
                            case (PriceType.Customer):
                                if (appObject.TranslationConfig != null && string.IsNullOrEmpty(appObject.TranslationConfig.CustomerPriceNamePriceSuffix) == false)
                                    name = appObject.TranslationConfig.CustomerPriceNamePriceSuffix;
                                else
                                    name = appObject.AppConfig.SystemNameCustomerPriceSingular + Strings.PriceSuffix;
                                break;
                            case (PriceType.List):
                                name = Strings.List + Strings.PriceSuffix;
                                break;
                            case (PriceType.TwoStep):
                                name = Strings.TwoStep + Strings.PriceSuffix;
                                break;
                        }
                    }

                    if (isClassicUpdatePriceChange)
                    {
                        // With programming points, the row is added only when the hook returns
                        // true, and it uses the display strings the hook may have rewritten in
                        // parameters.
                        if (programmingPoints != null)
                        {
                            UpdateLineItemsPricingChangeOverrideParameters parameters = new UpdateLineItemsPricingChangeOverrideParameters(appObject, quote);
                            parameters.PricingChangeNameToDisplay = name;
                            parameters.CurrentPriceType = pt;
                            parameters.OldLineItemMaster = oldLIM;
                            parameters.NewLineItemMaster = newLIM;
                            parameters.RemoveList = lRemoveList;
                            parameters.OldValue = oldPrice;
                            parameters.NewValue = newPrice;
                            parameters.PriceDifference = newPrice - oldPrice;
                            // The "c" format uses the current culture's currency symbol and
                            // decimals. The summary methods parse such strings back with
                            // NumberStyles.Currency, so both must run under the same culture.
                            parameters.OldValueToDisplay = oldPrice.ToString("c");
                            parameters.NewValueToDisplay = newPrice.ToString("c");
                            parameters.PriceDifferenceToDisplay = parameters.PriceDifference.ToString("c");
                            parameters.TwoStepUser = isTwoStepUser;
                            parameters.StringsList = Strings.List;
                            parameters.StringsPriceSuffix = Strings.PriceSuffix;
                            parameters.StringsTwoStep = Strings.TwoStep;
                            // Copies the totals into new dictionaries with object keys, so changes
                            // the hook makes to these do not reach oldPrices or newPrices.
                            parameters.OldPrices = oldPrices.ToDictionary(k => (object)k.Key, k => k.Value);
                            parameters.NewPrices = newPrices.ToDictionary(k => (object)k.Key, k => k.Value);

                            if (programmingPoints.UpdateLineItemsPricingChangeOverrideCurrentRecord(parameters))
                            {
                                lChanges.Add(new UpdatePKChange(parameters.PricingChangeNameToDisplay, parameters.OldValueToDisplay, parameters.NewValueToDisplay, parameters.PriceDifferenceToDisplay, pt));
                            }
                        }
                        else
                        {
                            lChanges.Add(new UpdatePKChange(name, oldPrice.ToString("c"), newPrice.ToString("c"), (newPrice - oldPrice).ToString("c"), pt));
                        }
                    }
                }

                // This second hook runs for every type still marked visible, changed or not, and
                // appends another row when it returns true. For a changed type with programming
                // points, each hook can therefore add its own row. PricingChangeNameToDisplay is
                // not set here, so it keeps whatever the parameters object starts with unless the
                // hook sets it.
                if (isClassicUpdatePriceChange && programmingPoints != null)
                {
                    UpdateLineItemsPricingChangeOverrideParameters parameters = new UpdateLineItemsPricingChangeOverrideParameters(appObject, quote);
                    parameters.CurrentPriceType = pt;
                    parameters.OldLineItemMaster = oldLIM;
                    parameters.NewLineItemMaster = newLIM;
                    parameters.RemoveList = lRemoveList;
                    parameters.OldValue = oldPrice;
                    parameters.NewValue = newPrice;
                    parameters.PriceDifference = newPrice - oldPrice;
                    parameters.OldValueToDisplay = oldPrice.ToString("c");
                    parameters.NewValueToDisplay = newPrice.ToString("c");
                    parameters.PriceDifferenceToDisplay = parameters.PriceDifference.ToString("c");
                    parameters.TwoStepUser = isTwoStepUser;
                    parameters.StringsList = Strings.List;
                    parameters.StringsPriceSuffix = Strings.PriceSuffix;
                    parameters.StringsTwoStep = Strings.TwoStep;
                    parameters.OldPrices = oldPrices.ToDictionary(k => (object)k.Key, k => k.Value);
                    parameters.NewPrices = newPrices.ToDictionary(k => (object)k.Key, k => k.Value);

                    if (programmingPoints.UpdateLineItemsPricingChangeOverride(parameters))
                    {
                        lChanges.Add(new UpdatePKChange(parameters.PricingChangeNameToDisplay, parameters.OldValueToDisplay, parameters.NewValueToDisplay, parameters.PriceDifferenceToDisplay, pt));
                    }
                }
            }

            // Rows come out in PriceType enumeration order.
            return lChanges;
        }

        /// <summary>
        /// Overload with no remove list that prices value-adds at CustomerExtendedPrice.
        /// </summary>
        public static void GetValueAddTotals(clsLineItem lineItem, float lineParentQty, bool bExtended, ref double valueAddTotal)
        {
            GetValueAddTotals(lineItem, lineParentQty, new List<int>(), bExtended, false, ref valueAddTotal);
        }

        /// <summary>
        /// Same as the full overload with bListPrice false.
        /// </summary>
        public static void GetValueAddTotals(clsLineItem lineItem, float lineParentQty, List<int> lRemoveList, bool bExtended, ref double valueAddTotal)
        {
            GetValueAddTotals(lineItem, lineParentQty, lRemoveList, bExtended, false, ref valueAddTotal);
        }

        /// <summary>
        /// Adds the price of every ValueAdd sub-item at any depth under lineItem into
        /// valueAddTotal, depth-first. bListPrice picks CustomerListPrice over
        /// CustomerExtendedPrice. bExtended multiplies by lineParentQty, the top-level item's
        /// quantity, which is passed down unchanged rather than multiplied by the quantities in
        /// between. Example: quantity 3, a value-add child at 10 and a value-add grandchild at 4,
        /// with bExtended true, adds 30 + 12 = 42.
        /// </summary>
        public static void GetValueAddTotals(clsLineItem lineItem, float lineParentQty, List<int> lRemoveList, bool bExtended, bool bListPrice, ref double valueAddTotal)
        {
            foreach (clsLineItem subItem in lineItem.LineItems)
            {
                if (subItem.ConfiguratorType == ConfiguratorTypes.ValueAdd)
                {
                    // A listed value-add is skipped together with its whole subtree, because the
                    // continue also bypasses the recursive call.
                    if (lRemoveList.Count > 0 && lRemoveList.Contains(subItem.PartNumber))
                        continue;

                    double price;
                    if (bListPrice) price = subItem.CustomerListPrice;
                    else price = subItem.CustomerExtendedPrice;
                    if (bExtended) price *= lineParentQty;

                    valueAddTotal += price;
                }

                // Recurses into every sub-item, value-add or not, so value-adds nested under
                // ordinary options are still counted.
                GetValueAddTotals(subItem, lineParentQty, lRemoveList, bExtended, bListPrice, ref valueAddTotal);
            }
        }

        /// <summary>
        /// Pairs line items by LineItemID.
        /// </summary>
        public static List<UpdatePKPromotionsChange> GetPromotionChanges(clsLineItemMaster oldLIM, clsLineItemMaster newLIM)
        {
            return GetPromotionChanges(oldLIM, newLIM, false);
        }

        /// <summary>
        /// Reports promotion differences for top-level line items present in both masters; an item
        /// in only one master contributes nothing. Items pair by OriginalLineItemID when
        /// isClonedLIM is true and by LineItemID otherwise, and only the first matching new item is
        /// used. Promotions pair when DefaultDescription, StartDate and EndDate are all equal.
        /// Unmatched old ones are Removed with the old savings, unmatched new ones are Added, and
        /// matched ones are ValueChanged with the new savings when savings differ after rounding to
        /// cents.
        /// </summary>
        public static List<UpdatePKPromotionsChange> GetPromotionChanges(clsLineItemMaster oldLIM, clsLineItemMaster newLIM, bool isClonedLIM)
        {
            List<UpdatePKPromotionsChange> pricingChanges = new List<UpdatePKPromotionsChange>();
            foreach (clsLineItem oldLIItem in oldLIM.LineItems)
            {
                foreach (clsLineItem newLIItem in newLIM.LineItems)
                {
                    // && binds tighter than ||, so each ID comparison applies only in its own
                    // mode.
                    if (isClonedLIM && oldLIItem.OriginalLineItemID == newLIItem.OriginalLineItemID ||
					!isClonedLIM && oldLIItem.LineItemID == newLIItem.LineItemID)
                    {
                        foreach (AppliedCustomerPromotion oldAppliedCustomerPromotion in oldLIItem.AppliedCustomerPromotions)
                        {
                            AppliedCustomerPromotion newAppliedCustomerPromotion = null;
                            foreach (AppliedCustomerPromotion newCustomerPromotion in newLIItem.AppliedCustomerPromotions)
                            {
                                if (oldAppliedCustomerPromotion.DefaultDescription == newCustomerPromotion.DefaultDescription &&
                                    oldAppliedCustomerPromotion.StartDate == newCustomerPromotion.StartDate &&
                                    oldAppliedCustomerPromotion.EndDate == newCustomerPromotion.EndDate)
                                {
                                    newAppliedCustomerPromotion = newCustomerPromotion;
                                    break;
                                }
                            }
                            if (newAppliedCustomerPromotion == null)
                            {
                                pricingChanges.Add(new UpdatePKPromotionsChange(oldAppliedCustomerPromotion.Description, UpdatePKPromotionsChange.ActionTypes.Removed, oldAppliedCustomerPromotion.Savings));
                            }
                            else if (Math.Round(oldAppliedCustomerPromotion.Savings, 2) != Math.Round(newAppliedCustomerPromotion.Savings, 2))
                            {
                                pricingChanges.Add(new UpdatePKPromotionsChange(oldAppliedCustomerPromotion.Description, UpdatePKPromotionsChange.ActionTypes.ValueChanged, newAppliedCustomerPromotion.Savings));
                            }
                        }
                        foreach (AppliedCustomerPromotion newAppliedCustomerPromotion in newLIItem.AppliedCustomerPromotions)
                        {
                            AppliedCustomerPromotion oldAppliedCustomerPromotion = null;
                            foreach (AppliedCustomerPromotion oldCustomerPromotion in oldLIItem.AppliedCustomerPromotions)
                            {
                                if (newAppliedCustomerPromotion.DefaultDescription == oldCustomerPromotion.DefaultDescription &&
                                    newAppliedCustomerPromotion.StartDate == oldCustomerPromotion.StartDate &&
                                    newAppliedCustomerPromotion.EndDate == oldCustomerPromotion.EndDate)
                                {
                                    // Serves only as a found flag: a match leaves it non-null,
                                    // which suppresses the Added row.
                                    oldAppliedCustomerPromotion = newAppliedCustomerPromotion;
                                    break;
                                }
                            }
                            if (oldAppliedCustomerPromotion == null)
                            {
                                pricingChanges.Add(new UpdatePKPromotionsChange(newAppliedCustomerPromotion.Description, UpdatePKPromotionsChange.ActionTypes.Added, newAppliedCustomerPromotion.Savings));
                            }
                        }
                        // Stops after the first paired new item, so each old item is compared
                        // once.
                        break;
                    }
                }
            }
            return pricingChanges;
        }

        /// <summary>
        /// Runs the summary without a remove list.
        /// </summary>
        public static void GetCustomerPricingSummary(clsLineItemMaster oldLIM, clsLineItemMaster newLIM, UpdatePKChange customerPricingSummary)
        {
            GetCustomerPricingSummary(oldLIM, newLIM, new List<int>(), customerPricingSummary);
        }

        /// <summary>
        /// Adds extended customer totals for the old and new masters onto the values already held
        /// in customerPricingSummary and writes the results back as currency strings, so calling it
        /// once per line master builds a running total. Each side sums top-level
        /// CustomerExtendedPrice plus value-add CustomerExtendedPrice times the parent quantity.
        /// Example: a summary at 1,000 old, plus one item at 200 extended with a value-add at 15
        /// and quantity 2, gives 1,000 + 200 + 30 = 1,230.
        /// </summary>
        public static void GetCustomerPricingSummary(clsLineItemMaster oldLIM, clsLineItemMaster newLIM, List<int> lRemoveList, UpdatePKChange customerPricingSummary)
        {
            // The casts require the summary to be an AttributeChange, and the strings must parse
            // as currency in the current culture, as ToString("c") produces, or double.Parse
            // throws.
            double oldPrice = double.Parse(((AttributeChange)customerPricingSummary).OldValue, NumberStyles.Currency);
            double newPrice = double.Parse(((AttributeChange)customerPricingSummary).NewValue, NumberStyles.Currency);
            double difference = double.Parse(customerPricingSummary.PriceDifference, NumberStyles.Currency);

            foreach (clsLineItem item in oldLIM.LineItems)
            {
                oldPrice += item.CustomerExtendedPrice;
            }
            foreach (clsLineItem item in oldLIM.LineItems)
            {
                // The old side ignores the remove list.
                GetValueAddTotals(item, item.Quantity, true, ref oldPrice);
            }

            foreach (clsLineItem item in newLIM.LineItems)
            {
                if (item.ConfiguratorType == ConfiguratorTypes.PackageOption && lRemoveList.Count > 0 && lRemoveList.Contains(item.PartNumber))
                    continue;

                newPrice += item.CustomerExtendedPrice;
            }

            foreach (clsLineItem item in newLIM.LineItems)
            {
                if (item.ConfiguratorType == ConfiguratorTypes.PackageOption && lRemoveList.Count > 0 && lRemoveList.Contains(item.PartNumber))
                    continue;
                GetValueAddTotals(item, item.Quantity, lRemoveList, true, ref newPrice);
            }

            ((AttributeChange)customerPricingSummary).OldValue = oldPrice.ToString("c");
            ((AttributeChange)customerPricingSummary).NewValue = newPrice.ToString("c");
            // The difference is recomputed from the updated totals rather than accumulated.
            customerPricingSummary.PriceDifference = (newPrice - oldPrice).ToString("c");
        }

        /// <summary>
        /// Runs the two-step summary without a remove list.
        /// </summary>
        public static void GetTwoStepPricingSummary(clsLineItemMaster oldLIM, clsLineItemMaster newLIM, UpdatePKChange twoStepPricingSummary)
        {
            GetTwoStepPricingSummary(oldLIM, newLIM, new List<int>(), twoStepPricingSummary);
        }

        /// <summary>
        /// Accumulates two-step totals the same way GetCustomerPricingSummary accumulates customer
        /// totals. It uses TwoStepExtendedPrice for top-level items and value-add CustomerListPrice
        /// times the parent quantity.
        /// </summary>
        public static void GetTwoStepPricingSummary(clsLineItemMaster oldLIM, clsLineItemMaster newLIM, List<int> lRemoveList, UpdatePKChange twoStepPricingSummary)
        {
            double oldPrice = double.Parse(((AttributeChange)twoStepPricingSummary).OldValue, NumberStyles.Currency);
            double newPrice = double.Parse(((AttributeChange)twoStepPricingSummary).NewValue, NumberStyles.Currency);
            double difference = double.Parse(twoStepPricingSummary.PriceDifference, NumberStyles.Currency);

            foreach (clsLineItem item in oldLIM.LineItems)
            {
                oldPrice += item.TwoStepExtendedPrice;
            }
            foreach (clsLineItem item in oldLIM.LineItems)
            {
                // The empty remove list means nothing is excluded on the old side.
                GetValueAddTotals(item, item.Quantity, new List<int>(), true, true, ref oldPrice);
            }
            
            foreach (clsLineItem item in newLIM.LineItems)
            {
                if (item.ConfiguratorType == ConfiguratorTypes.PackageOption && lRemoveList.Count > 0 && lRemoveList.Contains(item.PartNumber))
                    continue;
                newPrice += item.TwoStepExtendedPrice;
            }
            foreach (clsLineItem item in newLIM.LineItems)
            {
                if (item.ConfiguratorType == ConfiguratorTypes.PackageOption && lRemoveList.Count > 0 && lRemoveList.Contains(item.PartNumber))
                    continue;
                GetValueAddTotals(item, item.Quantity, lRemoveList, true, true, ref newPrice);
            }

            ((AttributeChange)twoStepPricingSummary).OldValue = oldPrice.ToString("c");
            ((AttributeChange)twoStepPricingSummary).NewValue = newPrice.ToString("c");
            twoStepPricingSummary.PriceDifference = (newPrice - oldPrice).ToString("c");
        }

        /// <summary>
        /// Returns the customer discount for the quote, or -1 when none is found. When the app
        /// configuration has a Discount quote-header field, the header's discount value is treated
        /// as a price-code name and looked up in the list decrypted from Discounts.xml.enc, plus an
        /// optional Custom entry. Otherwise the header's discount value is parsed directly, but
        /// only when the pricecode header value is non-empty.
        /// </summary>
        public static float GetCustomerDiscountFromQuoteHeaderXML(clsQuotation quote, clsApplicationObject appObject, string centerPointLocation)
        {
            float customerDiscount = -1;
            if (appObject.AppConfig.baseQuoteHeaderConfiguration.ConfigValues.TryGetValue("Discount", out var discountQuoteHeaderConfigField))
            {
                string priceCode = quote.QuoteHeader.GetStandardQuoteHeaderNodeValue("discount");
                if (!string.IsNullOrEmpty(priceCode))
                {
                    List<PriceCode> lPriceCodes = new List<PriceCode>();

                    string sDiscountXML = null;

                    string sPath = typeof(UpdateLineItemsShared).Assembly.Location;
                    // Strips the file name from the assembly path, keeping the folder.
                    sPath = System.IO.Path.GetDirectoryName(sPath);

                    // Later assignments win: centerPointLocation beats DebugAppPath, which beats
                    // the assembly folder.
                    if (!string.IsNullOrEmpty(appObject.AppConfig.DebugAppPath))
                        sPath = appObject.AppConfig.DebugAppPath;

                    if (!string.IsNullOrEmpty(centerPointLocation))
                        sPath = centerPointLocation;

                    // The parts are joined with a backslash, so the path assumes Windows
                    // separators; without the file, the list holds only the optional Custom entry.
                    string sDiscountXMLfile = sPath + "\\Discounts.xml.enc";
                    if (File.Exists(sDiscountXMLfile))
                    {
                        Encryption encryption = new Encryption();
                        sDiscountXML = encryption.Decrypt(sDiscountXMLfile);
                    }

                    if (sDiscountXML != null)
                    {
                        XmlDocument discountXml = new XmlDocument();
                        // A null resolver stops XmlDocument from fetching external DTDs or
                        // entities while loading.
                        discountXml.XmlResolver = null;
                        discountXml.LoadXml(sDiscountXML);
                        IFormatProvider formatProvider = CultureInfo.InvariantCulture;
                        // Each child of the root must have Value and Name children. Value is
                        // parsed with the invariant culture, so "12.5" means 12.5 whatever the
                        // user's locale.
                        foreach (XmlNode node in discountXml.DocumentElement)
                        {
                            PriceCode cng = new PriceCode();
                            cng.fDiscount = Single.Parse(node.SelectSingleNode("Value").InnerText, formatProvider);
                            cng.sPriceCode = node.SelectSingleNode("Name").InnerText;
                            lPriceCodes.Add(cng);
                        }
                    }

                    // The Custom entry, when allowed, is appended last, so a file entry with the
                    // same name wins.
                    if (discountQuoteHeaderConfigField.AllowCustom)
                    {
                        PriceCode cng = new PriceCode();
                        cng.fDiscount = -1;
                        cng.sPriceCode = Strings.Custom;
                        cng.bCustom = true;
                        lPriceCodes.Add(cng);
                    }

                    // The first entry whose name equals the price code exactly wins; no match
                    // leaves -1.
                    foreach (PriceCode cng in lPriceCodes)
                    {
                        if (cng.sPriceCode == priceCode)
                        {
                            if (cng.bCustom)
                            {
                                // float.TryParse sets customerDiscount to 0 on failure, so an
                                // unparsable customdiscount yields 0, not -1.
                                float.TryParse(quote.QuoteHeader.GetStandardQuoteHeaderNodeValue("customdiscount"), out customerDiscount);
                            }
                            else
                            {
                                customerDiscount = cng.fDiscount;
                            }
                            break;
                        }
                    }

                    // A multiplier field turns a percentage off into a percentage paid: a discount
                    // of 30 becomes 70. The -1 check keeps "not found" from becoming 101.
                    if (discountQuoteHeaderConfigField.Multiplier && customerDiscount != -1)
                        customerDiscount = 100 - customerDiscount;
                }
            }
            else
            {
                // Without the Discount field, a discount is read only when a price code is
                // present; a non-numeric discount leaves -1.
                if (!string.IsNullOrEmpty(quote.QuoteHeader.GetStandardQuoteHeaderNodeValue("pricecode")))
                {
                    float tempcust = -1;
                    string sCustomerDiscount = quote.QuoteHeader.GetStandardQuoteHeaderNodeValue("discount");
                    if (!string.IsNullOrEmpty(sCustomerDiscount))
                    {
                        if (float.TryParse(sCustomerDiscount, out tempcust))
                        {
                            customerDiscount = tempcust;
                        }
                    }
                }
            }

            return customerDiscount;
        }
        
        /// <summary>
        /// Runs the line's configurator against the latest product data to refresh one line item
        /// master, returning success and the configurator's change messages as XML. Service and
        /// charge lines skip the configurator and succeed with an empty message list. lineToUpdate
        /// is passed by ref because the configurator hands back its line item master through
        /// parameters, and that replaces the caller's reference.
        /// </summary>
        public static bool RunConfiguratorForUpdateToLatestPK(ref clsLineItemMaster lineToUpdate, out string changesXml, clsQuotation quote, 
            clsApplicationObject appObject, AProgrammingPoints programmingPoints, bool keepDealerPriceOverrides, bool keepCustomerPriceOverrides, 
            string overrideCenterPointPath, ConfiguratorDataAccessModes? dataAccessMode, WebConfiguratorContext webContext, IntPtr? parentWindowHandle)
        {
            if (LineItemMasterHelper.IsServiceLine(lineToUpdate) || LineItemMasterHelper.IsChargeLine(lineToUpdate))
            {
                changesXml = "<messages></messages>";
                return true;
            }

            ConfiguratorStructList lConfigs;
            // Uses local data access when present, otherwise the remote data access.
            if (appObject.LocalDataAccess != null)
                lConfigs = appObject.LocalDataAccess.GetAllConfigurators(true, false);
            else
                lConfigs = appObject.DataAccess.GetAllConfigurators(true);

            Guid lineConfigId = lineToUpdate.GetConfiguratorIDForUpdates();
            // Find returns null when no configurator has this ID, which leads to the error branch.
            ConfiguratorStruct config = lConfigs.Find(x => x.ConfiguratorID == lineConfigId);

            if (config != null)
            {
                // Hashtable.Add throws on a duplicate key, so configurator IDs in the list must be
                // unique.
                System.Collections.Hashtable htConfigIds = new System.Collections.Hashtable();
                foreach (ConfiguratorStruct cs in lConfigs)
                {
                    htConfigIds.Add(cs.ConfiguratorID, cs);
                }
                CallConfigurator c = new CallConfigurator(config, appObject, programmingPoints, quote, htConfigIds);
                if (parentWindowHandle != null)
                    c.ParentWindowHandle = (IntPtr)parentWindowHandle;

                c.UseLatestPK = true;

                if (dataAccessMode != null)
                    c.DataAccessMode = (ConfiguratorDataAccessModes)dataAccessMode;

                c.WebContext = webContext;
                c.CenterPointOverridePath = overrideCenterPointPath;

                CallConfiguratorUpdatePKToLatestParams parameters = new CallConfiguratorUpdatePKToLatestParams();

                parameters.LineItemMaster = lineToUpdate;
                // The dealer and customer price override flags map to KeepPrices and
                // KeepCustomerPrices.
                parameters.KeepPrices = keepDealerPriceOverrides;
                parameters.KeepCustomerPrices = keepCustomerPriceOverrides;
                parameters.IgnoreChangedPKData = true;

                // Both the success flag and the change XML come from this configurator call.
                bool isSuccessful = c.UpdatePKToLatest(parameters);

                // Copied back even on failure, so the caller gets whatever line item master the
                // configurator left in parameters.
                lineToUpdate = parameters.LineItemMaster;
                changesXml = parameters.ChangesXml;

                return isSuccessful;
            }	
            else
            {
                // The error is reported at the Serious level with an empty third argument.
                changesXml = ConfiguratorUtilities.GenerateErrorXml(Strings.NoConfiguratorIsInstalledToConfigureThisItem, PKConversionErrorLevelsCommonLibrary.Serious, string.Empty);
                return false;
            }
        }
        /// <summary>
        /// Strips change rows for price types the user may not see from every result, and does
        /// nothing if any argument is null. Two-step status is evaluated once for all results.
        /// </summary>
        public static void RemovePricingChangesFromResults(UpdatePKResultDictionary results, clsApplicationObject appObject, clsQuotation quote)
        {
            if (results != null && appObject != null && quote != null)
            {
                bool isUserTwoStep = appObject.User.ValidateSecurity("TwoStepUser") ||
                                     appObject.User.ValidateSecurity("TwoStep");
                foreach (KeyValuePair<Guid, UpdatePKResult> kvp in results)
                {
                    // Each result key is a line item master ID on the quote; that master's dealer
                    // vendor, or 0, drives vendor-specific hiding.
                    clsLineItemMaster oldLineItemMaster = quote.GetLineItemMaster(kvp.Key);
                    int dealerId = oldLineItemMaster.DealerVendor?.VendorID ?? 0;
                    RemovePricingChangesFromResult(kvp.Value, appObject, quote.ClientID, quote.QuoteType, dealerId, isUserTwoStep);
                }
            }
        }

        /// <summary>
        /// For each price type hidden from this user, removes the first change row of that type; a
        /// null PricingChanges list leaves nothing to remove.
        /// </summary>
        private static void RemovePricingChangesFromResult(UpdatePKResult updatePKResult, clsApplicationObject appObject, Guid clientId, QuoteTypes quoteType, int vendorId, bool isTwoStepUser)
        {
            if (ShouldPriceBeHidden(PriceType.Manufacturer, appObject, quoteType, clientId, isTwoStepUser, vendorId))
            {
                UpdatePKChange manufacturerPricingChange =
                    updatePKResult.PricingChanges?.FirstOrDefault(x => x.PriceType == ZALDETIA.UpdatePKBusinessLogic.PriceType.Manufacturer);
                if (manufacturerPricingChange != null)
                {
                    updatePKResult.PricingChanges.Remove(manufacturerPricingChange);
                }
            }
            if (ShouldPriceBeHidden(PriceType.Dealer, appObject, quoteType, clientId, isTwoStepUser, vendorId))
            {
                UpdatePKChange dealerPricingChange =
                    updatePKResult.PricingChanges?.FirstOrDefault(x => x.PriceType == ZALDETIA.UpdatePKBusinessLogic.PriceType.Dealer);
                if (dealerPricingChange != null)
                {
                    updatePKResult.PricingChanges.Remove(dealerPricingChange);
                }
            }
            if (ShouldPriceBeHidden(PriceType.Customer, appObject, quoteType, clientId, isTwoStepUser, vendorId))
            {

                UpdatePKChange cstPricingChange =
                    updatePKResult.PricingChanges?.FirstOrDefault(x => x.PriceType == ZALDETIA.UpdatePKBusinessLogic.PriceType.Customer);
                if (cstPricingChange != null)
                {
                    updatePKResult.PricingChanges.Remove(cstPricingChange);
                }
            }

            if (ShouldPriceBeHidden(PriceType.List, appObject, quoteType, clientId, isTwoStepUser, vendorId))
            {
                UpdatePKChange listPriceChange =
                    updatePKResult.PricingChanges?.FirstOrDefault(x => x.PriceType == ZALDETIA.UpdatePKBusinessLogic.PriceType.List);
                if (listPriceChange != null)
                {
                    updatePKResult.PricingChanges.Remove(listPriceChange);
                }
            }

            if (ShouldPriceBeHidden(PriceType.TwoStep, appObject, quoteType, clientId, isTwoStepUser, vendorId))
            {
                UpdatePKChange twoStepPriceChange =
                    updatePKResult.PricingChanges?.FirstOrDefault(x => x.PriceType == ZALDETIA.UpdatePKBusinessLogic.PriceType.TwoStep);
                if (twoStepPriceChange != null)
                {
                    updatePKResult.PricingChanges.Remove(twoStepPriceChange);
                }
            }

        }

        /// <summary>
        /// Returns true when a price of the given type must not be shown to the current user. A
        /// configuration that shows only customer prices hides every other type unless the user has
        /// the contractor security setting. Otherwise each type has its own rules, and any type not
        /// listed is hidden.
        /// </summary>
        public static bool ShouldPriceBeHidden(PriceType priceType, clsApplicationObject appObject, QuoteTypes quoteType,
            Guid clientId, bool isTwoStepUser, int vendorId)
        {
            if (priceType != PriceType.Customer && appObject.AppConfig.OnlyDisplayCustomerPriceOnLIControl && !appObject.User.ValidateSecurity(appObject.AppConfig.ContractorSecuritySetting))
                return true;

            switch (priceType)
            {
                case PriceType.Dealer:
                    // && binds tighter than ||, so dealer prices are hidden when any one group
                    // holds: the user has HideDealerPricing for this vendor and is not a
                    // manufacturer; manufacturer prices are hidden on the line item control with
                    // the hide button disabled; a two-step user is on a simplified negotiation
                    // quote; or the user's preference asks for it.
                    return appObject.User.ValidateSecurity("HideDealerPricing", vendorId) && ! appObject.User.Manufacturer
                           || appObject.AppConfig.HideManufacturerPricesOnLIControl &&
                           appObject.AppConfig.DisableHidePricingButtonOnLIControl
                           || quoteType == QuoteTypes.SimplifiedNegotiation && isTwoStepUser
                           || appObject.User.ApplicationPreferences.HideDealerPricing;

                case PriceType.Manufacturer:
                    // Manufacturer prices are visible only to manufacturer users on a non-dealer
                    // system. Even then they are hidden by the same pair of control settings or by
                    // the user's preference.
                    return (appObject.AppConfig.DealerSystem || !appObject.User.Manufacturer) || appObject.AppConfig.HideManufacturerPricesOnLIControl &&
                           appObject.AppConfig.DisableHidePricingButtonOnLIControl
                           || appObject.User.ApplicationPreferences.HideManufacturerPricing;

                case PriceType.Customer:
                    // Customer prices are hidden only when the configuration allows it and the
                    // application reports the client's customer price as hidden.
                    return appObject.AppConfig.AllowHideCustomerPricing && appObject.HideCustomerPrice(clientId, true);

                case PriceType.List:
                    // List prices are hidden by vendor-specific security, by the user's
                    // preference, or for two-step users on simplified negotiation quotes.
                    return appObject.User.ValidateSecurity("HideListPrices", vendorId) || appObject.User.ApplicationPreferences.HideListPrice
                           || quoteType == QuoteTypes.SimplifiedNegotiation && isTwoStepUser;

                case PriceType.TwoStep:
                    // Two-step prices are shown only on simplified negotiation quotes.
                    return quoteType != QuoteTypes.SimplifiedNegotiation;

                default:
                    return true;

            }
        }
    }
}
