/*
 * Decides and updates the special-order (engineering) state of quotes, line item masters and line
 * items. Predicates check whether the user may edit special-order units, whether any line still
 * needs engineering, and whether approvals exist. Mutators clear approvals and reset statuses,
 * recursing into child lines when asked. Most operations come as overloads that walk quote, then
 * line item master, then line item, stopping at the first matching line.
 * CheckEditedLineForSpecialOrderChangesBeforeUpdatingQuote ties them together when an edited copy
 * replaces a line item master: it compares the old and new masters, clears approvals or resets
 * statuses, then moves the quote out of Engineering through UpdateQuoteAfterEngineering once no
 * line needs engineering.
 */
using System;
using ZALDETIA.ApplicationConfiguration.CustomProcess;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.IDataAccess;

namespace ZALDETIA.HelperClasses;

public class SpecialOrderHelper
{
    /// <summary>
    /// Starting from true with the non-short-circuit &amp; makes this a plain AND in which every
    /// operand, including the security check, is always evaluated. The result is true only when
    /// special order is enabled, the user is a manufacturer and the user has the Engineer right.
    /// </summary>
    public static bool CanEditSpecialOrderUnit(clsApplicationObject appObject)
    {
        var retVal = true;
        return retVal
               & appObject.AppConfig.SpecialOrder
               & appObject.User.Manufacturer
               & appObject.User.ValidateSecurity("Engineer");
    }

    /// <summary>
    /// For the master whose ID matches currentLIM, currentLIM itself is checked instead of the
    /// stored master, so an edited copy can be judged in its place. The loop stops at the first
    /// master with a line needing engineering, and a quote with no masters yields true.
    /// </summary>
    public static bool NoLinesNeedEngineering(clsApplicationObject appObject, clsQuotation quote, clsLineItemMaster currentLIM, Guid? skipLineItemID = null)
    {
        var retVal = true;

        foreach (clsLineItemMaster lim in quote.LineItemMasters)
        {
            if (lim.LineItemMasterID == currentLIM.LineItemMasterID)
            {
                retVal = NoLinesNeedEngineering(appObject, currentLIM, skipLineItemID);
            }
            else
            {
                retVal = NoLinesNeedEngineering(appObject, lim, skipLineItemID);
            }

            if (!retVal)
            {
                break;
            }
        }

        return retVal;
    }

    /// <summary>
    /// Only special-order lines whose ID is not skipLineItemID are considered, and child lines are
    /// not visited. The method returns false at the first such line that still needs engineering or
    /// whose approval has expired, and true otherwise, including for a master with no lines.
    /// </summary>
    public static bool NoLinesNeedEngineering(clsApplicationObject appObject, clsLineItemMaster lineItemMaster, Guid? skipLineItemID = null)
    {
        foreach (clsLineItem line in lineItemMaster.LineItems)
        {
            if (line.SpecialOrderUnit
                && line.LineItemID != skipLineItemID)
            {
                // In dynamic mode a line still needs engineering unless its status ID is the
                // configured Error status or it reports its process complete. The child-line
                // workflow setting is passed to that completeness check.
                if (appObject.AppConfig.UseDynamicSpecialOrderStatus)
                {
                    if (line.SpecialOrderStatusID != appObject.SpecialOrderStatuses.FindSpecialOrderID("Error")
                        && !line.IsSpecialOrderProcessComplete(appObject.AppConfig.GenerateWorkflowTasksForLineItemChildLines))
                    {
                        return false;
                    }
                }
                else if (line.specialOrderStatus != SpecialOrderStatus.Error
                         && line.specialOrderStatus != SpecialOrderStatus.Finished
                         && lineItemMaster.LastEngineeringTime != DateTime.MinValue
                         && line.Canceled != CanceledStatus.True)
                {
                    // In fixed-status mode a line still needs engineering while it is neither
                    // Error nor Finished and not canceled, but only once its master has a
                    // LastEngineeringTime set.
                    return false;
                }

                // A line have been marked for engineering and approved, but the approval have expired
                if (line.SpecialOrderApproval
                    && line.SpecialOrderExpireDate != DateTime.MinValue
                    && line.SpecialOrderExpireDate <= DateTime.Today)
                {
                    // An expiry date equal to today already counts as expired, while MinValue
                    // means the approval carries no expiry date.
                    return false;
                }
            }
        }

        return true;
    }

