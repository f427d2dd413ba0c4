/*
 * Recalculates prices, margins, tiered promotion prices, setup charges, totals and taxes on a
 * quote, and picks its default markup type, currency and price book. The entry points walk the
 * quote's line masters, skip contract adjustments, return lines and dealer vendor lines without
 * vendor-independent pricing, and update each remaining line's margin between the programming
 * points' BeforeUpdateMargin and AfterUpdateMargin hooks. After that plain pass, a per-brand pass
 * asks the programming points for the best tiered promotion and reapplies margins with its price
 * items. That pass overwrites the plain result, so it must run second. All state lives in the
 * quote and application objects passed in, which are changed in place.
 */
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Preferences;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia.ProgrammingPoints;
using WeltaRia.WebCommon;
using System;
using System.Collections.Generic;
using System.Linq;

namespace ZALDETIA.HelperClasses
{
    /// <summary>
    /// Stateless helper: every member is static and gets the quote, application object and
    /// programming points as arguments.
    /// </summary>
    public static class PricingHelper
    {
        /// <summary>
        /// Runs only the tiered promotion pass over every brand on the quote. It passes false for
        /// the plain margin update because the callers in this class have already done that pass
        /// themselves.
        /// </summary>
        public static void UpdateMarginWithTieredPromotion(AProgrammingPoints oProgrammingPoints, clsQuotation oQuote, ZALDETIA.ApplicationObject.clsApplicationObject AppObject, bool bUseCustomerListPriceCodes)
        {
            #region Update Margins with tiered promotions
            // Groups the quote's line masters by brand, keyed by the int brand ID, because tiered
            // promotions are found and priced one brand at a time.
            var oLineItemMastersByBrand = oQuote.GetLineItemMastersByBrands();
         
            foreach (var k in oLineItemMastersByBrand.Keys)
            {
                // Whether any update was made for a brand is discarded here.
                UpdateMarginWithTieredPromotion(oProgrammingPoints, oQuote, AppObject, bUseCustomerListPriceCodes, oLineItemMastersByBrand[k], k, false);
            }
            #endregion Update Margins with tiered promotions
        }

        #region UpdateMarginWithTieredPromotion Overrides
        /// <summary>
        /// Handles a single brand and first does the plain margin update on the same lines, then
        /// the tiered pass. Returns true only if a tiered price was applied.
        /// </summary>
        public static bool UpdateMarginWithTieredPromotion(AProgrammingPoints oProgrammingPoints, clsQuotation oQuote, ZALDETIA.ApplicationObject.clsApplicationObject AppObject, bool bUseCustomerListPriceCodes, LineItemMasterList oLineItemMasters, int iBrandID)
        {
            return UpdateMarginWithTieredPromotion(oProgrammingPoints, oQuote, AppObject, bUseCustomerListPriceCodes, oLineItemMasters, iBrandID, true);
        }

        /// <summary>
        /// Uses oLineItemMasters both as the lines for the plain update and as the lines for the
        /// tiered update.
        /// </summary>
        public static bool UpdateMarginWithTieredPromotion(AProgrammingPoints oProgrammingPoints, clsQuotation oQuote, ZALDETIA.ApplicationObject.clsApplicationObject AppObject, bool bUseCustomerListPriceCodes, LineItemMasterList oLineItemMasters, int iBrandID, bool bNeedToUpdateMarginWithoutTieredPromotion)
        {
            return UpdateMarginWithTieredPromotion(oProgrammingPoints, oQuote, AppObject, bUseCustomerListPriceCodes, oLineItemMasters, iBrandID, bNeedToUpdateMarginWithoutTieredPromotion, oLineItemMasters);
        }

