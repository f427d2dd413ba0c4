/*
 * Decides whether a quote or order may be canceled or uncanceled, and works out which of its
 * line-item masters fall on each side. The Can/Allow methods combine app configuration, quote
 * status, network availability and user security rights into one flag. They then pass that flag to
 * the matching AProgrammingPoints hook, which may replace it. The GetQuote…Info methods ask
 * LineItemMasterHelper.LineCanBeCanceled about every master and fill the list-based parameter
 * objects the cancel and uncancel flows use. CheckCanceledLinesForActiveAppointments reports
 * whether a cancellation touches service lines that still have active scheduled appointments.
 */
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.IDataAccess;
using WeltaRia.ProgrammingPoints;
using ResourceSchedulingClassLibrary;
using System.Collections.Generic;

namespace ZALDETIA.HelperClasses;

public static class CancellationHelper
{
    /// <summary>
    /// Unlike AllowCancelOrder, this checks no quote. It is true when cancel is allowed in config,
    /// a cancel button is enabled, and the user holds either the order or the quote cancel right.
    /// </summary>
    public static bool CanEverCancelOrder(clsApplicationObject appObject, AProgrammingPoints programmingPoints, bool allowZeroQtyCancel = true)
    {
        bool okToCancel = appObject.AppConfig.AllowCancel && (appObject.AppConfig.EnableLineItemCancelButton || (allowZeroQtyCancel && appObject.AppConfig.EnableLineItemZeroQtyCancel)) && (appObject.User.ValidateSecurity("CanCancelOrder") || appObject.User.ValidateSecurity("CanCancelQuote"));
        // The computed answer goes to the hook as input. When programmingPoints is null, or the
        // call yields null, the computed value stands; otherwise the hook's result wins.
        okToCancel = programmingPoints?.CanEverCancelOrder(new CanEverCancelOrderParams(appObject, okToCancel)) ?? okToCancel;
        return okToCancel;
    }

    public static bool AllowCancelOrder(clsQuotation quote, clsApplicationObject appObject, AProgrammingPoints programmingPoints, bool allowZeroQtyCancel = true)
    {
        // Canceled or void quotes are excluded, and the network must be up. Which security right
        // is needed depends on status: IsOrderTaken needs CanCancelOrder, and any other status
        // needs CanCancelQuote.
        bool okToCancel = appObject.AppConfig.AllowCancel && quote.Status != QuoteStatus.Canceled && quote.Status != QuoteStatus.IsVoid && appObject.NetworkIsAvailable && (appObject.AppConfig.EnableLineItemCancelButton || (allowZeroQtyCancel && appObject.AppConfig.EnableLineItemZeroQtyCancel)) && appObject.User.ValidateSecurity(quote.Status == QuoteStatus.IsOrderTaken ? "CanCancelOrder" : "CanCancelQuote");
        okToCancel = programmingPoints?.AllowCancelOrder(new AllowCancelOrderParams(appObject, quote, okToCancel)) ?? okToCancel;

        return okToCancel;
    }

    public static bool AllowUncancelOrder(clsQuotation quote, clsApplicationObject appObject, AProgrammingPoints programmingPoints, bool allowZeroQtyCancel = true)
    {
        // A canceled quote's status no longer shows whether it was an order, so a FirstOrderDate
        // other than MinValue decides whether CanCancelOrder or CanCancelQuote is needed.
        var isOrder = quote.FirstOrderDate != System.DateTime.MinValue;
        bool okToCancel = appObject.AppConfig.AllowCancel && quote.Status == QuoteStatus.Canceled && appObject.NetworkIsAvailable && (appObject.AppConfig.EnableLineItemCancelButton || (allowZeroQtyCancel && appObject.AppConfig.EnableLineItemZeroQtyCancel)) && appObject.User.ValidateSecurity(isOrder ? "CanCancelOrder" : "CanCancelQuote");
        okToCancel = programmingPoints?.AllowUncancelOrder(new AllowUncancelOrderParams(appObject, quote, okToCancel)) ?? okToCancel;
        return okToCancel;
    }

