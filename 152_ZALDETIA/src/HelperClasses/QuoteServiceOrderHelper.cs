/*
 * Prepares a service-order child quote from a parent quote. The helpers cover brand filtering on a
 * quote, finding or creating a user's service configurator line under a line item master, copying
 * warranty dates from parent lines to child lines, assigning a child quote number before save, a
 * permission check, and two cleanup passes over the child quote. No state is kept between calls:
 * each method works only on the quotation objects passed in and reads settings and the user from
 * the application object.
 */
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.DealerVendor;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia.ProgrammingPoints;
using System;
using System.Collections.Generic;

namespace ZALDETIA.HelperClasses
{
    public static class QuoteServiceOrderHelper
    {
        #region ApplyBrandFiltering

        /// <summary>
        /// Does nothing when the quote is null or brand filtering is None. Otherwise it loads the
        /// allowed brands for the current user and the quote's client.
        /// </summary>
        public static void ApplyBrandFiltering(clsApplicationObject AppObject, clsQuotation oQuote)
        {
            if (oQuote != null && AppObject.AppConfig.BrandFilter != CommonLibrary.Brands.BrandFilterType.None)
            {
                var dataAccess = AppObject.DataAccess;

                oQuote.BrandsAllowed = dataAccess.GetBrandsAllowed(AppObject.AppConfig.BrandFilter,
                    AppObject.User.UserID, oQuote.ClientID, true);

                // In any filter mode except None and Allowed, lines are also locked, passing the
                // user's own brand IDs as the reference list.
                if (AppObject.AppConfig.BrandFilter != CommonLibrary.Brands.BrandFilterType.Allowed)
                {
                    oQuote.LockLinesWithDisallowedBrands(AppObject.User.BrandIDs);
                }
            }
        }

        #endregion


        #region GetOrCreateServiceLineFromLineItemMaster

        /// <summary>
        /// EditTypeReturn works as an output: GetOrCreateServiceLineFromLineItemMaster overwrites
        /// it to report whether it built a new line or reused an existing one.
        /// </summary>
        public class GetOrCreateServiceLineFromLineItemMasterParameters
        {
            public clsApplicationObject AppObject { get; set; }
            public clsQuotation Quote { get; set; }
            public clsLineItemMaster LineItemMaster { get; set; }
            public ServiceLineEditTypes EditTypeReturn { get; set; }
        }

        /// <summary>
        /// The scan keeps the last service-configurator line it sees, but stops early on the first
        /// one whose UserContext matches the current user. For example, with service lines A
        /// (context X) and B (context Y), user X gets A and user Z gets B. A line is created only
        /// when the master has no service-configurator line at all. A new line is returned without
        /// being added to the master.
        /// </summary>
        public static clsLineItem GetOrCreateServiceLineFromLineItemMaster(GetOrCreateServiceLineFromLineItemMasterParameters parameters)
        {
            clsLineItem oLineItem = null;
            // check for a UserContext match on the servicing line
            for (int lcv = 0; lcv < parameters.LineItemMaster.LineItems.Count; lcv++)
            {
                clsLineItem oCheckLI = (clsLineItem)parameters.LineItemMaster.LineItems[lcv];

                if (oCheckLI.ConfiguratorType == CommonLibrary.ConfiguratorTypes.ServiceConfigurator)
                {
                    oLineItem = (clsLineItem)parameters.LineItemMaster.LineItems[lcv];
                    //if the user has used the same LI for a service already then we keep that rather then creating a new line.
                    if (oCheckLI.UserContext == parameters.AppObject.User.UserContext)
                    {
                        break;
                    }
                }
            }
            // didn't find one, so create it

            if (oLineItem == null)
            {
                oLineItem = new clsLineItem();
                oLineItem.ConfiguratorType = CommonLibrary.ConfiguratorTypes.ServiceConfigurator;
                // Numbering is either quote-wide or local to this master. In the local case, a
                // greatest minor number of 3 gives the new line number 4.
                if (parameters.AppObject.AppConfig.UniqueMinorLineNumber)
                {
                    oLineItem.Number = parameters.Quote.NextLineItemNumber;
                }
                else
                {
                    oLineItem.Number = parameters.LineItemMaster.GreatestMinorNumber + 1;
                }
                oLineItem.Quantity = parameters.LineItemMaster.Quantity;
                oLineItem.PackingCharge = 0.0;
                oLineItem.UserContext = parameters.AppObject.User.UserContext;
                parameters.EditTypeReturn = ServiceLineEditTypes.ChildQuoteAddNewLine;
            }
            else
            {
                parameters.EditTypeReturn = ServiceLineEditTypes.ChildQuoteEditExistingLine;
            }

            return oLineItem;
        }