    /// <summary>
    /// The message is posted before the status is overwritten, because it depends on the quote
    /// still being in Engineering.
    /// </summary>
    public static void UpdateQuoteAfterEngineering(clsQuotation quote, clsApplicationObject appObject)
    {
        if (quote.Status == QuoteStatus.Engineering && appObject.RemoteDataAccessSQL != null)
        {
            // Post a message that the quote was Re-Engineered
            appObject.RemoteDataAccessSQL.PostEngineeringFinishedMessage(quote);
        }

        // The new status comes from the first milestone found, in this order: order date, booked,
        // contract date, certified, and otherwise None. For example, a quote with a contract date
        // and WasCertified set becomes Contracted, because the contract check runs first.
        if (quote.FirstOrderDate != DateTime.MinValue)
        {
            quote.Status = QuoteStatus.Ordered;
        }
        else if (quote.WasBooked)
        {
            quote.Status = QuoteStatus.Booked;
        }
        else if (quote.ContractDate != DateTime.MinValue)
        {
            quote.Status = QuoteStatus.Contracted;
        }
        else if (Convert.ToBoolean(quote.WasCertified))
        {
            quote.Status = QuoteStatus.Certified;
        }
        else
        {
            quote.Status = QuoteStatus.None;
        }
    }

    /// <summary>
    /// A quote-level special-order flag or a user-requested review counts as engineering even when
    /// no line is a special-order unit.
    /// </summary>
    public static bool QuoteHasEngineering(clsQuotation quote, bool checkChildLines = false)
    {
        if (quote.SpecialOrderQuote || quote.SpecialOrderUserRequestedReview)
        {
            return true;
        }

        return QuoteHasEngineeringLines(quote, checkChildLines);
    }

    public static bool QuoteHasEngineeringLines(clsQuotation quote, bool checkChildLines = false)
    {
        foreach (clsLineItemMaster lim in quote.LineItemMasters)
        {
            if (LineHasEngineering(lim, checkChildLines))
            {
                return true;
            }
        }

        return false;
    }

    /// <summary>
    /// checkChildLines is passed to each line's IsSpecialOrderUnit. A master with no lines yields
    /// false.
    /// </summary>
    public static bool LineHasEngineering(clsLineItemMaster lim, bool checkChildLines = false)
    {
        foreach (clsLineItem line in lim.LineItems)
        {
            if (line.IsSpecialOrderUnit(checkChildLines))
            {
                return true;
            }
        }

        return false;
    }

    /// <summary>
    /// A master counts as in engineering only while the quote is in Engineering and some line,
    /// child lines included, is a special-order unit. Its LastEngineeringTime must also be set and
    /// must not be later than the quote's EngineeringDate.
    /// </summary>
    public static bool LineIsInEngineering(clsLineItemMaster lim, clsQuotation quote)
    {
        return quote.Status == QuoteStatus.Engineering
               && LineHasEngineering(lim, true)
               && lim.LastEngineeringTime != DateTime.MinValue
               && lim.LastEngineeringTime <= quote.EngineeringDate;
    }

    public static void RemoveSpecialOrderApproval(clsLineItemMaster lim, clsQuotation quote, clsApplicationObject appObject, bool includeChildLines = false)
    {
        foreach (clsLineItem line in lim.LineItems)
        {
            RemoveSpecialOrderApproval(line, quote, appObject, includeChildLines);
        }
    }

    /// <summary>
    /// The status reset runs after the approval and completion flags are cleared, because
    /// ResetSpecialOrderStatuses resets a special-order line only when both flags are false. In the
    /// reverse order an approved line would keep its old status.
    /// </summary>
    public static void RemoveSpecialOrderApproval(clsLineItem line, clsQuotation quote, clsApplicationObject appObject, bool includeChildLines = false)
    {
        line.SpecialOrderApproval = false;
        line.SpecialOrderProcessComplete = false;
        ResetSpecialOrderStatuses(line, appObject);
        line.SpecialUnitPricingSet = false;
        line.SpecialOrderOpened = false;
        line.SpecialOrderEmailSent = DateTime.MinValue; // Reset
        if (appObject.AppConfig.EnableCustomProcessWF)
        {
            // When the custom process workflow is enabled, the line's tasks are also removed from
            // the quote's workflow info.
            QuoteWFInfo.RemoveAllCustomProcessTasksForLine(quote.QuoteWFInfo, line.LineItemID);
        }

        // The same includeChildLines value is passed down, so the whole subtree is cleared.
        if (includeChildLines)
        {
            foreach (clsLineItem childLine in line.LineItems)
            {
                RemoveSpecialOrderApproval(childLine, quote, appObject, includeChildLines);
            }
        }
    }

