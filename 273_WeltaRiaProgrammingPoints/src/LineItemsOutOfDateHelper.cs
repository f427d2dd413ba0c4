/*
 * Decides whether the line item masters of a quote need updating. It checks locale, last pricing
 * update, stock unit versions and effective dates, product knowledge versions and client discount
 * date ranges. CheckLIMOutOfDate takes the outputs of the two Fetch methods as parameters and
 * looks at one line item master per call. Findings pile up in the shared LineItemsOutOfDateInfo as
 * OR'd reason flags and skipped-line messages. They also go into ref flags and an
 * earliest-timestamp value that carry over between calls. A caller-owned brand-to-version
 * dictionary caches the latest product knowledge versions across lines.
 */
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.StockUnitDataAccess;
using System;
using System.Collections.Generic;
using System.Globalization;

namespace WeltaRia.ProgrammingPoints
{
    public static class LineItemsOutOfDateHelper
    {
        /// <summary>
        /// Prefers the local data access when one is attached; only the local call takes a second
        /// argument, passed as false here.
        /// </summary>
        public static ConfiguratorStructList FetchLIMOutOfDateConfiguratorData(clsApplicationObject oAppObject, bool AllowTestPK)
        {
            ConfiguratorStructList ConfiguratorData;
            if (oAppObject.LocalDataAccess != null)
            {
                ConfiguratorData = oAppObject.LocalDataAccess.GetAllConfigurators(AllowTestPK, false);
            }
            else
            {
                ConfiguratorData = oAppObject.DataAccess.GetAllConfigurators(AllowTestPK);
            }
            return ConfiguratorData;
        }

        /// <summary>
        /// Every output starts at a value that turns its check off: no timestamp check,
        /// DateTime.MinValue, no discount check and an empty dictionary. They are filled only when
        /// pricing is checked at order time and the location is Order, Certify, Unknown or
        /// LoadTouchQuoteForWindows.
        /// </summary>
        public static void FetchLIMOutOfDateQuoteLevelDiscountData(clsApplicationObject oAppObject, clsQuotation oQuote, UpdateLocations Location, out bool bCheckLastModificationTimeStamp, out DateTime dtLastPricingUpdate, out bool checkLineItemsForDiscountChanges, out Dictionary<string, List<ClientDiscountEffectiveDate>> discountsForQuotesClient)
        {
            dtLastPricingUpdate = DateTime.MinValue;
            bCheckLastModificationTimeStamp = false;
            checkLineItemsForDiscountChanges = false;
            discountsForQuotesClient = new Dictionary<string, List<ClientDiscountEffectiveDate>>();

            if (oAppObject.AppConfig.CheckPricingAtOrderTime)
            {
                if (Location == UpdateLocations.Order || Location == UpdateLocations.Certify || Location == UpdateLocations.Unknown || Location == UpdateLocations.LoadTouchQuoteForWindows)
                {
                    string sLastPricingUpdate = oAppObject.DataAccess.GetClientFieldAsString(oQuote.ClientID, "LastPricingUpdate");
                    // An empty client field leaves the timestamp check off. If TryParse fails, it
                    // writes default(DateTime), which equals DateTime.MinValue, and the check also
                    // stays off.
                    if (sLastPricingUpdate.Length > 0)
                    {
                        if (DateTime.TryParse(sLastPricingUpdate, out dtLastPricingUpdate))
                        {
                            bCheckLastModificationTimeStamp = true;
                        }
                    }

                    discountsForQuotesClient = oAppObject.DataAccess.GetClientDiscountEffectiveDates(oQuote.ClientID);
                    // The discount check turns on only when the client has at least one discount
                    // with effective dates.
                    checkLineItemsForDiscountChanges = discountsForQuotesClient.Count > 0;
                }
            }
        }

        #region CheckLIMOutOfDate