        #endregion


        #region UpdateWarrantiesForServiceOrderQuotes

        /// <summary>
        /// First refreshes every warranty on the parent quote. Then, for each child line that
        /// already has warranties, it finds the matching parent master and parent line through the
        /// child's source references. It asks for the parent line's warranty date and updates the
        /// child line's warranties with that date. The result is false if any update fails or any
        /// date cannot be found.
        /// </summary>
        public static bool UpdateWarrantiesForServiceOrderQuotes(clsApplicationObject AppObject, clsQuotation ParentQuote, clsQuotation ChildQuote,
            AProgrammingPoints ProgrammingPoints)
        {
            var parentLineData = new UpdateLineItemWarrantiesData(null, AppObject, ParentQuote, null, WarrantyUpdateContext.ForQuote, false);

            var success = ProgrammingPoints.UpdateAllLineItemWarranties(parentLineData);

            for (var i = 0; i < ChildQuote.LineItemMasters.Count; i++)
            {
                var oChildLIM = ChildQuote.LineItemMasters[i];

                for (var j = 0; j < oChildLIM.LineItems.Count; j++)
                {
                    var lineItem = (clsLineItem)oChildLIM.LineItems[j];
                    if (lineItem.Warranties != null && lineItem.Warranties.Count > 0)
                    {
                        var oParentLIM = ParentQuote.GetLineItemMaster(oChildLIM.SourceLineItemMaster);
                        var warrantyData = new UpdateLineItemWarrantiesData(oParentLIM.GetLineItem(lineItem.SourceLineItem), AppObject,
                            ParentQuote, oParentLIM);
                        // Today is the default date; GetWarrantyDate may replace it through the
                        // ref argument.
                        var warrantyDate = DateTime.Today;
                        if (ProgrammingPoints.GetWarrantyDate(warrantyData, ref warrantyDate))
                        {
                            // The parentLineData variable is reused here to hold the child line's
                            // data, in the cloned-line context.
                            parentLineData = new UpdateLineItemWarrantiesData(lineItem, AppObject, ChildQuote, oChildLIM, WarrantyUpdateContext.ClonedLineItem, false);
                            parentLineData.SetWarrantyDate(warrantyDate);
                            success &= ProgrammingPoints.UpdateLineItemWarranties(parentLineData);
                            //Call to update service warranty on new line 
                        }
                        else
                        {
                            // A missing date marks the whole run as failed, but the loop still
                            // goes on to the remaining lines.
                            success = false;
                        }
                    }
                }
            }
            return success;
        }
        #endregion


        #region ServiceQuoteFromSalesOrderStart

        /// <summary>
        /// With standard child numbering on, the PO number is cleared. A new child quote number is
        /// fetched only when both quotes are present, the network is available and the user quote
        /// number is blank, so an existing number is kept. The programming-point hook runs in every
        /// case, and its result is returned.
        /// </summary>
        public static bool BeforeServiceOrderSave(CreateServiceOrderInfo Param, AProgrammingPoints ProgrammingPoints)
        {
            if (Param.AppObject.AppConfig.EnableStandardChildQuoteNumbering)
            {
                Param.ChildQuote.PONumber = string.Empty;

                //If enabled, check for a child quote number, and assign one if the quote number is blank
                if (Param.ChildQuote != null && Param.ParentQuote != null
                    && Param.AppObject.NetworkIsAvailable
                    && string.IsNullOrEmpty(Param.ChildQuote.UserQuoteNumber))
                {
                    Param.ChildQuote.UserQuoteNumber = ProgrammingPoints.GetNextChildQuoteNumber(Param.AppObject, Param.ParentQuoteID);
                }
            }

            return ProgrammingPoints.BeforeServiceOrderSave(Param);
        }

        #endregion


        /// <summary>
        /// Three conditions must all hold: service orders are enabled, the user is a manufacturer
        /// or external users are allowed, and ValidateSecurity for "ServiceOrderNotAllowed" returns
        /// false. A true result from that security check therefore blocks access.
        /// </summary>
        public static bool AllowServiceOrders(clsApplicationObject appObject)
        {
            if (appObject.AppConfig.ServiceOrderEnabled)
            {
                if (appObject.User.Manufacturer || appObject.AppConfig.ServiceOrderAllowExternalUsers)
                {
                    return appObject.User.ValidateSecurity("ServiceOrderNotAllowed") == false;
                }
            }
            return false;
        }