    public static void ResetSpecialOrderStatuses(clsLineItemMaster lim, clsApplicationObject appObject, bool includeChildLines = false)
    {
        foreach (clsLineItem line in lim.LineItems)
        {
            ResetSpecialOrderStatuses(line, appObject, includeChildLines);
        }
    }

    /// <summary>
    /// A special-order line with neither approval nor a completed process goes back to
    /// NeedsEngineering. In dynamic mode its status ID becomes the default PurchaseOrderLine status
    /// unless dynamicStatusIsAlreadySet; in fixed mode it becomes 0. Approved or completed
    /// special-order lines are left unchanged, and non-special-order lines are cleared to None and
    /// 0.
    /// </summary>
    public static void ResetSpecialOrderStatuses(clsLineItem line, clsApplicationObject appObject, bool includeChildLines = false, bool dynamicStatusIsAlreadySet = false)
    {
        if (line.SpecialOrderUnit)
        {
            if (!line.SpecialOrderApproval && !line.SpecialOrderProcessComplete)
            {
                line.specialOrderStatus = SpecialOrderStatus.NeedsEngineering;
                if (appObject.AppConfig.UseDynamicSpecialOrderStatus)
                {
                    if (!dynamicStatusIsAlreadySet)
                    {
                        line.SpecialOrderStatusID = appObject.SpecialOrderStatuses.DefaultStatusID(SpecialOrderTypes.PurchaseOrderLine);
                    }
                }
                else
                {
                    line.SpecialOrderStatusID = 0;
                }
            }
        }
        else
        {
            line.specialOrderStatus = SpecialOrderStatus.None;
            line.SpecialOrderStatusID = 0;
        }

        if (includeChildLines)
        {
            foreach (clsLineItem childLine in line.LineItems)
            {
                // dynamicStatusIsAlreadySet is not forwarded, so any child line that needs a reset
                // gets the default dynamic status ID.
                ResetSpecialOrderStatuses(childLine, appObject, includeChildLines);
            }
        }
    }

    public static bool HasApprovedSpecialOrderLine(clsQuotation quote, clsApplicationObject appObject)
    {
        foreach (clsLineItemMaster lim in quote.LineItemMasters)
        {
            if (HasApprovedSpecialOrderLine(lim, appObject))
            {
                return true;
            }
        }

        return false;
    }

    /// <summary>
    /// A null master counts as having no approved line.
    /// </summary>
    public static bool HasApprovedSpecialOrderLine(clsLineItemMaster lim, clsApplicationObject appObject)
    {
        if (lim != null)
        {
            foreach (clsLineItem line in lim.LineItems)
            {
                if (HasApprovedSpecialOrderLine(line, appObject))
                {
                    return true;
                }
            }
        }

        return false;
    }

    /// <summary>
    /// Both checks receive the child-line workflow setting, and a null line yields false.
    /// </summary>
    public static bool HasApprovedSpecialOrderLine(clsLineItem lineItem, clsApplicationObject appObject)
    {
        return lineItem != null
               && lineItem.IsSpecialOrderUnit(appObject.AppConfig.GenerateWorkflowTasksForLineItemChildLines)
               && lineItem.IsSpecialOrderApproved(appObject.AppConfig.GenerateWorkflowTasksForLineItemChildLines);
    }

    /// <summary>
    /// Access is granted through the Engineer group when the step allows it, or when the step's
    /// Users collection contains the hash code of the lower-cased user name. The user name is
    /// lower-cased before hashing, so its case does not matter. A null step denies access.
    /// </summary>
    public static bool UserHasAccessToStep(clsApplicationObject appObject, CustomProcessStep step)
    {
        var retVal = step != null;
        if (retVal)
        {
            retVal = (step.UseEngineerGroupForSecurity && appObject.User.ValidateSecurity("Engineer"))
                     || step.Users.Contains(appObject.User.UserName.ToLower().GetHashCode());
        }

        return retVal;
    }