    /// <summary>
    /// True only when canceledStatus is True, a canceled Services line is present, and the data
    /// access supports resource scheduling and returns an Active appointment for the quote. Every
    /// other path returns false.
    /// </summary>
    public static bool CheckCanceledLinesForActiveAppointments(clsQuotation quote, CanceledStatus canceledStatus, clsApplicationObject appObject, List<clsLineItemMaster> linesToProcess, bool? lineListHasServiceLines)
    {
        bool? hasActiveAppointments = null;
        if (canceledStatus == CanceledStatus.True)
        {
            // A caller that already knows can pass lineListHasServiceLines and skip the scan.
            // Passing false skips it too, and the final check then returns false.
            if (lineListHasServiceLines == null)
            {
                if (linesToProcess != null)
                {
                    foreach (clsLineItemMaster lim in linesToProcess)
                    {
                        // The break leaves only this inner loop; later masters are still scanned,
                        // but the flag stays true.
                        foreach (clsLineItem li in lim)
                        {
                            if (li.Canceled == CanceledStatus.True && li.ConfiguratorType == ConfiguratorTypes.Services)
                            {
                                lineListHasServiceLines = true;
                                break;
                            }
                        }
                    }
                }
                else
                    return false;

                if (lineListHasServiceLines == null)
                    return false;
            }

            // hasActiveAppointments is always null here, so the appointment lookup runs on every
            // call that gets this far.
            if (hasActiveAppointments == null)
            {
                if (appObject.DataAccess is IResourceSchedulingDataAccess)
                {
                    var appts = (appObject.DataAccess as IResourceSchedulingDataAccess).GetAppointmentsForQuote(quote.QuotationID);
                    foreach (AppointmentObject appt in appts)
                    {
                        if (appt.Status == AppointmentStatus.Active)
                        {
                            hasActiveAppointments = true;
                            break;
                        }
                    }
                }
                else
                    return false;

                if (hasActiveAppointments == null)
                    return false;
            }

            // Both values are non-null at this point, because each null case has already returned
            // false.
            if (lineListHasServiceLines.Value && hasActiveAppointments.Value)
                return true;
        }
        return false;
    }

    #region Cancel Quote / Cancel Lines
    public static QuoteCancellationInputParams GetQuoteCancellationInfo(clsApplicationObject appObject, clsQuotation quote, AProgrammingPoints programmingPoints, bool readOnly)
    {
        // Wraps the app object and quote in a CancelQuoteInfo whose third argument is null, then
        // uses the main overload.
        return GetQuoteCancellationInfo(new CancelQuoteInfo(appObject, quote, null), programmingPoints, readOnly);
    }

    public static QuoteCancellationInputParams GetQuoteCancellationInfo(CancelQuoteInfo cancelQuoteInfo, AProgrammingPoints programmingPoints, bool readOnly)
    {
        clsQuotation quote = cancelQuoteInfo.Quote;
        clsApplicationObject appObject = cancelQuoteInfo.AppObject;

        QuoteCancellationInputParams qcip = new QuoteCancellationInputParams(cancelQuoteInfo);

        foreach (clsLineItemMaster lim in quote.LineItemMasters)
        {
            // Any result other than CanBeCanceled or CannotBeCanceled (for example
            // CanBeUncanceled) puts the master in neither list.
            CanLineBeCanceled canceledReason = LineItemMasterHelper.LineCanBeCanceled(appObject, quote, lim, readOnly, programmingPoints);
            if (canceledReason == CanLineBeCanceled.CanBeCanceled)
                qcip.CancellableLines.Add(lim);
            else if (canceledReason == CanLineBeCanceled.CannotBeCanceled)
                qcip.UncancellableLines.Add(lim);
        }
        qcip.HasCancellableLines = qcip.CancellableLines.Count > 0;
        qcip.HasUncancellableLines = qcip.UncancellableLines.Count > 0;

        // Set whenever no master is blocked, including when nothing is cancellable. For example, 2
        // CanBeCanceled plus 1 CanBeUncanceled gives HasCancellableLines true and
        // CancelEntireQuote true.
        qcip.CancelEntireQuote = !qcip.HasUncancellableLines;

        return qcip;
    }
    #endregion

    #region Uncancel Quote / Uncancel Lines
    public static QuoteUncancellationInputParams GetQuoteUncancellationInfo(clsApplicationObject appObject, clsQuotation quote, AProgrammingPoints programmingPoints, bool readOnly)
    {
        return GetQuoteUncancellationInfo(new CancelQuoteInfo(appObject, quote, null), programmingPoints, readOnly);
    }

    public static QuoteUncancellationInputParams GetQuoteUncancellationInfo(CancelQuoteInfo cancelQuoteInfo, AProgrammingPoints programmingPoints, bool readOnly)
    {
        clsQuotation quote = cancelQuoteInfo.Quote;
        clsApplicationObject appObject = cancelQuoteInfo.AppObject;

        QuoteUncancellationInputParams qucip = new QuoteUncancellationInputParams(cancelQuoteInfo);

        foreach (clsLineItemMaster lim in quote.LineItemMasters)
        {
            // Unlike the cancel pass, every master lands in exactly one of the two lists.
            if (LineItemMasterHelper.LineCanBeCanceled(appObject, quote, lim, readOnly, programmingPoints) == CanLineBeCanceled.CanBeUncanceled)
                qucip.UncancellableLines.Add(lim);
            else
                qucip.CannotBeUncancelledLines.Add(lim);
        }
        qucip.HasUncancelLines = qucip.UncancellableLines.Count > 0;
        qucip.HasCannotBeUncancelledLines = qucip.CannotBeUncancelledLines.Count > 0;

        // True only when every master can be uncanceled, or when the quote has no masters.
        qucip.UncancelEntireQuote = !qucip.HasCannotBeUncancelledLines;

        return qucip;
    }
    #endregion
}