        /// <summary>
        /// Core of the tiered pass. When the flag is set, it first runs a plain margin update on
        /// oLineItemMastersToUpdateWithoutTieredPromotion. Then it asks the programming points
        /// whether brand iBrandID has tiered pricing and which promotion is best. It reapplies
        /// margins to each line in oLineItemMasters with that promotion's price item. It returns
        /// false when there is no tiered pricing, no best promotion or an empty list, so callers
        /// can tell whether tiered prices replaced the plain ones.
        /// </summary>
        public static bool UpdateMarginWithTieredPromotion(AProgrammingPoints oProgrammingPoints, clsQuotation oQuote,
           ZALDETIA.ApplicationObject.clsApplicationObject AppObject, bool bUseCustomerListPriceCodes, LineItemMasterList oLineItemMasters,
           int iBrandID, bool bNeedToUpdateMarginWithoutTieredPromotion,
           LineItemMasterList oLineItemMastersToUpdateWithoutTieredPromotion)
        {
            // Set only inside the tiered loop; the plain update alone never makes this method
            // return true.
            bool bUpdateMade = false;
            // The plain pass runs before the tiered check because the brand total read below comes
            // from the quote. This way the tiered lookup sees the lines' current margins.
            if (bNeedToUpdateMarginWithoutTieredPromotion)
            {
                foreach (clsLineItemMaster oLineItemMaster in oLineItemMastersToUpdateWithoutTieredPromotion)
                {
                    var oBeforeUpdateMarginParameters = new BeforeUpdateMarginParameters(
                        BeforeUpdateMarginParametersTypes.Normal,
                        oQuote,
                        oLineItemMaster,
                        null,
                        AppObject
                    );
                    oProgrammingPoints.BeforeUpdateMargin(oBeforeUpdateMarginParameters);
                    AppObject.UpdateMarginFromQuote(
                        oLineItemMaster,
                        oQuote,
                        true,
                        bUseCustomerListPriceCodes
                    );
                    var oAfterUpdateMarginParameters = new AfterUpdateMarginParameters(
                        AfterUpdateMarginParametersTypes.Normal,
                        oQuote,
                        oLineItemMaster,
                        null,
                        AppObject
                    );
                    oProgrammingPoints.AfterUpdateMargin(oAfterUpdateMarginParameters);
                }
            }
        
            // If no tiered pricing exists for the brand, the plain margins stay as they are and
            // false is returned.
            var dtpParams = new DoesTieredPricingExistForBrandParameters(oQuote, iBrandID);
            if (oProgrammingPoints.DoesTieredPricingExistForBrand(dtpParams))
            {
                // This overload takes the brand total straight from the quote by brand ID; the
                // single-line overload below builds it from its own line list.
                BrandTotal oBrandTotal = oQuote.GetBrandTotal(iBrandID);
                var gbtpParams = new GetBestTieredPromotionParameters(AppObject, oQuote, iBrandID, oBrandTotal);
                if (oProgrammingPoints.GetBestTieredPromotion(gbtpParams))
                {
                    // Reads the promotion only after GetBestTieredPromotion returned true, which
                    // is the signal that Results holds a usable promotion.
                    var bestTieredPromotion = gbtpParams.Results.BestTieredPromotion;
                    // Price items are built against all of the quote's line masters, not only the
                    // lines being updated, and are keyed by LineItemMasterID.
                    var priceItems = bestTieredPromotion.BuildCustomerPriceItemsForLines(iBrandID, oBrandTotal, oQuote.LineItemMasters);
                    foreach (clsLineItemMaster oLineItemMaster in oLineItemMasters)
                    {
                        CustomerPriceItem priceItem;
                        // A line without its own entry falls back to the promotion itself, which
                        // is assignable to CustomerPriceItem. Every line in the list therefore
                        // gets some tiered price item.
                        if (priceItems.ContainsKey(oLineItemMaster.LineItemMasterID))
                        { priceItem = priceItems[oLineItemMaster.LineItemMasterID]; }
                        else { priceItem = bestTieredPromotion; }
                       
                        // The tiered pass uses the parameter constructors with the extra flags;
                        // the plain pass uses the shorter forms.
                        var oBeforeUpdateMarginParameters = new BeforeUpdateMarginParameters(
                          BeforeUpdateMarginParametersTypes.Normal,
                          oQuote,
                          oLineItemMaster,
                          null,
                          AppObject,
                          false,
                          true
                       );
                        oProgrammingPoints.BeforeUpdateMargin(oBeforeUpdateMarginParameters);
                        AppObject.UpdateMarginFromQuote(
                           oLineItemMaster,
                           oQuote,
                           true,
                           bUseCustomerListPriceCodes,
                           priceItem
                        );
                        var oAfterUpdateMarginParameters = new AfterUpdateMarginParameters(
                           AfterUpdateMarginParametersTypes.Normal,
                            oQuote,
                           oLineItemMaster,
                           null,
                           AppObject,
                           true
                        );
                        oProgrammingPoints.AfterUpdateMargin(oAfterUpdateMarginParameters);
                        // Set per line, so one tiered update is enough for the method to report
                        // success.
                        bUpdateMade = true;
                    }
                }
            }
            // True only when a best tiered promotion was found and the list held at least one
            // line.
            return bUpdateMade;
        }