    /// <summary>
    /// Applies the same access rule as the overload above, for the dynamic step type.
    /// </summary>
    public static bool UserHasAccessToStep(clsApplicationObject appObject, CustomProcessStepDynamic step)
    {
        var retVal = step != null;
        if (retVal)
        {
            retVal = (step.UseEngineerGroupForSecurity && appObject.User.ValidateSecurity("Engineer"))
                     || step.Users.Contains(appObject.User.UserName.ToLower().GetHashCode());
        }

        return retVal;
    }

    /// <summary>
    /// A configuration that always removes approval overrides both manufacturer status and the
    /// CanKeepSpecialOrderApprovalOnCopy right.
    /// </summary>
    public static bool UserHasOptionToKeepSpecialOrderApproval(clsApplicationObject appObject)
    {
        return !appObject.AppConfig.AlwaysRemoveSpecialOrderApproval && (appObject.User.Manufacturer || appObject.User.ValidateSecurity("CanKeepSpecialOrderApprovalOnCopy"));
    }

    /// <summary>
    /// At most one branch runs, tried in order. If the old master was in engineering and the new
    /// one has no special-order unit, its workflow engineering and tasks are cancelled and
    /// approvals cleared. If special order was removed from a master not in engineering, approvals
    /// are cleared. If approval is not kept and the old master had an approved line, engineering is
    /// cancelled and rechecked and approvals cleared. If special order was newly added, statuses
    /// are reset. Afterwards the quote's status is updated if needed.
    /// </summary>
    public static void CheckEditedLineForSpecialOrderChangesBeforeUpdatingQuote(clsLineItemMaster newLIM, clsQuotation quote, clsLineItemMaster oldLine, clsApplicationObject appObject, bool keepSpecialOrderApproval)
    {
        // This is computed from oldLine before anything is changed.
        var lineWasInEngineering = LineIsInEngineering(oldLine, quote);
        var finishedEngineering = false;

        if (lineWasInEngineering && !newLIM.HasSpecialOrderUnit())
        {
            if (appObject.AppConfig.EnableCustomProcessWF)
            {
                WorkflowHelperShared.CancelLineItemMasterEngineering(quote.QuoteWFInfo, oldLine, quote, appObject, null, null);
                WorkflowHelperShared.RemoveAllCustomProcessTasksForLIM(quote.QuoteWFInfo, oldLine, appObject);
            }

            RemoveSpecialOrderApproval(newLIM, quote, appObject, true);
        }
        else if (oldLine.HasSpecialOrderUnit() && !newLIM.HasSpecialOrderUnit())
        {
            RemoveSpecialOrderApproval(newLIM, quote, appObject, true);
        }
        else if (!keepSpecialOrderApproval && HasApprovedSpecialOrderLine(oldLine, appObject)) // Pricing change or addition to engineering line
        {
            // If the line is in engineering and already has special order, we need to cancel engineering and then reenter engineering
            if (appObject.AppConfig.EnableCustomProcessWF)
            {
                // Mark the engineering as checked in
                WorkflowHelperShared.CancelLineItemMasterEngineering(quote.QuoteWFInfo, newLIM, quote, appObject, null, null);
                // finishedEngineering is set by reference here, and if true it later forces the
                // status update even when some line still needs engineering.
                WorkflowHelperShared.CheckEngineeringComplete(quote.QuoteWFInfo, null, ref finishedEngineering, quote, appObject, null, null);
            }

            RemoveSpecialOrderApproval(newLIM, quote, appObject, true);
        }
        else if (!lineWasInEngineering && newLIM.HasSpecialOrderUnit()) // We added Special order to a line that was not previously in engineering
        {
            foreach (clsLineItem line in newLIM.LineItems)
            {
                // A positive status ID other than Error is treated as already set, so
                // ResetSpecialOrderStatuses keeps it instead of replacing it with the default.
                var inAppliedStatus = line.SpecialOrderStatusID > 0 &&
                                      line.SpecialOrderStatusID != appObject.SpecialOrderStatuses.FindSpecialOrderID("Error");
                ResetSpecialOrderStatuses(line, appObject, true, inAppliedStatus);
            }
        }

        // We might have removed the need for engineering on all lines
        if (quote.Status == QuoteStatus.Engineering && (NoLinesNeedEngineering(appObject, quote, newLIM) || finishedEngineering))
        {
            // newLIM is passed so that the edited master stands in for the stored master with the
            // same ID during the check.
            UpdateQuoteAfterEngineering(quote, appObject);
        }
    }
}