        /// <summary>
        /// Looks at one line item master and ORs any reasons found into LineItemsOutOfDateInfo,
        /// setting AnyLineOutOfDate for each. AnySKUOutOfDate and
        /// dtEarliestLastPKModificationTimeStamp are shared over a run of calls. Once any line sets
        /// the SKU flag, later lines skip their stock unit checks. The timestamp keeps the smallest
        /// non-MinValue LastPKModification seen so far.
        /// </summary>
        public static void CheckLIMOutOfDate(clsLineItemMaster lim, LineItemsOutOfDateInfo LineItemsOutOfDateInfo, ConfiguratorStructList configurators, Dictionary<int, int> dBrandIDtoLatestPKVersionCache, IStockUnitDataAccess oSKUDataAccess, DateTime dtQuoteEffective, bool bCheckLastModificationTimeStamp, DateTime dtLastPricingUpdate, bool checkLineItemsForDiscountChanges, Dictionary<string, List<ClientDiscountEffectiveDate>> discountsForQuotesClient, ref bool AnyLineOutOfDate, ref bool AnySKUOutOfDate, ref DateTime dtEarliestLastPKModificationTimeStamp)
        {
            var CheckMinVersionOnly = LineItemsOutOfDateInfo.CheckMinVersionOnly;
            var Quote = LineItemsOutOfDateInfo.Quote;
            var AppObject = LineItemsOutOfDateInfo.AppObject;
            var Location = LineItemsOutOfDateInfo.Location;

            // This runs before the skip rules, so even a locked or vendor line can be flagged for
            // a locale change.
            if (LinePKCultureIsOutOfDate(LineItemsOutOfDateInfo.AppObject, lim.PKCultureID) || LinePKCultureIsOutOfDate(LineItemsOutOfDateInfo.AppObject, lim.TouchQuote.AssessmentPKCultureID))
            {
                LineItemsOutOfDateInfo.OutOfDateReason |= LineItemsOutOfDateReason.LocaleOutOfDate;
                AnyLineOutOfDate = true;
            }

            // The first matching rule wins. A skipped line gets no further checks, and its reason
            // is recorded at the end.
            string sLineOutOfDateSkipReason = string.Empty;
            if (lim.IsLocked)
            {
                sLineOutOfDateSkipReason = AProgrammingPointsResources.Strings.OutOfDateCheckSkippedLineLocked;
            }
            else if (lim.MissingPK)
            {
                sLineOutOfDateSkipReason = AProgrammingPointsResources.Strings.OutOfDateCheckSkippedMissingPK;
            }
            else if (!LineItemsOutOfDateInfo.AppObject.AppConfig.AllowUpdatePKOnSpecialOrderApprovedLines
                && AProgrammingPoints.LineItemEngineeringComplete(lim, LineItemsOutOfDateInfo.AppObject))
            {
                sLineOutOfDateSkipReason = AProgrammingPointsResources.Strings.OutOfDateCheckSkippedApprovedSpecialOrder;
            }
            else if (lim.IsDealerVendorLine)
            {
                sLineOutOfDateSkipReason = AProgrammingPointsResources.Strings.OutOfDateCheckSkippedVendorLine;
            }
            else if (configurators.Count > 0)
            {
                if (bCheckLastModificationTimeStamp)
                {
                    if (lim.LastPKModification != DateTime.MinValue)
                    {
                        // MinValue stands for "nothing recorded yet". Example: lines modified on
                        // day 5 then day 3 leave day 3; a later line on day 4 does not replace it.
                        if (dtEarliestLastPKModificationTimeStamp == DateTime.MinValue
                            || lim.LastPKModification < dtEarliestLastPKModificationTimeStamp)
                        {
                            dtEarliestLastPKModificationTimeStamp = lim.LastPKModification;
                        }

                        // A line whose product knowledge was last applied before the client's last
                        // pricing update is stale on price. Lines with no modification time are
                        // not checked.
                        if (lim.LastPKModification.CompareTo(dtLastPricingUpdate) < 0)
                        {
                            LineItemsOutOfDateInfo.OutOfDateReason |= LineItemsOutOfDateReason.PricingOutOfDate;
                            AnyLineOutOfDate = true;
                        }
                    }
                }

                // Loading a quote and data point updates skip both stock unit checks below.
                if (Location != UpdateLocations.LoadQuote
                    && Location != UpdateLocations.UpdateDP) //DP Changes should not change stock unit
                {
                    // See if the SKU is changed on the line or the ClientStockUnit has gone out of date.
                    if (!AnySKUOutOfDate && lim.ClientSKU != null)
                    {
                        // The client stock unit is stale either when its version has moved past
                        // the one stored on the line, or when it is no longer effective on the
                        // quote's effective date.
                        if (lim.ClientSKUVersion < lim.ClientSKU.Version)
                        {
                            LineItemsOutOfDateInfo.OutOfDateReason |= LineItemsOutOfDateReason.ClientStockUnitOutOfDate;
                            AnySKUOutOfDate = true;
                            AnyLineOutOfDate = true;
                        }
                        else if (!oSKUDataAccess.IsStockUnitEffective(lim.ClientSKUID, lim.BrandID, dtQuoteEffective))
                        {
                            LineItemsOutOfDateInfo.OutOfDateReason |= LineItemsOutOfDateReason.ClientStockUnitOutOfDate;
                            AnySKUOutOfDate = true;
                            AnyLineOutOfDate = true;
                        }
                    }

                    // See if the SKU is changed for one of the line items or that one of the ClientStockUnits for the line items has gone out of date.
                    foreach (clsLineItem li in lim.LineItems)
                    {
                        // Canceled line items are ignored, and the loop does no more checks once
                        // any SKU has been found out of date.
                        if (!AnySKUOutOfDate && li.Canceled == CanceledStatus.False && li.ClientSKU != null)
                        {
                            if (li.ClientSKUVersion < li.ClientSKU.Version)
                            {
                                LineItemsOutOfDateInfo.OutOfDateReason |= LineItemsOutOfDateReason.ClientStockUnitOutOfDate;
                                AnySKUOutOfDate = true;
                                AnyLineOutOfDate = true;
                            }
                            else if (lim.LastPKModification != DateTime.MinValue)
                            {
                                // Pricing between two dates is compared only when the last
                                // modification date falls before the quote's effective date; a
                                // line modified on or after that date is taken as current.
                                if (lim.LastPKModification.Date < dtQuoteEffective)
                                {
                                    if (!oSKUDataAccess.DatesHaveSamePricing(li.ClientSKUID, lim.BrandID, Quote.ClientID, lim.LastPKModification.Date, dtQuoteEffective))
                                    {
                                        LineItemsOutOfDateInfo.OutOfDateReason |= LineItemsOutOfDateReason.ClientStockUnitOutOfDate;
                                        AnySKUOutOfDate = true;
                                        AnyLineOutOfDate = true;
                                    }
                                }
                            }
                        }
                    }
                }

                // Check product knowledge, edit the old configurator program to only return a 
                // certain configuratorType, and get configuratorID from LIM
                Guid ConfiguratorID;
                // Only configurators whose ID matches this line's configurator ID are looked at;
                // the rest of the list is passed over.
                ConfiguratorID = lim.GetConfiguratorIDForUpdates();

                foreach (ConfiguratorStruct cs in configurators)
                {
                    if (cs.ConfiguratorID == ConfiguratorID
                        && cs.ConfiguratorType == (int)ConfiguratorTypes.WindowAndDoor)
                    {
                        // Checked for every matching window-and-door configurator, independent of
                        // the version checks below.
                        if (AProgrammingPoints.NewCentralizedProductFilterRuleVersionForBrand(AppObject, lim, Quote.ClientID))
                        {
                            LineItemsOutOfDateInfo.OutOfDateReason |= LineItemsOutOfDateReason.CentralizedProductFilterRuleOutOfDate;
                            AnyLineOutOfDate = true;
                        }

                        // Load assessment line and check to see if it is out of date.
                        if (lim.TouchQuote.HasAssessmentUnitConfiguration()
                            && LinePKVersionIsOutOfDate(AppObject, Quote.ClientID, cs, Location, CheckMinVersionOnly, dBrandIDtoLatestPKVersionCache, lim.TouchQuote.AssessmentBrandID, lim.TouchQuote.AssessmentProductKnowledgeVer))
                        {
                            LineItemsOutOfDateInfo.OutOfDateReason |= LineItemsOutOfDateReason.PKVersionOutOfDate;
                            AnyLineOutOfDate = true;
                        }

                        // Load normal line and check to see if it is out of date.
                        if (!lim.HasAssessmentWithoutConfiguration()
                            && LinePKVersionIsOutOfDate(AppObject, Quote.ClientID, cs, Location, CheckMinVersionOnly, dBrandIDtoLatestPKVersionCache, lim.BrandID, lim.ProductKnowledgeVer))
                        {
                            LineItemsOutOfDateInfo.OutOfDateReason |= LineItemsOutOfDateReason.PKVersionOutOfDate;
                            AnyLineOutOfDate = true;
                        }
                    }
                    // This is dealing with an undocumented bug where updating the PKVersionNumber when going from Booked -> Contract causes the
                    // line to not update.  This extra check basically forces an update at any of these locations if the PKVersionNumber on
                    // the line itemmaster and for the ConfiguratorType isn't the same.
                    else if (cs.ConfiguratorID == ConfiguratorID
                            && cs.ConfiguratorType == (int)ConfiguratorTypes.APT4QuoteLine)
                    {
                        // Only these five locations compare versions. If the application object
                        // has no entry for this configurator type, the latest version counts as 1,
                        // so only a line below 1 is flagged.
                        switch (Location)
                        {
                            case UpdateLocations.PKUpdate:
                            case UpdateLocations.Contract:
                            case UpdateLocations.Book:
                            case UpdateLocations.Order:
                            case UpdateLocations.LoadTouchQuoteForWindows:
                                {
                                    int latestProductConfiguratorVersion = 1;
                                    if (AppObject.ConfiguratorLatestVersions != null
                                        && AppObject.ConfiguratorLatestVersions.ContainsKey(ConfiguratorTypes.APT4QuoteLine))
                                    {
                                        latestProductConfiguratorVersion = AppObject.ConfiguratorLatestVersions[ConfiguratorTypes.APT4QuoteLine];
                                    }
                                    if (lim.PKVersionNumber < latestProductConfiguratorVersion)
                                    {
                                        LineItemsOutOfDateInfo.OutOfDateReason |= LineItemsOutOfDateReason.PKVersionOutOfDate;
                                        AnyLineOutOfDate = true;
                                    }
                                }
                                break;
                        }
                    }
                    // This is to handle system with a custom integration product knowledge mechanism through non-PP configurators
                    // We also don't check the min version if we check the product
                    else if (cs.ConfiguratorID == ConfiguratorID
                            && AppObject.AppConfig.ForceUpdatePKForNonPPConfigurator
                            && !CheckMinVersionOnly)
                    {
                        LineItemsOutOfDateInfo.OutOfDateReason |= LineItemsOutOfDateReason.PKVersionOutOfDate;
                        AnyLineOutOfDate = true;
                    }
                }

                // Once any line has set the discount reason in the shared info, the remaining
                // lines skip this lookup.
                if (checkLineItemsForDiscountChanges
                    && !LineItemsOutOfDateInfo.OutOfDateReason.HasFlag(LineItemsOutOfDateReason.DiscountEffectiveDateRangesChanged)
                    && GetIfDiscountsOutOfDate(discountsForQuotesClient, lim, AppObject))
                {
                    LineItemsOutOfDateInfo.OutOfDateReason |= LineItemsOutOfDateReason.DiscountEffectiveDateRangesChanged;
                    AnyLineOutOfDate = true;
                }
            }

            if (!string.IsNullOrEmpty(sLineOutOfDateSkipReason))
            {
                // The message pairs the line number with the reason chosen above.
                LineItemsOutOfDateInfo.SkippedLines.Add(string.Format(AProgrammingPointsResources.Strings.OutOfDateCheckSkippedReason, lim.Number.ToString(), sLineOutOfDateSkipReason));
            }
        }