        /// <summary>
        /// Prices one line, oLim, as if the tiered promotion were worked out from the given lines.
        /// Every line in the list first gets a plain margin update; only oLim then gets the tiered
        /// price item. oLim goes into newLines only when its LineItemMasterID appears in
        /// oLineItemMasters, yet it receives the tiered update either way. Unlike the other
        /// overloads, this one returns nothing.
        /// </summary>
        public static void UpdateMarginWithTieredPromotion(AProgrammingPoints oProgrammingPoints, clsQuotation oQuote,
             ZALDETIA.ApplicationObject.clsApplicationObject AppObject, bool bUseCustomerListPriceCodes, LineItemMasterList oLineItemMasters,
             int iBrandID, clsLineItemMaster oLim)
        {
            #region Update single line line with tiered promotions
            LineItemMasterList newLines = new LineItemMasterList();
            foreach (clsLineItemMaster oLineItemMaster in oLineItemMasters)
            {
                // Lines other than oLim are passed through SmartClone, and that result, not the
                // list entry, gets the plain margin update and joins newLines. The target line
                // itself is matched by ID and used directly.
                var oLineItemMasterToUpdate = oLineItemMaster.LineItemMasterID != oLim.LineItemMasterID ? oLineItemMaster.SmartClone(oLineItemMaster.Number, false, false, false) : oLim;
                newLines.Add(oLineItemMasterToUpdate);

                var oBeforeUpdateMarginParameters = new BeforeUpdateMarginParameters(
                    BeforeUpdateMarginParametersTypes.Normal,
                    oQuote,
                    oLineItemMasterToUpdate,
                    null,
                    AppObject
                );
                oProgrammingPoints.BeforeUpdateMargin(oBeforeUpdateMarginParameters);
                AppObject.UpdateMarginFromQuote(
                    oLineItemMasterToUpdate,
                    oQuote,
                    true,
                    bUseCustomerListPriceCodes
                );
                var oAfterUpdateMarginParameters = new AfterUpdateMarginParameters(
                    AfterUpdateMarginParametersTypes.Normal,
                    oQuote,
                    oLineItemMasterToUpdate,
                    null,
                    AppObject
                );
                oProgrammingPoints.AfterUpdateMargin(oAfterUpdateMarginParameters);
            }
        
            // Same tiered lookup as above, but the brand total and the promotion search both use
            // newLines rather than the quote's lines for the brand.
            var dtpParams = new DoesTieredPricingExistForBrandParameters(oQuote, iBrandID);
            if (oProgrammingPoints.DoesTieredPricingExistForBrand(dtpParams))
            {
                BrandTotal oBrandTotal = oQuote.GetBrandTotal(newLines); // pass in the updated lines
                var gbtpParams = new GetBestTieredPromotionParameters(AppObject, oQuote, iBrandID, oBrandTotal, newLines);
                if (oProgrammingPoints.GetBestTieredPromotion(gbtpParams))
                {
                    var bestTieredPromotion = gbtpParams.Results.BestTieredPromotion;
                    // The price item map is still built from the quote's own line masters, so
                    // oLim's entry is looked up by its ID in that map.
                    var priceItems = bestTieredPromotion.BuildCustomerPriceItemsForLines(iBrandID, oBrandTotal, oQuote.LineItemMasters);
                    CustomerPriceItem priceItem;
                    // If oLim has no entry of its own, the promotion itself is used as its price
                    // item, as in the multi-line overload.
                    if (priceItems.ContainsKey(oLim.LineItemMasterID))
                    { priceItem = priceItems[oLim.LineItemMasterID]; }
                    else { priceItem = bestTieredPromotion; }
                    // Only oLim is priced with the tiered item; the lines in newLines keep just
                    // their plain margin update.
                    var oBeforeUpdateMarginParameters = new BeforeUpdateMarginParameters(
                      BeforeUpdateMarginParametersTypes.Normal,
                      oQuote,
                      oLim,
                      null,
                      AppObject,
                      false,
                      true
                    );
                    oProgrammingPoints.BeforeUpdateMargin(oBeforeUpdateMarginParameters);
                    AppObject.UpdateMarginFromQuote(
                       oLim,
                       oQuote,
                       true,
                       bUseCustomerListPriceCodes,
                       priceItem
                    );
                    var oAfterUpdateMarginParameters = new AfterUpdateMarginParameters(
                       AfterUpdateMarginParametersTypes.Normal,
                        oQuote,
                       oLim,
                       null,
                       AppObject,
                       true
                    );
                    oProgrammingPoints.AfterUpdateMargin(oAfterUpdateMarginParameters);
                }
            }
            #endregion Update single line line with tiered promotions
        }

        #endregion UpdateMarginWithTieredPromotion Overrides

        /// <summary>
        /// Reprices every eligible line with the customer discount, updates its margin, then runs
        /// the tiered pass over all brands. Returns true when the quote's status allowed repricing.
        /// Returns false, changing nothing, for a null quote or a status the condition rejects.
        /// </summary>
        public static bool UpdatePricing(clsQuotation quote, float customerDiscount, ZALDETIA.ApplicationObject.clsApplicationObject appObject,  AProgrammingPoints programmingPoints)
        {
            // Short-circuits to false for a null quote, so UseCustomerListPriceCodes is never
            // called with a missing ClientID.
            bool bUseCustomerListPriceCodes = quote != null && appObject.UseCustomerListPriceCodes(quote.ClientID);
            #region Call Old Paradigm
            if (quote != null)
            {
                // Gate on quote status: open quotes qualify, and ordered quotes need the user's
                // ReOrderQuote security right. Certified and wholesale quotes are tested in the
                // inner group.
                if (quote.Status == QuoteStatus.None
                    || (quote.Status == QuoteStatus.Ordered
                        && appObject.User.ValidateSecurity("ReOrderQuote")
                    || (quote.Status == QuoteStatus.Certified
                        || quote.Status == QuoteStatus.quoteWholesale
                        || quote.Status == QuoteStatus.Certified
                        && appObject.AppConfig.UpdateCertifedPricing)))
                {
                    for (int intCounter = 0; intCounter < quote.LineItemMasters.Count; intCounter++)
                    {
                        clsLineItemMaster objLim = (clsLineItemMaster)quote.LineItemMasters[intCounter];
                        #region 2856
                        // Contract adjustment lines and return lines keep their prices and margins
                        // untouched.
                        if (!objLim.ContractAdjustment && objLim.ReturnLIM == ReturnLIMTypes.None)
                        {
                            if (!objLim.IsDealerVendorLine || objLim.VendorIndependentPricing)
                            {
                                // The price is updated before the margin so the margin is worked
                                // out from the newly discounted price.
                                Pricing.UpdatePricing(objLim, customerDiscount, appObject.AppConfig.DiscountUserEnteredParts);
                                ///11268
                                var oBeforeUpdateMarginParameters = new BeforeUpdateMarginParameters(
                                    BeforeUpdateMarginParametersTypes.Normal,
                                    quote,
                                    objLim,
                                    null,
                                    appObject
                                );
                                programmingPoints.BeforeUpdateMargin(oBeforeUpdateMarginParameters);
                                appObject.UpdateMarginFromQuote(
                                    objLim,
                                    quote,
                                    true,
                                    bUseCustomerListPriceCodes
                                );
                                var oAfterUpdateMarginParameters = new AfterUpdateMarginParameters(
                                    AfterUpdateMarginParametersTypes.Normal,
                                    quote,
                                    objLim,
                                    null,
                                    appObject
                                );
                                programmingPoints.AfterUpdateMargin(oAfterUpdateMarginParameters);
                            }
                        }
                        #endregion
                    }
                    // The tiered pass runs only after every line has its plain margin, because it
                    // overwrites those margins for brands that have a tiered promotion.
                    UpdateMarginWithTieredPromotion(programmingPoints, quote, appObject, bUseCustomerListPriceCodes);
                    return true;
                }
            }
            #endregion Call Old Paradigm
            return false;
        }

