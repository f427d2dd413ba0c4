/*
 * Decides whether the current user may submit a quote to engineering, and prepares the quote's
 * special-order data before it is sent. QuoteCanBeEngineeredProactive combines lock and security
 * checks with a per-status rule, and uses HaveEngineerQuotes to require a quote-level flag or at
 * least one special-order line. ResetSpecialOrderDataBeforeSendingToEngineering first resets the
 * statuses of unapproved special-order lines through SpecialOrderHelper. It then stamps one shared
 * server time as LastEngineeringTime on each master that holds such a line.
 */
using System;
using System.Collections.Generic;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.IDataAccess;
using System.Linq;

namespace ZALDETIA.HelperClasses;

public class SubmitEngineeringHelper
{
    public static bool ShowSubmitEngineeringWorkflow(clsApplicationObject appObject)
    {
        return appObject.AppConfig.SpecialOrder && appObject.User.ValidateSecurity("EngineerQuote");
    }

    /// <summary>
    /// The result is false for a null quote, and for a read-only or lock-failed quote when the user
    /// lacks ModifyReadOnlyQuotes. It is also false for a quote still in browser editing or a user
    /// barred from saving. Otherwise the application must be enabled and at least one master
    /// present, and then the status decides: None, Certified, Contracted and Booked need only
    /// engineering lines; OrderHeld also needs a release or edit-held right; Ordered needs
    /// ReOrderQuote; any other status yields false.
    /// </summary>
    public static bool QuoteCanBeEngineeredProactive(clsApplicationObject appObject, clsQuotation quote, bool applicationDisabled, OpenedLockStatus openedLockStatus)
    {
        bool retVal;
        if (quote == null)
        {
            retVal = false;
        }
        else if (((quote.ReadOnly || openedLockStatus == OpenedLockStatus.LockFailed) && !appObject.User.ValidateSecurity("ModifyReadOnlyQuotes"))
                 || quote.Status == QuoteStatus.BrowserEditingIncomplete
                 || appObject.User.ValidateSecurity("CannotSaveQuotes"))
        {
            retVal = false;
        }
        else
        {
            retVal = false;
            if (!applicationDisabled && quote.LineItemMasters.Count > 0)
            {
                switch (quote.Status)
                {
                    case QuoteStatus.None:
                        retVal = HaveEngineerQuotes(quote);
                        break;
                    case QuoteStatus.Certified:
                    case QuoteStatus.Contracted:
                    case QuoteStatus.Booked:
                        retVal = HaveEngineerQuotes(quote);
                        break;
                    case QuoteStatus.OrderHeld:
                        if (appObject.User.ValidateSecurity("CanReleaseHeldOrders") || appObject.User.ValidateSecurity("CanEditHeldOrders"))
                        {
                            retVal = HaveEngineerQuotes(quote);
                        }

                        break;
                    case QuoteStatus.Ordered:
                        // Reorder
                        if (appObject.User.ValidateSecurity("ReOrderQuote"))
                        {
                            retVal = HaveEngineerQuotes(quote);
                        }

                        break;
                }
            }
        }

        // This runs after the status rules, so canceled engineering lines override an earlier true
        // unless re-engineering them is allowed.
        if (quote != null && !appObject.AppConfig.AllowReEngineerCanceledLines && SubmitOrderHelper.QuoteHasCanceledEngineeringLines(quote, appObject))
        {
            // If the quote contains canceled lines, it cannot be re-engineered again
            retVal = false;
        }

        return retVal;
    }

    /// <summary>
    /// Only top-level lines and their direct children are inspected; deeper descendants are not.
    /// </summary>
    public static bool HaveEngineerQuotes(clsQuotation quote)
    {
        var retVal = false;
        if (quote.SpecialOrderQuote || quote.SpecialOrderUserRequestedReview)
        {
            return true;
        }

        foreach (clsLineItemMaster lim in quote)
        {
            foreach (clsLineItem line in lim.LineItems)
            {
                if (line.SpecialOrderUnit || HaveEngineerLines(line))
                {
                    return true;
                }
            }
        }

        return retVal;
    }