        #region UpdatingNewServiceOrder

        /// <summary>
        /// Marks the child as a non-alternate service order and drops zero-quantity lines. It
        /// attaches the selected service line to each master that still has lines, then prunes
        /// empty masters. Finally it appends the new service masters, renumbers all masters and
        /// unlocks every line.
        /// </summary>
        public static void UpdateNewServiceOrderAfterLineSelection(clsQuotation childQuote, Dictionary<Guid, clsLineItem> serviceLIs, List<clsLineItemMaster> serviceLIMs)
        {
            childQuote.ChildType = ChildQuoteTypes.ServiceOrder;
            childQuote.IsAlternateQuote = false;

            childQuote.ClearZeroQuantityLineItemMasters();
            foreach (clsLineItemMaster childLIM in childQuote.LineItemMasters)
            {
                childLIM.RemoveZeroQuantityLineItems();
                if (childLIM.LineItems.Count != 0)
                {
                    // The master takes its quantity from its first remaining line, so a first line
                    // of quantity 2 sets the master to 2. The later zero-quantity removal sees
                    // these updated values.
                    childLIM.Quantity = ((clsLineItem)childLIM.LineItems[0]).Quantity;
                    clsLineItem li = null;
                    // A null dictionary is allowed. Lookup is by master ID, and only masters that
                    // kept at least one line receive a service line.
                    if (serviceLIs != null && serviceLIs.TryGetValue(childLIM.LineItemMasterID, out li))
                    {
                        childLIM.AddLineItem(li);
                    }
                }
            }
            childQuote.RemoveZeroQuantityLineItemMasters();
            childQuote.RemoveLineItemMastersWithNoLineItems();

            // New service masters are added after the pruning steps, so they are not removed by
            // them, but they are still covered by the renumbering.
            if (serviceLIMs != null)
            {
                foreach (var oNewLIM in serviceLIMs)
                {
                    childQuote.AddLineItemMaster(oNewLIM);
                }
            }

            childQuote.ResetLineItemMasterNumber();

            foreach (clsLineItemMaster lim in childQuote)
            {
                foreach (clsLineItem li in lim.LineItems)
                {
                    li.IsLocked = false;
                }
            }
        }

        /// <summary>
        /// A null linesNeedingStopType means every master is considered for the stop type. Masters
        /// whose first line is not an ISTModel configurator line get the ServiceSubmission stop
        /// type; empty masters are skipped.
        /// </summary>
        public static void UpdateNewServiceOrderLinesAfterPKUpdate(clsQuotation quote, clsApplicationObject appObject, List<Guid> linesNeedingStopType)
        {
            foreach (clsLineItemMaster childLIM in quote.LineItemMasters)
            {
                if (linesNeedingStopType == null || linesNeedingStopType.Contains(childLIM.LineItemMasterID))
                {
                    if (childLIM.LineItems.Count >= 1)
                    {
                        //By template, items added to a service (i.e. cut shapes) would not be ISTModel and in that situation we do not want to mark StopType
                        if (((clsLineItem)childLIM.LineItems[0]).ConfiguratorType != CommonLibrary.ConfiguratorTypes.ISTModelConfigurator)
                        {
                            childLIM.StopType = CommonLibrary.StopTypeEnum.ServiceSubmission;
                        }
                    }
                }
                // This vendor check runs for every master, whether or not it passed the stop-type
                // filter.
                if (childLIM.DealerVendor.VendorID > 0)
                {
                    var vendor = childLIM.DealerVendor.VendorID;
                    if (appObject.VendorDefinitionList.GetVendor(vendor).Type == DealerVendorType.Own)
                    {
                        // For vendors of type Own, the master becomes a placeholder. All three
                        // price levels on each line are zeroed and locked, so the zero prices are
                        // kept.
                        childLIM.DMSServicePlaceholder = true;
                        foreach (clsLineItem li in childLIM.LineItems)
                        {
                            li.ManufacturerPrice = 0;
                            li.ManufacturerExtendedPrice = 0;
                            li.ManufacturerPricingLocked = true;
                            li.DealerPrice = 0;
                            li.DealerExtendedPrice = 0;
                            li.DealerPriceLocked = true;
                            li.CustomerPrice = 0;
                            li.CustomerExtendedPrice = 0;
                            li.CustomerPriceLocked = true;
                        }
                    }
                }
            }
        }

        #endregion
    }
}
