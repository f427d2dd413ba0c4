/*
 * Assigns ship dates to quote line items and their child lines. A date is either given by the
 * caller or is a default taken from the quote header's ShipDateControl value, falling back to the
 * quote's own ship date. The public overloads select lines by master, by whole quote or by ID, and
 * pass each line to a private setter. That setter writes the line and its children, skips managed
 * accessories, and holds back screen children when the client's configurator settings require
 * screens to be released. The default-date path fills only lines still at DateTime.MinValue,
 * honours the quote's per-date exclusions, and skips lines kept out by UseShipDateForLine.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using ZALDETIA.CommonLibrary;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;

namespace ZALDETIA.HelperClasses
{
    public static class LineItemHelper
    {
        /// <summary>
        /// Only the master's top-level lines are visited here; children are reached through the
        /// private setter. Dupontized lines are skipped, and when the shipping calendar is on, so
        /// are lines made at a branch other than the quote's shipping branch.
        /// </summary>
        public static void SetLineItemShipDate(clsQuotation quote, clsLineItemMaster lim, clsApplicationObject appObject, DateTime date)
        {
            foreach (clsLineItem lineItem in lim.LineItems)
            {
                if (lineItem.productionStatus != ProductionStatus.Dupontized
                    && (!appObject.AppConfig.UseShippingCalendar || lineItem.ManufacturingBranchID == quote.ShippingBranchID)
                )
                {
                    SetLineItemShipDate(quote, appObject, lineItem, date);
                }
            }
        }

        public static void SetLineItemShipDate(clsQuotation quote, clsApplicationObject appObject, DateTime date)
        {
            foreach (clsLineItemMaster clsLineItemMaster in quote.LineItemMasters)
            {
                SetLineItemShipDate(quote, clsLineItemMaster, appObject, date);
            }
        }

        /// <summary>
        /// Only top-level lines are searched, and the first ID match ends the search. The result is
        /// false only when the matched line is a managed accessory, whose date stays unchanged. It
        /// is true both when a date was set and when no line has the ID.
        /// </summary>
        public static bool SetLineItemShipDate(clsQuotation quote, clsApplicationObject appObject, Guid lineItemID, DateTime date)
        {
            bool valFound = true;
            foreach (clsLineItemMaster LIM in quote.LineItemMasters)
            {
                foreach (clsLineItem lineItem in LIM.LineItems)
                {
                    if (lineItem.LineItemID == lineItemID)
                    {
                        SetLineItemShipDate(quote, appObject, lineItem, date);
                        return !lineItem.IsManagedAccessory;
                    }
                }
            }
            return valFound;
        }

        /// <summary>
        /// A managed accessory is left alone together with all its children. A screen child gets
        /// the date only when no client info is found or its option is ImmediateRelease, and client
        /// info is fetched again for each screen child.
        /// </summary>
        private static void SetLineItemShipDate(clsQuotation quote, clsApplicationObject appObject, clsLineItem lineItem, DateTime date)
        {
            if(!lineItem.IsManagedAccessory)
            {
                lineItem.ShipDate = date;
                foreach (var child in lineItem.LineItems)
                {
                    bool childMustBeApproved = false;
                    if (child.IsScreen)
                    {
                        var info = appObject.DataAccess.GetConfiguratorClientInfo(quote.ClientID);
                        childMustBeApproved = info != null && info.ReleaseScreensOption != ReleaseScreensOption.ImmediateRelease;
                    }
                    if (!childMustBeApproved)
                        child.ShipDate = date;
                }

            }
        }

        /// <summary>
        /// This overload applies the same filters as the master overload, but the caller supplies
        /// the screen-release and calendar flags, so no data access happens. A screen child is
        /// skipped whenever bClientMustReleaseScreens is true.
        /// </summary>
        public static void SetLineItemShipDate(clsQuotation quote, DateTime date, bool bClientMustReleaseScreens, bool useShippingCalendar)
        {
            foreach (clsLineItemMaster clsLineItemMaster in quote.LineItemMasters)
            {
                foreach (clsLineItem lineItem in clsLineItemMaster.LineItems)
                {
                    if (lineItem.productionStatus != ProductionStatus.Dupontized
                        && (!useShippingCalendar || lineItem.ManufacturingBranchID == quote.ShippingBranchID)
                    )
                    {
                        if(!lineItem.IsManagedAccessory)
                        {
                            lineItem.ShipDate = date;
                            foreach (var child in lineItem.LineItems)
                            {
                                if (!(child.IsScreen && bClientMustReleaseScreens))
                                    child.ShipDate = date;
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Returns false only when installation lines are enabled and the line is Installable.Both,
        /// which keeps such lines out of default ship-date filling.
        /// </summary>
        public static bool UseShipDateForLine(clsApplicationObject appObject, clsLineItem line)
        {
            if (appObject.AppConfig.InstallationLinesEnabled && line.Installable == Installable.Both)
                return false;

            return true;
        }

        public static void SetDefaultLineItemShipDate(clsQuotation quote, clsLineItemMaster lineItemMaster, clsApplicationObject appObject, DateTime? defaultShipDate = null)
        {
            // The query is deferred and rechecks ShipDate on each pass. A line whose date was
            // already set earlier in the loop, for example by a parent's recursive setter, no
            // longer matches and is not visited again.
            var lineItemsWithoutShipDates = lineItemMaster?.GetAllLineItems()?.Where(li => li.ShipDate == DateTime.MinValue && UseShipDateForLine(appObject, li));

            if (lineItemsWithoutShipDates != null && lineItemsWithoutShipDates.Count() > 0)
            {
                // The default is worked out once and shared by every line in the loop.
                var defaultDate = defaultShipDate.HasValue ? defaultShipDate.Value : GetDefaultShipDateForLines(quote);
                // Looked up at the first screen child only, then reused for the others.
                bool? clientMustReleaseScreens = null;
                foreach (var lineItem in lineItemsWithoutShipDates)
                {
                    // A screen child is visited here on its own as well, so it is held back when
                    // the client must release screens, as its parent's recursive setter does.
                    if (lineItem.IsScreen && !lineItemMaster.LineItems.Contains(lineItem))
                    {
                        if (!clientMustReleaseScreens.HasValue)
                        {
                            var info = appObject.DataAccess.GetConfiguratorClientInfo(quote.ClientID);
                            clientMustReleaseScreens = info != null && info.ReleaseScreensOption != ReleaseScreensOption.ImmediateRelease;
                        }
                        if (clientMustReleaseScreens.Value)
                            continue;
                    }
                    SetDefaultLineItemShipDate(quote, lineItem, appObject, defaultDate);
                }
            }
        }

        /// <summary>
        /// This overload does nothing when the line already has a date, is kept out by
        /// UseShipDateForLine, or when the default resolves to DateTime.MinValue.
        /// </summary>
        public static void SetDefaultLineItemShipDate(clsQuotation quote, clsLineItem lineItem, clsApplicationObject appObject, DateTime? defaultShipDate = null)
        {
            if (lineItem.ShipDate == DateTime.MinValue && UseShipDateForLine(appObject, lineItem))
            {
                var date = defaultShipDate.HasValue ? defaultShipDate.Value : GetDefaultShipDateForLines(quote);
                if (date != DateTime.MinValue)
                {
                    // make sure that this sline or any of its children are not excluded for the date
                    // for example, a screen can be excluded from ship date but the main line could still be ok for the date
                    bool lineExcluded = (quote.ShipDateExclusions?.ContainsKey(date) ?? false) &&
                        quote.ShipDateExclusions[date] != null && quote.ShipDateExclusions[date]
                            .Where(x => x.LineItemIDs != null && x.LineItemIDs.Contains(lineItem.LineItemID))
                            .Any();
                    if (!lineExcluded)
                    {
                        var hasNonApprovedScreens = false;
                        // if line has screens, check if the client has to approve
                        if (lineItem.LineItems.Any(l => l.IsScreen && l.ShipDate == DateTime.MinValue))
                        {
                            var info = appObject.DataAccess.GetConfiguratorClientInfo(quote.ClientID);
                            hasNonApprovedScreens = info != null && info.ReleaseScreensOption != ReleaseScreensOption.ImmediateRelease;
                        }
                        // The flag is true only when the line has at least one screen child still
                        // without a date and the client's option is not ImmediateRelease.
                        lineItem.SetShipDateRecursive(date, hasNonApprovedScreens);
                    }
                }
            }
        }

        /// <summary>
        /// The header value must match yyyy-MM-dd exactly under the invariant culture. When it is
        /// missing or in any other form, quote.ShipDate is used, and that may be DateTime.MinValue.
        /// </summary>
        private static DateTime GetDefaultShipDateForLines(clsQuotation quote)
        {
            DateTime defaultDate;
            var parsed = DateTime.TryParseExact(
                quote.QuoteHeader.GetStandardQuoteHeaderNodeValue("ShipDateControl"),
                "yyyy-MM-dd",
                System.Globalization.CultureInfo.InvariantCulture,
                System.Globalization.DateTimeStyles.None,
                out defaultDate
            );
            if (!parsed)
                defaultDate = quote.ShipDate;
            return defaultDate;
        }

        /// <summary>
        /// Walks the line tree depth-first. Each line whose ID is in the list gets a new Guid and
        /// keeps its old one in OriginalLineItemID. The result is true when any line in the subtree
        /// got a new ID.
        /// </summary>
        public static bool GenerateNewLineItemIDs(clsLineItem LI, List<Guid> LineItemIDsToRegenerate)
        {
            // Save LI's Original ID and check if needs to generate new one
            Guid originalLineID = LI.LineItemID;
            bool bNewIdAssigned = false;

            if (LineItemIDsToRegenerate.Contains(originalLineID))
            {
                LI.LineItemID = Guid.NewGuid();
                LI.OriginalLineItemID = originalLineID;
                bNewIdAssigned = true;
            }

            if (LI.LineItems != null)
            {
                // Recursively process children
                foreach (clsLineItem childLine in LI.LineItems)
                {
                    // The recursive call sits on the right of the non-short-circuit |=, so every
                    // child is processed even after an earlier match.
                    bNewIdAssigned |= GenerateNewLineItemIDs(childLine, LineItemIDsToRegenerate);
                }
            }
            return bNewIdAssigned;
        }


    }
}