    public static bool HaveEngineerLines(clsLineItem lineItem)
    {
        foreach (clsLineItem childLine in lineItem.LineItems)
        {
            if (childLine.SpecialOrderUnit)
            {
                return true;
            }
        }

        return false;
    }

    /// <summary>
    /// Server time is fetched lazily, at most once per call. All masters reset in one call
    /// therefore share the same LastEngineeringTime, and no server call is made when nothing is
    /// reset.
    /// </summary>
    public static void ResetSpecialOrderDataBeforeSendingToEngineering(clsApplicationObject appObject, clsQuotation quote)
    {
        ResetSpecialOrderStatusBeforeSendingToEngineering(appObject, quote);

        DateTime? engTime = null;
        foreach (clsLineItemMaster lim in quote.LineItemMasters)
        {
            var resetLastEngineeringTime = false;
            // The flag starts false for each master and becomes true when any unapproved,
            // incomplete special-order line is found in it.
            ResetSpecialOrderChangesNotApproved(appObject, lim.LineItems.OfType<clsLineItem>(), ref resetLastEngineeringTime);

            if (resetLastEngineeringTime)
            {
                if (!engTime.HasValue)
                {
                    engTime = WorkflowHelperShared.GetServerTime(appObject);
                }

                lim.LastEngineeringTime = engTime.Value;
            }
        }
    }

    public static void ResetSpecialOrderStatusBeforeSendingToEngineering(clsApplicationObject appObject, clsQuotation quote)
    {
        foreach (clsLineItemMaster lim in quote.LineItemMasters)
        {
            foreach (clsLineItem line in lim.LineItems)
            {
                ResetSpecialOrderStatusBeforeSendingToEngineering(line, appObject);
            }
        }
    }

    private static void ResetSpecialOrderStatusBeforeSendingToEngineering(clsLineItem lineItem, clsApplicationObject appObject)
    {
        // An existing dynamic status is kept when dynamic statuses are on, the line is not in
        // Error, and it either already has a status ID or defaulting upon engineering is off. A
        // line in Error, or one with ID 0 while defaulting is on, gets the default status.
        if (lineItem.SpecialOrderUnit && !lineItem.SpecialOrderApproval && !lineItem.SpecialOrderProcessComplete)
        {
            var useDynamicStatusValue = appObject.AppConfig.UseDynamicSpecialOrderStatus
                                        && lineItem.SpecialOrderStatusID != appObject.SpecialOrderStatuses.FindSpecialOrderID("Error")
                                        && (lineItem.SpecialOrderStatusID > 0 || !appObject.AppConfig.DefaultSpecialOrderStatusUponEngineering);

            SpecialOrderHelper.ResetSpecialOrderStatuses(lineItem, appObject, false, useDynamicStatusValue);
        }

        // Every child line is visited here, regardless of the child-line workflow setting.
        foreach (clsLineItem childLine in lineItem.LineItems)
        {
            ResetSpecialOrderStatusBeforeSendingToEngineering(childLine, appObject);
        }
    }

    private static void ResetSpecialOrderChangesNotApproved(clsApplicationObject appObject, IEnumerable<clsLineItem> lineItems, ref bool resetLastEngineeringTime)
    {
        foreach (clsLineItem line in lineItems)
        {
            // The changes-not-approved text is cleared only when re-engineering canceled lines is
            // allowed, but the time flag is set either way.
            if (line.SpecialOrderUnit && !line.SpecialOrderProcessComplete && !line.SpecialOrderApproval)
            {
                resetLastEngineeringTime = true;
                if (appObject.AppConfig.AllowReEngineerCanceledLines)
                {
                    line.SpecialOrderChangesNotApproved = string.Empty;
                }
            }

            // Child lines are considered only when workflow tasks are generated for them.
            if (appObject.AppConfig.GenerateWorkflowTasksForLineItemChildLines)
            {
                ResetSpecialOrderChangesNotApproved(appObject, line.LineItems, ref resetLastEngineeringTime);
            }
        }
    }
}