        /// <summary>
        /// Like UpdatePricing, but with no status check, and it writes each changed line back to
        /// the quote through EditLineItemMaster. It treats customerDiscount as optional: with no
        /// discount, lines get only a margin update. Does nothing for a null quote.
        /// </summary>
        public static void UpdateQuotePricing(clsQuotation quote, float customerDiscount, ZALDETIA.ApplicationObject.clsApplicationObject appObject, AProgrammingPoints programmingPoints)
        {
            #region Call Old Paradigm
            if (quote != null)
            {
                // -1 or below means no quote discount was supplied. For example, customerDiscount
                // -1 gives false here, so template lines stay eligible and Pricing.UpdatePricing
                // is skipped.
                bool quoteDiscountPresent = customerDiscount > -1;
                bool bUseCustomerListPriceCodes = appObject.UseCustomerListPriceCodes(quote.ClientID);
                for (int intCounter = 0; intCounter < quote.LineItemMasters.Count; intCounter++)
                {
                    var objLim = quote.LineItemMasters[intCounter];
                    // Same eligibility rules as the other repricing loops: no contract
                    // adjustments, no return lines, and dealer vendor lines only with
                    // vendor-independent pricing.
                    bool toBeUpdated = !objLim.ContractAdjustment && objLim.ReturnLIM == ReturnLIMTypes.None && (!objLim.IsDealerVendorLine || objLim.VendorIndependentPricing);
                    if (quoteDiscountPresent)
                    {
                        // When a quote discount is being applied, lines that came from a quote
                        // template are left out entirely, price and margin alike.
                        toBeUpdated = toBeUpdated && !objLim.isFromQuoteTemplate;
                    }

                    if (toBeUpdated)
                    {
                        // The discount is applied only when one was supplied; otherwise the line's
                        // current price is kept and only its margin is recalculated.
                        if (quoteDiscountPresent)
                        {
                            Pricing.UpdatePricing(objLim, customerDiscount, appObject.AppConfig.DiscountUserEnteredParts);
                        }
                        #region 11270
                        var oBeforeUpdateMarginParameters = new BeforeUpdateMarginParameters(
                            BeforeUpdateMarginParametersTypes.Normal,
                            quote,
                            objLim,
                            null,
                            appObject
                        );
                        programmingPoints.BeforeUpdateMargin(oBeforeUpdateMarginParameters);

                        appObject.UpdateMarginFromQuote(
                            objLim,
                            quote,
                            true,
                            bUseCustomerListPriceCodes
                        );
                        var oAfterUpdateMarginParameters = new AfterUpdateMarginParameters(
                            AfterUpdateMarginParametersTypes.Normal,
                            quote,
                            objLim,
                            null,
                            appObject
                        );
                        programmingPoints.AfterUpdateMargin(oAfterUpdateMarginParameters);
                        #endregion
                        // Writes the updated line back to the quote after both the price and the
                        // margin changed. Skipped lines are not written.
                        quote.EditLineItemMaster(objLim);
                    }
                }
                // The tiered pass runs after the loop, over every brand, including brands whose
                // lines were all skipped above.
                UpdateMarginWithTieredPromotion(programmingPoints, quote, appObject, bUseCustomerListPriceCodes);
            }
            #endregion Call Old Paradigm
        }