        /// <summary>
        /// A line is stale only when its culture matches neither the current culture nor the
        /// invariant culture, and the setting to ignore culture changes is off. A line saved under
        /// the invariant culture is never flagged.
        /// </summary>
        private static bool LinePKCultureIsOutOfDate(clsApplicationObject appObject, int linePKCultureID)
        {
            return linePKCultureID != CultureInfo.CurrentCulture.LCID
                && linePKCultureID != CultureInfo.InvariantCulture.LCID
                && !appObject.AppConfig.DoNotConsiderLinesOutOfDateOnCultureChange;
        }

        private static bool LinePKVersionIsOutOfDate(
                    clsApplicationObject appObject,
                    Guid clientID,
                    ConfiguratorStruct cs,
                    UpdateLocations location,
                    bool checkMinVersionOnly,
                    Dictionary<int, int> brandIDtoLatestPKVersionCache,
                    int brandID,
                    int linePKVersion)
        {
            var csPKVersion = cs.PKVersion;

            switch (location)
            {
                case UpdateLocations.PKUpdate:
                case UpdateLocations.UpdateDP:
                    break;
                default:
                    {
                        // The cache is keyed by brand alone, so the first value stored for a brand
                        // is reused for every later line and configurator that shares the
                        // dictionary.
                        if (!brandIDtoLatestPKVersionCache.ContainsKey(brandID))
                        {
                            // Client specific
                            if (appObject.DataAccess.CatalogVersionFilteringRulesEnabled)
                            {
                                brandIDtoLatestPKVersionCache.Add(brandID, appObject.GetLatestVersionForBrand(brandID, clientID));
                            }
                            else
                            {
                                brandIDtoLatestPKVersionCache.Add(brandID, GetLatestVersionForBrand(appObject, cs, brandID));
                            }
                        }

                        csPKVersion = brandIDtoLatestPKVersionCache[brandID];
                        break;                        
                    }
            }

            int minPKVersion;
            if (appObject.AppConfig.MinimumPKVersionIsLatestPK)
            {
                minPKVersion = csPKVersion;
            }
            else
            {
                minPKVersion = appObject.AppConfig.MinimumPKVersion;
            }

            if (appObject.DataAccess.CatalogVersionFilteringRulesEnabled)
            {
                // in client specific mode minPKVersion is a floor and csPKVersion is our target.

                if ((linePKVersion < minPKVersion)
                    || (!checkMinVersionOnly && csPKVersion > 0 && linePKVersion != csPKVersion))
                {
                    return true;
                }
            }
            else
            {
                if (linePKVersion < minPKVersion || (!checkMinVersionOnly && linePKVersion < csPKVersion))
                {
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Uses the configurator's per-brand version when it has one for this brand; otherwise it
        /// uses the configurator's overall PKVersion.
        /// </summary>
        private static int GetLatestVersionForBrand(clsApplicationObject appObject, ConfiguratorStruct configuratorStruct, int brandID)
        {
            int version;
            if (configuratorStruct.BrandPKVersionInformation == null
                || !configuratorStruct.BrandPKVersionInformation.TryGetValue(brandID, out version))
            {
                // It wasn't found in the dictionary, so use the main version for the window set
                version = configuratorStruct.PKVersion;
            }
            return version;
        }

        /// <summary>
        /// For each discount on each line item, finds the client date range that covers the line's
        /// last modification and the one that covers today. A mismatch means the discount is stale.
        /// When both are the same range and it carries a preset, the preset's own ranges decide
        /// instead. Example: modified under range A, today under range B, gives true. A discount
        /// name with no ranges leaves both null, so it counts as unchanged. The search stops at the
        /// first stale discount.
        /// </summary>
        private static bool GetIfDiscountsOutOfDate(Dictionary<string, List<ClientDiscountEffectiveDate>> discountEffectiveDates, clsLineItemMaster lim, clsApplicationObject AppObject)
        {
            bool ans = false;
            foreach (clsLineItem li in lim.LineItems)
            {
                foreach (clsNameValueVisible nv in li.Discounts)
                {
                    ClientDiscountEffectiveDate last = null;
                    ClientDiscountEffectiveDate current = null;
                    List<ClientDiscountEffectiveDate> list;
                    if (discountEffectiveDates.TryGetValue(nv.Name, out list))
                    {
                        // Both ends are inclusive, and times of day are dropped, so a range ending
                        // today still covers today.
                        Func<DateTime, DateTime, DateTime, bool> isBetween = delegate (DateTime startDate, DateTime EndDate, DateTime checkDate) { return startDate.Date <= checkDate.Date && EndDate.Date >= checkDate.Date; };
                        foreach (ClientDiscountEffectiveDate dd in list)
                        {
                            if (isBetween(dd.StartDate, dd.EndDate, lim.LastPKModification))
                            {
                                last = dd;
                            }
                            if (isBetween(dd.StartDate, dd.EndDate, DateTime.Today))
                            {
                                current = dd;
                            }

                            // Stops once both dates have a range; if ranges overlap, later matches
                            // found before then replace earlier ones.
                            if (current != null && last != null)
                            {
                                break;
                            }
                        }
                    }
                    // This compares object references, so two separate range objects with equal
                    // dates still count as different.
                    if (current != last)
                    {
                        ans = true;
                    }
                    else if (current?.PresetDiscount != null)
                    {
                        ans = IsPresetOutOfDate(li.LastRepriceDate, current.PresetDiscountID, AppObject);
                    }

                    if (ans)
                    {
                        break;
                    }
                }
                if (ans)
                {
                    break;
                }
            }
            return ans;
        }

        /// <summary>
        /// Finds the preset range covering the line's last reprice date and the one covering today,
        /// and reports a change when they are not the same object. When neither date falls in any
        /// range, both are null and this returns false.
        /// </summary>
        private static bool IsPresetOutOfDate(DateTime effectiveDate, Guid presetId, clsApplicationObject AppObject)
        {
            bool ans = false;
            var presetEffective = AppObject.DataAccess.GetEffectiveDatesForPresetDiscount(presetId);
            PresetDiscountEffectiveDate last = null;
            PresetDiscountEffectiveDate currentPrice = null;
            foreach (var dd in presetEffective)
            {
                Func<DateTime, DateTime, DateTime, bool> isBetween = delegate (DateTime startDate, DateTime EndDate, DateTime checkDate) { return startDate.Date <= checkDate.Date && EndDate.Date >= checkDate.Date; };
                if (isBetween(dd.StartDate, dd.EndDate, effectiveDate))
                {
                    last = dd;
                }
                if (isBetween(dd.StartDate, dd.EndDate, DateTime.Today))
                {
                    currentPrice = dd;
                }

                if (currentPrice != null && last != null)
                {
                    break;
                }
            }
            if (currentPrice != last)
            {
                ans = true;
            }
            return ans;
        }
        #endregion
    }

}