        /// <summary>
        /// Recalculates margins without touching prices: per-line margins first, then the tiered
        /// pass, then setup charges. quote must not be null; it is used without a check.
        /// skipPreferencesCheck leaves line items without margin preferences as they are.
        /// excludeSetupCharges leaves setup charge margins unchanged.
        /// </summary>
        public static void UpdateMargin(clsQuotation quote, ZALDETIA.ApplicationObject.clsApplicationObject appObject, AProgrammingPoints programmingPoints, bool skipPreferencesCheck = false, bool excludeSetupCharges = false)
        {
            #region Call Old Paradigm
            // quote.ClientID is read here with no null check, so a null quote throws at this
            // point.
            bool bUseCustomerListPriceCodes = appObject.UseCustomerListPriceCodes(quote.ClientID);
            #region Update margins from general quote

            for (int intCounter = 0; intCounter < quote.LineItemMasters.Count; intCounter++)
            {
                var objLim = quote.LineItemMasters[intCounter];

                // Margin preferences are filled in on every line item that lacks them, including
                // items on ineligible lines, before any margin is computed from them.
                if(!skipPreferencesCheck)
                {
                    foreach (clsLineItem objLineItem in objLim.LineItems)
                    {
                        if (!objLineItem.MarginPreferencesSet)
                        {
                            WeltaRia.PricingShared.SetMarginPreferences(quote, objLineItem, true, appObject, objLim.BrandID);
                        }
                    }
                }

                if (!objLim.ContractAdjustment && objLim.ReturnLIM == ReturnLIMTypes.None)
                {
                    if (!objLim.IsDealerVendorLine || objLim.VendorIndependentPricing)
                    {
                        var oBeforeUpdateMarginParameters = new BeforeUpdateMarginParameters(
                            BeforeUpdateMarginParametersTypes.Normal,
                            quote,
                            objLim,
                            null,
                            appObject
                        );
                        programmingPoints.BeforeUpdateMargin(oBeforeUpdateMarginParameters);
                        appObject.UpdateMarginFromQuote(
                            objLim,
                            quote,
                            true,
                            bUseCustomerListPriceCodes
                        );
                        var oAfterUpdateMarginParameters = new AfterUpdateMarginParameters(
                            AfterUpdateMarginParametersTypes.Normal,
                            quote,
                            objLim,
                            null,
                            appObject
                        );
                        programmingPoints.AfterUpdateMargin(oAfterUpdateMarginParameters);
                    }
                }
            }
            #endregion

            // Runs after every line's plain margin is in place so that tiered promotions overwrite
            // them where they apply.
            UpdateMarginWithTieredPromotion(programmingPoints, quote, appObject, bUseCustomerListPriceCodes);

            // Setup charges are handled after the tiered pass; no programming point hooks wrap
            // their margin updates.
            if (!excludeSetupCharges)
            {

                #region Update margins on setup charges section

                foreach (SetupCharge objSetupCharge in quote.SetupCharges)
                {
                  // The overload for setup charges passes null for the line master and false for
                  // one flag that the line master calls pass as true.
                  appObject.UpdateMarginFromQuote(null, objSetupCharge, quote, true, false, bUseCustomerListPriceCodes);
                }
                #endregion
            }

            #endregion Call Old Paradigm
        }

        /// <summary>
        /// Brings quote-level figures back in line after lines were added, changed or removed. The
        /// order matters: the token is refreshed, then setup charges are recalculated, then the two
        /// programming point setup charge steps run, and totals are processed last so they include
        /// every charge.
        /// </summary>
        public static void UpdateQuoteAfterLineChanges(clsQuotation quote, float customerDiscount, ZALDETIA.ApplicationObject.clsApplicationObject appObject, AProgrammingPoints programmingPoints)
        {

            // Refreshed first, before any charge or total is recalculated.
            quote.UpdateQuoteToken();
            //10712
            QuoteBasedPricing.CalculateSetupCharges(quote, customerDiscount, appObject, programmingPoints);

            // These client markup and custom setup charge steps run after the base setup charges
            // are calculated, so they work on the new charge list.
            programmingPoints.CalculateQuoteClientMarkupSetupCharge(quote, appObject, null);
            programmingPoints.CalculatePKCustomSetupCharge(quote, appObject);
            var oQPP = appObject.GetQuotePricingParams(quote);
            // Totals are processed last with pricing parameters taken from the application object
            // for this quote.
            Pricing.ProcessQuoteTotals(quote, oQPP);
        }

        #region SetInitialValuesFromDefaults
        /// <summary>
        /// Gets default markup type from client or two step company
        /// </summary>
        /// <param name="clientId"></param>
        /// <returns></returns>
        public static MarkupTypes GetNewQuoteMarkupType(Guid clientId, ZALDETIA.ApplicationObject.clsApplicationObject appObject)
        {
            // The client's own markup type is the default and is returned unchanged unless the
            // two-step company rules below override it.
            var markupType = appObject.DataAccess.GetClientMarkupType(clientId);

            // Either of the two security rights marks the user as two-step.
            bool isTwoStepUser = appObject.User.ValidateSecurity("TwoStepUser")
                                 || appObject.User.ValidateSecurity("TwoStep");

            Guid defaultCompanyID = appObject.DataAccess.GetDefaultTwoStepCompanyID(appObject.User.UserID, isTwoStepUser, clientId);

            // Overrides only when the user is two-step, the configuration enables two-step company
            // pricing fields, and a default company was found, that is, its ID is not Guid.Empty.
            if (isTwoStepUser && appObject.AppConfig.EnableTwoStepCompanyPricingFields && defaultCompanyID != Guid.Empty)
            {
                var twoStepCompanyMarkupTypes = appObject.DataAccess.GetTwoStepCompanyMarkupType(defaultCompanyID);

                // TwoStepCompanyDefault, and any value other than the two specific ones, keeps the
                // client's markup type. MarkupSpecific and MarginSpecific replace it.
                if (twoStepCompanyMarkupTypes != TwoStepCompanyMarkupTypes.TwoStepCompanyDefault)
                {
                    if (twoStepCompanyMarkupTypes == TwoStepCompanyMarkupTypes.TwoStepCompanyMarkupSpecific)
                    {
                        markupType = MarkupTypes.MarkupSpecific;
                    }
                    else if (twoStepCompanyMarkupTypes == TwoStepCompanyMarkupTypes.TwoStepCompanyMarginSpecific)
                        markupType = MarkupTypes.MarginSpecific;
                }
            }

            return markupType;
        }

        public static void SetDefaultCurrencyForQuote(clsQuotation quote, ZALDETIA.ApplicationObject.clsApplicationObject appObject)
        {
            // Only update the currency if we are using mulitple currencies
            if (appObject.AppConfig.UseMultipleCurrencies)
            {
                // If this person is a manufacturer they don't have a localdataaccess
                if (appObject.User.Manufacturer || appObject.LocalDataAccess == null)
                {
                    // Used when the user is a manufacturer or when no local data access exists;
                    // the currency comes from the remote client record.
                    quote.CurrencyID = appObject.RemoteDataAccessSQL.GetClientData(quote.ClientID).CurrencyID;
                }
                else
                {
                    // Get the currency that the client stores in the local database
                    Int32 intClientCurrencyID = 0;

                    // If the local field is missing or not an integer, TryParse fails and leaves
                    // 0, so the quote's CurrencyID becomes 0.
                    Int32.TryParse(
                        appObject.LocalDataAccess
                        .GetClientFieldAsString(quote.ClientID, "CurrencyID"), out intClientCurrencyID);

                    quote.CurrencyID = intClientCurrencyID;
                }
            }
        }

        /// <summary>
        /// Passes 0 as the current price book ID, so the quote's existing price book is not offered
        /// as the current one.
        /// </summary>
        public static void SetDefaultPriceBookForQuote(clsQuotation quote, ZALDETIA.ApplicationObject.clsApplicationObject appObject, AProgrammingPoints programmingPoints)
        {
            UpdatePriceBookForQuote(quote, appObject, programmingPoints, 0, quote.ClientID);
        }

        /// <summary>
        /// This will update the quote's price book from the appObject.DataAccess.GetClientPriceBookID call
        /// </summary>
        /// <param name="quote"></param>
        /// <param name="currentPriceBookID"></param>
        public static void UpdatePriceBookForQuote(clsQuotation quote, ZALDETIA.ApplicationObject.clsApplicationObject appObject, AProgrammingPoints programmingPoints, int currentPriceBookID, Guid clientId)
        {
            // The effective date comes from the programming points, so the price book chosen can
            // depend on the quote's dates as they define them.
            DateTime priceBookEffectiveDate = programmingPoints.GetPriceBookEffectiveDate(new GetPriceBookEffectiveDateParams(appObject, quote, false));
            WeltaRia.PricingShared.UpdatePriceBook(currentPriceBookID, quote, appObject, clientId, priceBookEffectiveDate); ;
        }
        #endregion

        #region Taxes

        /// <summary>
        /// This goes through and will update the taxes on a quote.  If the client goes from PA to say TN though,
        /// then the taxes need to be changed as well to the new code.
        /// </summary>
        /// <param name="newTaxCode"></param>
        /// <param name="newTax1"></param>
        /// <param name="newTax2"></param>
        /// <param name="quote"></param>
        public static bool UpdateTaxesFromTaxCode(clsQuotation quote, ClientTaxCode newTaxCode, double newTax1, double newTax2, clsApplicationConfiguration appConfig, bool forceRefresh)
        {
            // Collects whether any line, setup charge or quote tax value changed, by OR-ing each
            // step's result. The caller can use it to decide whether to reprice or save.
            bool updatedTaxPortions = false;

            // A null appConfig turns every flag off and sets vendor-independent pricing changes to
            // Never, so the quote is then treated as a non-dealer system.
            bool dealerSystem = appConfig != null && (appConfig.DealerSystem || appConfig.UseCustomerPriceForTaxCodes);
            bool installationLinesEnabled = appConfig != null && appConfig.InstallationLinesEnabled;
            bool serviceOrderEnabled = appConfig != null && appConfig.ServiceOrderEnabled;
            bool applyDealerTaxToServiceOrderLines = appConfig != null && appConfig.ApplyDealerTaxToServiceOrderLines;
            bool disableUpdateNewTaxCodeRatesToQuote = appConfig != null && appConfig.DisableUpdateNewTaxCodeRatesToQuote;
            AllowVendorIndependentPricingChanges allowVendorIndependentPricingChanges = appConfig != null ? appConfig.AllowVendorIndependentPricingChanges : AllowVendorIndependentPricingChanges.Never;
   
            var taxFieldTypeValues = new List<KeyValuePair<TaxFieldTypes, double>>();

            // A null tax code is stored as ID 0, so clearing the tax code on a quote that has one
            // counts as a change.
            int taxCode = newTaxCode == null ? 0 : newTaxCode.ID;
            // True only when the tax code ID differs or forceRefresh is set. Every tax-code-driven
            // step below is gated on it.
            bool changeTaxCode = false;
            // Set the tax code
            if (quote.ClientTaxCodeID != taxCode || forceRefresh)
            {
                // Vendor-independent pricing is re-evaluated on every line whenever the tax code
                // changes, unless the setting is Never.
                changeTaxCode = true;
                quote.ClientTaxCodeID = taxCode;
                if (allowVendorIndependentPricingChanges != AllowVendorIndependentPricingChanges.Never)
                {
                    foreach (clsLineItemMaster lim in quote.LineItemMasters)
                    {
                        // |= runs SetVendorIndependentPricing on every line even after an earlier
                        // line already reported a change.
                        updatedTaxPortions |= lim.SetVendorIndependentPricing(allowVendorIndependentPricingChanges);
                    }
                }
            }

            // Dealer systems, or systems that use customer price for tax codes, store the new
            // rates as customer taxes and in the quote preferences. Other systems store them as
            // dealer taxes in Tax3 and Tax4.
            if (dealerSystem)
            {
                // In this branch nothing happens unless the tax code changed, even if newTax1 or
                // newTax2 differ from the stored values.
                if (changeTaxCode)
                {
                    // Both customer tax fields are always sent together in this branch.
                    taxFieldTypeValues.Add(new KeyValuePair<TaxFieldTypes,double>(TaxFieldTypes.CustomerTax1, newTax1));
                    taxFieldTypeValues.Add(new KeyValuePair<TaxFieldTypes, double>(TaxFieldTypes.CustomerTax2, newTax2));
                    updatedTaxPortions |= Pricing.UpdateTaxes(taxFieldTypeValues, false, quote, Guid.Empty, taxCode, installationLinesEnabled, serviceOrderEnabled,
                        appConfig.AutoUpdateInstalltionLineTaxes, applyDealerTaxToServiceOrderLines, disableUpdateNewTaxCodeRatesToQuote);
                    // Each setup charge gets the same customer tax values; the non-short-circuit |
                    // makes sure every charge is updated.
                    foreach (SetupCharge setupCharges in quote.SetupCharges)
                    {
                        updatedTaxPortions = updatedTaxPortions | Pricing.UpdateTaxField(taxFieldTypeValues, setupCharges, false);
                    }
                    // Set the preferences
                    quote.Preferences = clsQuotation.GeneratePreferencesXML(
                        quote.ConfiguratorPreferences,
                        quote.MarginAmtPreference,
                        quote.MarginPctPreference,
                        newTax1,
                        newTax2,
                        quote.FreightPctPreference,
                        quote.FreightAmtPreference,
                        quote.LaborAmtPreference,
                        quote.LaborPctPreference,
                        quote.FreightTaxablePreference,
                        quote.LaborTaxablePreference,
                        quote.DisclaimerPreference,
                        quote.TwoStepMarginAmtPreference,
                        quote.TwoStepMarginPctPreference,
                        quote.DiscountCodePreferences,
                        quote.CustomerListPriceCodePreferences,
                        quote.CPCMarginAmtPreference,
                        quote.CPCMarginPctPreference,
                        quote.TouchTimePreferences,
                        quote.MarkupTypeFromDealerPoint,
                        null
                    );
                }
            }
            else
            {
                // Dealer taxable flags on lines and setup charges follow the tax code, so they are
                // only copied when the tax code changed.
                if (changeTaxCode)
                {
                    // Both copies always run because |= on bool does not short-circuit.
                    updatedTaxPortions |= Pricing.CopyDealerChargesTaxableAllLines(quote, newTaxCode);
                    updatedTaxPortions |= quote.SetupCharges.SetDealerPricingInfoFromTaxCode(newTaxCode);
                }
                // Set the taxes on the LineItemMasters
                bool updatedTaxes = false;
                // Only the dealer tax that actually changed is queued, unless the tax code
                // changed, in which case both are. Example: same tax code, Tax3 equals newTax1 and
                // Tax4 differs, so only DealerTax2 is sent on.
                if ((quote.Tax3 != newTax1) || changeTaxCode)
                {
                    quote.Tax3 = newTax1;
                    taxFieldTypeValues.Add(new KeyValuePair<TaxFieldTypes, double>(TaxFieldTypes.DealerTax1, quote.Tax3));
                    updatedTaxes = true;
                }
                // Same rule for the second dealer tax, stored in Tax4.
                if ((quote.Tax4 != newTax2) || changeTaxCode)
                {
                    quote.Tax4 = newTax2;
                    taxFieldTypeValues.Add(new KeyValuePair<TaxFieldTypes, double>(TaxFieldTypes.DealerTax2, quote.Tax4));
                    updatedTaxes = true;
                }

                // Lines and setup charges are updated only when at least one dealer tax was
                // queued, so an unchanged code and unchanged rates leave the quote alone.
                if (updatedTaxes)
                {
                    updatedTaxPortions |= Pricing.UpdateTaxes(taxFieldTypeValues, false, quote, Guid.Empty, taxCode, installationLinesEnabled, serviceOrderEnabled,
                        appConfig.AutoUpdateInstalltionLineTaxes, applyDealerTaxToServiceOrderLines, disableUpdateNewTaxCodeRatesToQuote);
                    // Setup charges get only the dealer tax fields that were queued, each read
                    // from the value just stored on the quote.
                    foreach (KeyValuePair<TaxFieldTypes, double> taxFieldValue in taxFieldTypeValues)
                    {
                        if(taxFieldValue.Key == TaxFieldTypes.DealerTax1)
                        {
                            updatedTaxPortions |= quote.SetupCharges.SetDealerTax1(quote.Tax3);
                        }
                        else if (taxFieldValue.Key == TaxFieldTypes.DealerTax2)
                        {
                            updatedTaxPortions |= quote.SetupCharges.SetDealerTax2(quote.Tax4);
                        }
                    }
                }
            }
            // False when the tax code and rates were already current and no line or setup charge
            // reported a change.
            return updatedTaxPortions;
        }
        #endregion

        #region CommonMethods        

        public static bool CanUpdateQuoteDiscount(float quoteDiscountValue, clsQuotation quote, ZALDETIA.ApplicationObject.clsApplicationObject appObject)
        {
            return CanUpdateQuoteDiscount(quoteDiscountValue, quote, appObject, appObject.User.ValidateSecurity("ReOrderQuote"));
        }

        public static bool CanUpdateQuoteDiscount(float quoteDiscountValue, clsQuotation quote, ZALDETIA.ApplicationObject.clsApplicationObject appObject, bool reorderAllowed)
        {
            // Open quotes always qualify. Ordered quotes need reorderAllowed, and certified quotes
            // need UpdateCertifedPricing.
            bool quoteTypeAllowsUpdateOfUnitNet = (quote.Status == QuoteStatus.None
                    || (quote.Status == QuoteStatus.Ordered)
                        && reorderAllowed)
                        || (quote.Status == QuoteStatus.Certified
                            && appObject.AppConfig.UpdateCertifedPricing);

            // -1 means the discount was not changed, so such a call is always refused whatever the
            // status. For example, a discount of 5 on an ordered quote with reorderAllowed false
            // gives false.
            bool quoteHasChanged = quoteDiscountValue != -1;

            return quoteHasChanged && quoteTypeAllowsUpdateOfUnitNet;
        }

        /// <summary>
        /// Undoes a dealer markup whose overridden discount was removed, then reapplies the dealer
        /// price with the quote discount when CanUpdateQuoteDiscount allows it. Returns true if
        /// either step changed the line.
        /// </summary>
        public static bool UpdateDealerPriceAfterEditingPriceMods(clsLineItem lineItem, clsQuotation quote, ZALDETIA.ApplicationObject.clsApplicationObject appObject, float? quoteDiscountValue = null)
        {
            bool updatedInCase = false;

            // Runs only when the line is flagged as overriding the dealer discount but no
            // overridden discount remains in its Discounts.
            if (lineItem.OverrideDealerDiscount == true && Pricing.FindOverriddenDiscount(lineItem.Discounts) == null)
            {
                // If the overridden discount was deleted, remove the dealer's price modifier
                if (quote.MarkupType == MarkupTypes.MarkupSpecific)
                    // dealer price = (unit cost - dealer markup amt)/ (1 + dealer markup pct)
                    lineItem.DealerPrice = (lineItem.DealerPrice - lineItem.DealerMarkupAmt) / (1 + lineItem.DealerMarkupPct);
                else // .MarginSpecific
                    // dealer price = (unit cost + dealer markup amt) / (1 - dealer margin pct)
                    lineItem.DealerPrice = (lineItem.DealerPrice + lineItem.DealerMarkupAmt) / (1 - lineItem.DealerMarkupPct);
                // The markup is cleared only after the price has been reversed, because the
                // reversal uses these values. Example for MarkupSpecific: DealerPrice 115, amount
                // 5, pct 0.1 gives (115 - 5) / 1.1 = 100. For MarginSpecific: DealerPrice 70,
                // amount 10, pct 0.2 gives (70 + 10) / 0.8 = 100.
                lineItem.DealerMarkupPct = 0;
                lineItem.DealerMarkupAmt = 0;
                lineItem.OverrideDealerDiscount = false;

                updatedInCase = true;
            }

            // A null quoteDiscountValue becomes -1, which CanUpdateQuoteDiscount always treats as
            // unchanged.
            bool canUpdateDiscount = CanUpdateQuoteDiscount(quoteDiscountValue??-1, quote, appObject);

            // UpdateDealerPrice is written before || so it always runs; with updatedInCase first,
            // a true value from the reversal above would skip it.
            updatedInCase =
                Pricing.UpdateDealerPrice(lineItem, quoteDiscountValue ?? -1, canUpdateDiscount, appObject.AppConfig.DiscountUserEnteredParts) || updatedInCase;

            return updatedInCase;
        }
        #endregion
    }
}
