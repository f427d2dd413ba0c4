/*
 * Static helpers that act on quote lines, where a line item master holds a list of line items that
 * may nest child items. The checks decide whether a line can be canceled or deleted, and the
 * cancel flow uses them before it zeroes quantities, adds a cancellation fee line, and then
 * deletes the line or flags it canceled. Quantity changes pass through the same recursive quantity
 * and extended-price routines, and service lines are repriced from their touch times. Programming
 * point hooks are called at set points and can veto, replace or extend the results. Further
 * helpers set date and availability messages, export drawings, check PK versions and regenerate
 * line item IDs.
 */
using ZALDETIA.CallOldParadigm;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.HelperClasses.Resources;
using WeltaRia;
using WeltaRia.ProgrammingPoints;
using DorroTo.RenderControl.DrawDXF;
using DorroTo.RenderControl;
using ZALDETIA.ApplicationObject;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.User;
using System;
using System.IO;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.Text;
using System.Text.RegularExpressions;
using System.Windows.Forms;
namespace ZALDETIA.HelperClasses
{
    /// <summary>
    /// Holds no state of its own; every method works only on the quote, line and application
    /// objects passed in.
    /// </summary>
    public static class LineItemMasterHelper
    {
        /// <summary>
        /// Each check below overwrites canCancel instead of returning early, so the last matching
        /// check sets the value. The programming points hook then receives that value and its
        /// answer is returned, so it has the final say.
        /// </summary>
        public static CanLineBeCanceled LineCanBeCanceled(clsApplicationObject appObject, clsQuotation quote, clsLineItemMaster lineItemMaster, bool readOnly, AProgrammingPoints programmingPoints)
        {
            // The user is needed later for the manufacturer and CustomLineItem permission checks
            // on each line item.
            var user = appObject.User;
            var appConfig = appObject.AppConfig;
            // When the cancel fee setting is on, a locked line or one missing its PK is not
            // blocked here, because cancelling it produces a fee line instead.
            bool cancelFee = appConfig.PromptForCancelFeeIfPastLRD;
            var canCancel = CanLineBeCanceled.CanBeCanceled;

            //Is this a BOM line?
            if (lineItemMaster == null || lineItemMaster.LineItems == null || lineItemMaster.LineItems.Count == 0)
            {
                // A master with no line items is treated as a BOM line and cannot be canceled.
                canCancel = CanLineBeCanceled.CannotBeCanceled;
            }

            //Is the quote read only?
            if (readOnly)
            {
                canCancel = CanLineBeCanceled.CannotBeCanceled;
            }

            //Is the app configuration disabled?
            if (appObject.ApplicationDisabled)
            {
                canCancel = CanLineBeCanceled.CannotBeCanceled;
            }

            //Are all the line items cancelled or deleted?
            bool bAllLinesCancelled = true;
            // Both flags start true and each is cleared by the first line that breaks it. With an
            // empty list both stay true, so the result becomes AlreadyDeleted.
            bool bAllLinesDeleted = true;
            foreach (clsLineItem line in lineItemMaster.LineItems)
            {
                if (line.Canceled != CanceledStatus.True) { bAllLinesCancelled = false; }
                if (!line.Deleted) { bAllLinesDeleted = false; }
                // Once both flags are false no later line can change either of them, so the scan
                // stops.
                if (bAllLinesCancelled == false && bAllLinesDeleted == false) { break; }
            }
            if (bAllLinesCancelled == true) { canCancel = CanLineBeCanceled.AlreadyCanceled; }
            // This runs after the cancelled check, so a line that is both all canceled and all
            // deleted reports AlreadyDeleted.
            if (bAllLinesDeleted== true) { canCancel = CanLineBeCanceled.AlreadyDeleted; }

            //Is this a line from a manufacturer?
            if (lineItemMaster.IsDealerVendorLine)
            {
                canCancel = CanLineBeCanceled.CannotBeCanceled;
                //To Let a dealer not be able to cancel lines that comes from the manufacturer
            }

            //Are they allowed to cancel lines? (Cancel, cancel fee, 0 qty)
            if (!appConfig.EnableLineItemCancelButton && !appConfig.EnableLineItemZeroQtyCancel)
            {
                // Cancelling needs at least one of the two cancel methods to be on: the cancel
                // button or a zero quantity cancel.
                canCancel = CanLineBeCanceled.CannotBeCanceled;
            }

            //Is the line locked or does it have missing PK?
            if (lineItemMaster.IsLocked || lineItemMaster.MissingPK)
            {
                // Locked or missing-PK lines stay cancellable when a cancel fee will be charged,
                // or when the master is a contract adjustment or a return line.
                if (!cancelFee)
                {
                    if (!lineItemMaster.ContractAdjustment && lineItemMaster.ReturnLIM == ReturnLIMTypes.None)
                    {
                        canCancel = CanLineBeCanceled.CannotBeCanceled;
                    }
                }
            }

            //Are any of the lines installable, or user context mismatched (does this apply to cancel?), or not enough out of secruity?
            foreach (clsLineItem line in lineItemMaster.LineItems)
            {
                // This pass over the line items blocks the cancel if any single item matches one
                // of the conditions below.
                if (line.Installable == Installable.Installable)
                {
                    canCancel = CanLineBeCanceled.CannotBeCanceled;
                }

                if (line.ConfiguratorType == ConfiguratorTypes.ChargeLine)
                {
                    canCancel = CanLineBeCanceled.CannotBeCanceled;
                }

                // Charge lines and both quick pick types can never be cancelled from here.
                switch (line.ConfiguratorType)
                {
                    case ConfiguratorTypes.ChargeLine:
                    case ConfiguratorTypes.QuickPick:
                    case ConfiguratorTypes.QuickPickSearchPrice:
                        canCancel = CanLineBeCanceled.CannotBeCanceled;
                        break;
                }

				//TFS #40851: If line item is manufacturer user has created dealer shouldn't be able to cancel
				if (line.ConfiguratorType == ConfiguratorTypes.ManufacturerSpecial && line.CreatedByInternalUser && !user.Manufacturer)
				{
					// A manufacturer special item created by an internal user can be cancelled
					// only by a manufacturer user.
					canCancel = CanLineBeCanceled.CannotBeCanceled;
				}

				// TFS #43493: Not able to line unbundle in the quote detail
				// TFS #114808: Error when user can't edit line items to not change product break down
				// So, we should not be allowed to cancel the line here if user doesn't have permission, it has to happen beforehand, because the user may only have limited permission like Change Product Break Down, in which case we would be left in a broken state.
				if (line.ConfiguratorType == ConfiguratorTypes.User && !user.ValidateSecurity("CustomLineItem"))
				{
					// A user-defined item needs the CustomLineItem permission. This check is made
					// before any change, so a user with narrower rights is refused at the start
					// and not part way through.
					canCancel = CanLineBeCanceled.CannotBeCanceled;
				}
			}

            //Allow something to set if Line Item can be cancelled or not
            if (programmingPoints != null)
            {
                // The computed result goes to the hook with the call's inputs, so custom code can
                // see why the value was chosen and replace it.
                LineCancellationInputParams paramInfo = new LineCancellationInputParams(appObject, quote, lineItemMaster, readOnly, canCancel);
                canCancel = programmingPoints.LineCanBeCanceled(paramInfo);
            }

            return canCancel;

		}

		public static bool UseCancelFee(clsLineItemMaster line, clsApplicationObject appObject)
        {
            // True only when the setting is on, an earliest last revision date has been set, and
            // that date is before today. For example, a date of yesterday returns true, while a
            // date of today or an unset MinValue returns false.
            return (appObject.AppConfig.PromptForCancelFeeIfPastLRD &&
                    line.EarliestLastRevisionDate != DateTime.MinValue &&
                    line.EarliestLastRevisionDate < DateTime.Today);
        }

        public static string GetCancelConfirmationPrompt(clsLineItemMaster lim, clsApplicationObject appObject, bool forCancel, out string popupTitle)
        {
            string cancelLineItemPrompt;

            // The title defaults to the cancel text and is switched to the uncancel text only when
            // forCancel is false.
            popupTitle = Strings.CancelLineItem;

            if (!forCancel)
            {
                popupTitle = Strings.UnCancelLineItem;
            }

            if (lim == null)
            {
                // A null master means several lines are selected, so the plural prompt is used and
                // no line number goes into the text.
                cancelLineItemPrompt = forCancel ? Strings.CancelLinePromptMultiple : Strings.UnCancelLinePromptMultiple;
            }
            else
            {
                if (forCancel)
                {
                    if (UseCancelFee(lim, appObject))
                    {
                        // Past the last revision date a normal cancel is replaced by a cancel fee,
                        // so the prompt asks whether to continue instead of naming the line.
                        cancelLineItemPrompt = Strings.LineIsPastLRDAndCanNoLongerBeCancelledDoYouWantToContinue;
                    }
                    else
                    {
                        cancelLineItemPrompt = string.Format(Strings.CancelLinePrompt, lim.NumberForDisplay.ToString());
                    }
                }
                else
                {
                    cancelLineItemPrompt = string.Format(Strings.UnCancelLinePrompt, lim.NumberForDisplay.ToString());
                }
            }

            return cancelLineItemPrompt;
        }

        /// <summary>
        /// Runs the whole cancel or uncancel flow in a fixed order: the permission and lock check,
        /// the cancel fee, zeroing the quantity, the before hooks, then a hard delete or a status
        /// change, then the after hooks. Returns false when the check fails or a hook vetoes.
        /// Results such as HardDeleted and CanceledFeeLIM are written back to the parameter object.
        /// </summary>
        public static bool SetLineCancelledStatus(SetLineCanceledParams lineCancelParams)
        {
            clsLineItemMaster lim = lineCancelParams.LIM;
            if (lim == null) { return false; }

            // The fee decision is made once here and used both by the lock check and by the fee
            // step below.
            bool cancelFee = UseCancelFee(lineCancelParams.LIM, lineCancelParams.AppObject);

            // On failure this check writes a FailureMessage into the parameters and returns false,
            // so the caller can show why.
            if (LineCanBeCanceledReactive(lim, lineCancelParams, cancelFee))
            {
                var newQuantity = 0f;
                // A cancel sets the quantity to 0 and an uncancel restores it to 1; any status
                // other than False is treated as a cancel.
                if (lineCancelParams.CancelledStatus == CanceledStatus.False) { newQuantity = 1f; }

                if (cancelFee && lineCancelParams.CancelledStatus == CanceledStatus.True)
                {
                    // A fee needs a source: either a UI callback that is allowed to show, or a
                    // preset amount. Without one the cancel stops with an exception.
                    if ((lineCancelParams.SuppressUI || lineCancelParams.ShowCancelFee == null) && !lineCancelParams.PresetCancelFee.HasValue)
                    {
                        throw new Exception(Strings.ThePromptForCancelFeeIfPastLRDConfigSettingCannotBeUsedInConjunctionWithStandardQuoteCancelFunctionality);
                    }

                    // This runs before the zero quantity step below, so the fee prompt is given
                    // the line's total at its current quantity.
                    AddCancelledLineInfo(lineCancelParams);
                }

                if (lineCancelParams.AppObject.AppConfig.EnableLineItemZeroQtyCancel)
                {
                    // The multi-item and single-item branches make the same updates: the master
                    // quantity, then each item's quantity and extended prices recursively. A
                    // master with no items is left unchanged.
                    if (lim.LineItemCount() > 1)
                    {
                        lim.Quantity = newQuantity;
                        for (int x = 0; x < lim.LineItemCount(); ++x)
                        {
                            var oLine = (clsLineItem)lim.LineItems[x];
                            SetLineItemQuantity(oLine, newQuantity, lim, lineCancelParams.AppObject, lineCancelParams.Quote);
                            SetLineItemExtendedPrices(oLine, lineCancelParams.AppObject, lineCancelParams.Quote);
                        }
                    }
                    else if (lim.LineItemCount() == 1)
                    {
                        lim.Quantity = newQuantity;
                        var oLine = (clsLineItem)lim.LineItems[0];
                        SetLineItemQuantity(oLine, newQuantity, lim, lineCancelParams.AppObject, lineCancelParams.Quote);
                        SetLineItemExtendedPrices(oLine, lineCancelParams.AppObject, lineCancelParams.Quote);
                    }
                }

                // The before hooks get the quote, master, second measure and suppress-UI flag, and
                // either one can stop the flow by returning false.
                var litemcBefore = new BeforeLineItemCancelParameters(lineCancelParams.Quote, lim, lineCancelParams.AppObject, lineCancelParams.SecondMeasure, lineCancelParams.SuppressUI);
                if (lineCancelParams.CancelledStatus == CanceledStatus.True)
                {
                    if (!lineCancelParams.ProgrammingPoints.BeforeLineItemCancel(litemcBefore))
                    {
                        return false;
                    }
                }
                else if (lineCancelParams.CancelledStatus == CanceledStatus.False && 
                    !lineCancelParams.ProgrammingPoints.BeforeLineItemUncancel(litemcBefore))
                {
                    return false;
                }

                var lineItemParams = new LineItemMasterRelatedParams(lineCancelParams.AppObject, lineCancelParams.Quote, lineCancelParams.LIM);
                // A customer cancel is never hard deleted. Other cancels delete the master
                // outright when the hook allows it, and mark HardDeleted so the caller knows the
                // line no longer exists.
                if (!lineCancelParams.CustomerCancel &&
                    lineCancelParams.CancelledStatus == CanceledStatus.True &&
                    lineCancelParams.ProgrammingPoints.LineItemCancelCanDelete(lineItemParams))
                {
                    // Passes false for the invalid-line flag and uses the configured renumbering
                    // setting.
                    DeleteItemGuts(lineCancelParams.Quote, lim, false, lineCancelParams.AppObject.AppConfig.ResetNumberAfterDelete);
                    lineCancelParams.HardDeleted = true;
                }
                else
                {
                    foreach (clsLineItem li in lim.LineItems)
                    {
                        // Each top-level item and all of its children get the new status.
                        SetCancelledStatusForLIAndChildren(li, lineCancelParams.CancelledStatus, lineCancelParams.CustomerCancel);
                    }
                }

                var litemc = new AfterLineItemCancelParameters(lineCancelParams.Quote, lineCancelParams.LIM, lineCancelParams.AppObject, lineCancelParams.SecondMeasure, lineCancelParams.SuppressUI);
                if (lineCancelParams.CancelledStatus == CanceledStatus.True)
                {
                    // After a cancel the result of the after hook is not checked, so the method
                    // reports success either way.
                    lineCancelParams.ProgrammingPoints.AfterLineItemCancel(litemc);
					return true;
				}
                else if (lineCancelParams.CancelledStatus == CanceledStatus.False && !lineCancelParams.ProgrammingPoints.AfterLineItemUncancel(litemc))
                {
                    // Only the uncancel after hook can turn the result into false.
                    return false;
                }
            }
            else
            {
                return false;
            }
            return true;
        }

	    /// <summary>
	    /// Checks made when a cancel is actually applied, not when a button is shown. Only the
	    /// first line item's configurator type is checked, and the lock rule is the stricter form
	    /// used when no cancel fee applies.
	    /// </summary>
	    private static bool LineCanBeCanceledReactive(clsLineItemMaster line, SetLineCanceledParams cancelParams, bool cancelFee)
        {
            if (line.LineItems.Count > 0)
            {
                var item = (clsLineItem)line.LineItems[0];

                switch (item.ConfiguratorType)
                {
                    // User lines need the CustomLineItem permission, and service order lines may
                    // only be cancelled by a manufacturer user.
                    case ConfiguratorTypes.User when !cancelParams.AppObject.User.ValidateSecurity("CustomLineItem"):
                        cancelParams.FailureMessage = Strings.PermissionDenied;
                        return false;
                    case ConfiguratorTypes.ServiceOrder
                        when !cancelParams.AppObject.User.Manufacturer:
                        cancelParams.FailureMessage = Strings.PermissionDenied;
                        return false;
                    case ConfiguratorTypes.ChargeLine:
                    case ConfiguratorTypes.QuickPick:
                    case ConfiguratorTypes.QuickPickSearchPrice:
                        cancelParams.FailureMessage = Strings.PermissionDenied;
                        return false;
                }
            }

            // Contract adjustments and return lines skip the lock check entirely.
            if (!line.ContractAdjustment && line.ReturnLIM == ReturnLIMTypes.None)
            {
                if (line.IsLocked || line.MissingPK)
                {
                    if (!cancelFee)
                    {
                        // A locked or missing-PK line passes only when no fee applies and it is a
                        // dealer vendor line with nothing in production.
                        if (!line.IsDealerVendorLine || line.HasLineInProduction)
                        {
                            cancelParams.FailureMessage = Strings.TheLineItemMasterIsLocked;
                            return false;
                        }
                    }
                }
            }
            return true;
        }

        /// <summary>
        /// Works out the cancel fee and, when it is above zero, adds it to the quote as a new
        /// one-item master. The new master is stored in CanceledFeeLIM for the caller.
        /// </summary>
        private static void AddCancelledLineInfo(SetLineCanceledParams lineParams)
        {
            var lim = lineParams.LIM;

            double cancelFee = 0;
            // The UI callback is tried first and the preset amount only when the UI is suppressed
            // or has no callback.
            if (!lineParams.SuppressUI && lineParams.ShowCancelFee != null)
            {
                double spTotal = 0;
                foreach (clsLineItem li in lim.LineItems)
                {
                    spTotal += li.CustomerPrice;
                }

                // The callback is given the application icon and the line total: the sum of each
                // top-level item's customer price times the master quantity. For example, items
                // priced 100 and 50 on a master of quantity 2 pass 300.
                cancelFee = lineParams.ShowCancelFee(lineParams.AppObject.AppConfig.ApplicationIconActual, spTotal * lim.Quantity);
            }
            else if (lineParams.PresetCancelFee.HasValue)
            {
                cancelFee = lineParams.PresetCancelFee.Value;
            }
            
            // A fee of zero or less, including a declined prompt that returns 0, adds no line.
            if (cancelFee > 0)
            {
                // The fee master takes the quote's next free line number; its single item is
                // numbered -1 and typed CancellationFee.
                var newLim = new clsLineItemMaster(lineParams.Quote.NextLineItemMasterNumber);
                var newLI = new clsLineItem
                {
                    Quantity = 1,
                    CustomerPrice = cancelFee,
                    CustomerListPrice = cancelFee,
                    CustomerExtendedPrice = cancelFee,
                    ListPrice = cancelFee, //this serves as the internal price so that this amount will come through on MAV reporting, etc
                    ConfiguratorType = ConfiguratorTypes.CancellationFee,
                    Description = "Cancellation Fee for line " + lim.NumberForDisplay,
                    Number = -1
                };

                newLim.AddLineItem(newLI);
                lineParams.Quote.AddLineItemMaster(newLim);
                lineParams.CanceledFeeLIM = newLim;

                if ((lineParams.Quote.FirstOrderDate == DateTime.MinValue) &&
                    (!lineParams.Quote.WasBooked))
                {
                    // Lines are renumbered only while the quote has never been ordered or booked,
                    // so order and booking line numbers stay stable.
                    lineParams.Quote.ResetLineItemMasterNumber();
                }
            }
        }

		/// <summary>
		/// Removes a master from the quote and then decides whether the remaining lines are
		/// renumbered. The invalid-line flag is not read in this method.
		/// </summary>
		public static void DeleteItemGuts(clsQuotation oQuote, clsLineItemMaster oLIM, bool bInvalidLineItemDelete, bool bResetNumberAfterDelete)
        {
            oQuote.DeleteLineItemMaster(oLIM);

            if (oQuote.Status == QuoteStatus.Contract || oQuote.Status == QuoteStatus.Submitted)
            {
                // For contract or submitted quotes the status check always passes, so renumbering
                // happens when the setting asks for it or when the quote has never been ordered.
                if (bResetNumberAfterDelete || (oQuote.FirstOrderDate == DateTime.MinValue && oQuote.Status != QuoteStatus.PurchaseOrder))
                {
                    oQuote.ResetLineItemMasterNumber();
                }
            }
            else if (oQuote.FirstOrderDate == DateTime.MinValue && oQuote.Status != QuoteStatus.PurchaseOrder)
            {
                // For other statuses renumbering happens only when the quote was never ordered and
                // is not a purchase order; the setting is not consulted.
                oQuote.ResetLineItemMasterNumber();
            }
        }

        /// <summary>
        /// Sets the status on the item and all of its descendants, depth first.
        /// </summary>
        private static void SetCancelledStatusForLIAndChildren(clsLineItem oLI, CanceledStatus cancelledStatus, bool customerCancel)
        {
            oLI.Canceled = cancelledStatus;

            // The vendor-independent flag is set only for a customer cancel. An uncancel, or a
            // cancel that is not a customer cancel, clears it to False.
            if ((cancelledStatus == CanceledStatus.True) & customerCancel)
            {
                oLI.VendorIndependentCanceled = CanceledStatus.True;
            }
            else
            {
                oLI.VendorIndependentCanceled = CanceledStatus.False;
            }

            foreach (clsLineItem childOLI in oLI.LineItems)
            {
                SetCancelledStatusForLIAndChildren(childOLI, cancelledStatus, customerCancel);
            }
        }

        /// <summary>
        /// Sets one quantity on an item and every descendant; children get the same value and are
        /// not scaled.
        /// </summary>
        public static void SetLineItemQuantity(clsLineItem oLI, float quantity, clsLineItemMaster lim, clsApplicationObject appObject, clsQuotation quote)
        {
            // With touch time enabled, a service order item is repriced from its touch times
            // instead of only having its quantity set.
            if (oLI.ConfiguratorType == ConfiguratorTypes.ServiceOrder && appObject.AppConfig.TouchTimeConfiguration.Enabled)
            {
                ServiceLineChangeQuantity(oLI, lim, quantity, appObject, quote);
            }
            else if (oLI.ConfiguratorType != ConfiguratorTypes.Branch)
            {
                oLI.Quantity = quantity;
            }

            foreach (clsLineItem subOLI in oLI.LineItems)
            {
                SetLineItemQuantity(subOLI, quantity, lim, appObject, quote);
            }
        }

        /// <summary>
        /// Applies the master's current quantity to each top-level service order item. Nested items
        /// and other types are left alone.
        /// </summary>
        public static void ServiceLineChangeQuantity(clsApplicationObject appObject, clsQuotation quote, clsLineItemMaster lim)
        {
            float newQuantity = lim.Quantity;
            foreach (clsLineItem oLIChild in lim.LineItems)
            {
                if ((oLIChild.ConfiguratorType == ConfiguratorTypes.ServiceOrder) && appObject.AppConfig.TouchTimeConfiguration.Enabled)
                {
                    ServiceLineChangeQuantity(oLIChild, lim, newQuantity, appObject, quote);
                }
            }
        }

        /// <summary>
        /// Same as the overload above but with an explicit quantity, which may differ from the
        /// master's own.
        /// </summary>
        public static void ServiceLineChangeQuantity(clsApplicationObject appObject, clsQuotation quote, clsLineItemMaster lim, float newQuantity)
        {
            foreach (clsLineItem oLIChild in lim.LineItems)
            {
                if ((oLIChild.ConfiguratorType == ConfiguratorTypes.ServiceOrder) && appObject.AppConfig.TouchTimeConfiguration.Enabled)
                {
                    ServiceLineChangeQuantity(oLIChild, lim, newQuantity, appObject, quote);
                }
            }
        }

        /// <summary>
        /// Sets the service item's quantity and, when touch time is enabled, rebuilds its price
        /// from each touch time at the new whole-piece count.
        /// </summary>
        public static void ServiceLineChangeQuantity(clsLineItem serviceLine, clsLineItemMaster lim, float newQuantity, clsApplicationObject appObject, clsQuotation quote)
        {
            //Set the line and line item master quantites
            if (serviceLine.Quantity != newQuantity) { serviceLine.Quantity = newQuantity; }

            if (appObject.AppConfig.TouchTimeConfiguration.Enabled)
            {
                // A license ID is looked up only in the DCP user context; in other contexts 0 is
                // passed to the pricing call.
                var licenseID = 0;
                if (appObject.User.UserContext == UserContexts.DCP)
                {
                    licenseID = appObject.DataAccess.GetLicenseIDForClient(quote.ClientID, LicensedModules.Service.ToString());
                }

                // The master quantity follows the service item only when the master holds nothing
                // or holds only this item, so a master with several items keeps its own quantity.
                if ((lim.LineItems.Count == 0) || ((lim.LineItems.Count == 1) && (((clsLineItem)lim.LineItems[0]).LineItemID == serviceLine.LineItemID)))
                {
                    lim.Quantity = serviceLine.Quantity;
                }

                //The quantity has changed and the touch times are based on number of pieces, then we need to call the pricing again
                var intNewQuantity = Convert.ToInt32(Math.Floor(serviceLine.Quantity));
                float newPerTouchTimePerPiece = 0;
                float newPricePerHUPieces = 0;
                float dummyListPrice = 0;
                float perTimeTouchTimePiecesPrice = 0;
                int dummyPieces = 0;
                int totalTime = 0;
                // Each touch time's total time is written back. Its pieces price is added to the
                // total and, divided by the piece count, to the per-piece price. For example,
                // prices of 40 and 20 at 2 pieces give a total of 60 and a per-piece price of 30.
                foreach (LineItemTouchTime lineTouchTime in serviceLine.TouchTimes)
                {
                    //Run the pricing using a number
                    ParadigmPlus.PricingShared.CalculateTouchTimePricing(appObject, licenseID, intNewQuantity, serviceLine,
                        lineTouchTime, out dummyListPrice, out perTimeTouchTimePiecesPrice, out dummyPieces, out totalTime);
                    lineTouchTime.TotalTime = totalTime;
                    newPricePerHUPieces += perTimeTouchTimePiecesPrice;
                    newPerTouchTimePerPiece += perTimeTouchTimePiecesPrice / intNewQuantity;
                }

                // Existing dealer and customer price overrides are passed through so the update
                // can keep them.
                ParadigmPlus.PricingShared.UpdateServiceLineTouchTimePricing(serviceLine, newPerTouchTimePerPiece, newPricePerHUPieces,
                    serviceLine.OverrideDealerPrice, serviceLine.OverrideCustomerPrice);
            }
        }

        /// <summary>
        /// Sends a quantity change through the line's configurator and returns its success. The
        /// configurator may replace the master through the ref parameter and may set errorMessage.
        /// </summary>
        public static bool RunConfiguratorForLineItemMasterQuantityChange(clsQuotation quote, ref clsLineItemMaster lineItemMaster, clsApplicationObject appObject, AProgrammingPoints programmingPoints, 
            float newQuantity, ConfiguratorStruct configuratorStruct, string overrideCenterPointPath, ConfiguratorDataAccessModes? dataAccessMode, WebConfiguratorContext webContext, out string errorMessage)
        {
            errorMessage = string.Empty;

            // Service lines have no configurator to run, so they report success with no change.
            if (LineItemMasterHelper.IsServiceLine(lineItemMaster))
            {
                return true;
            }

            //Get the configurator to run
            ConfiguratorStructList configurators;
            // The local data store is preferred when present, otherwise the main data access is
            // used.
            if (appObject.LocalDataAccess != null)
            {
                configurators = appObject.LocalDataAccess.GetAllConfigurators(true, false);
            }
            else
            {
                configurators = appObject.DataAccess.GetAllConfigurators(true);
            }

            // When no configurator is given, the one matching the line's update configurator ID is
            // used; Find returns null if none matches.
            if (configuratorStruct == null)
            {
                var gLineConfiguratorID = lineItemMaster.GetConfiguratorIDForUpdates();
                configuratorStruct = configurators.Find(x => x.ConfiguratorID == gLineConfiguratorID);
            }
            // The lookup table is keyed by configurator ID. Hashtable.Add throws if two entries
            // share the same ID.
            var configuratorHashTable = new Hashtable();
            foreach (ConfiguratorStruct config in configurators)
            {
                configuratorHashTable.Add(config.ConfiguratorID, config);
            }

	        CallConfigurator configCall;
            configCall = new CallConfigurator(configuratorStruct, appObject, programmingPoints, quote, configuratorHashTable);

            // The data access mode is set only when one is supplied, so the call keeps its own
            // default otherwise.
            if (dataAccessMode != null)
            {
                configCall.DataAccessMode = (ConfiguratorDataAccessModes)dataAccessMode;
            }
            configCall.WebContext = webContext;
            configCall.CenterPointOverridePath = overrideCenterPointPath;

            return configCall.ApplyQuantityChange(ref lineItemMaster, newQuantity, ref errorMessage);
        }

        /// <summary>
        /// With a line item, only that item (and its children) gets the new quantity and the master
        /// quantity is set to match. Without one, every item on the master is scaled so its ratio
        /// to the master quantity is kept. Either way the matching quantity change hook runs, the
        /// return flag is updated, and margins are refreshed for the brand.
        /// </summary>
        public static void SetLineItemMasterQuantity(clsLineItemMaster lineItemMaster, clsLineItem lineItem, float newQuantity, clsApplicationObject appObject, clsQuotation quote, AProgrammingPoints programmingPoints)
        {
            bool bIsLineItemArgs = lineItem != null;
            // The old quantity comes from the item in line-item mode and from the master
            // otherwise. The hooks receive it to compare against the new value.
            float oldQty = lineItem != null ? lineItem.Quantity : lineItemMaster.Quantity;

            if (bIsLineItemArgs)
            {

                if (lineItemMaster != null)
                {
                    lineItemMaster.Quantity = newQuantity;
                }

                // Charge items are left unchanged unless the whole master is itself a charge line.
                if (IsChargeLine(lineItemMaster) || lineItem.ConfiguratorType != ConfiguratorTypes.ChargeLine)
                {
                    SetLineItemQuantity(lineItem, newQuantity, lineItemMaster, appObject, quote);
                    SetLineItemExtendedPrices(lineItem, appObject, quote);
                }
                programmingPoints.AfterLIQuantityChange(quote, lineItemMaster, appObject, oldQty);
            }
            else
            {
                lineItemMaster.Quantity = newQuantity;

                foreach (clsLineItem li in lineItemMaster.LineItems)
                {
                    if (IsChargeLine(lineItemMaster) || li.ConfiguratorType != ConfiguratorTypes.ChargeLine)
                    {
                        // The ratio is stored on the item before rescaling. For example, an old
                        // master quantity of 2 and an item quantity of 6 give 3, so a new master
                        // quantity of 5 sets the item to 15.
                        li.Multiplier = li.Quantity / oldQty;

                        SetLineItemQuantity(li, newQuantity * li.Multiplier, lineItemMaster, appObject, quote);
                        SetLineItemExtendedPrices(li, appObject, quote);
                    }
                }
                programmingPoints.AfterLIMQuantityChange(quote, lineItemMaster, appObject, oldQty);
            }

            //if the line contains a negative quantity, it must be set to a return
            if (quote.CanContainReturns(appObject.AppConfig.AllowReturnsOnServiceOrders))
            {
                bool returnFlag = false;
                foreach (clsLineItem li in lineItemMaster.LineItems)
                {
                    if (li.Quantity < 0)
                    {
                        returnFlag = true;
                        break;
                    }
                }

                if (returnFlag)
                {
                    lineItemMaster.ReturnLIM = ReturnLIMTypes.Return;
                }
                else
                {
                    lineItemMaster.ReturnLIM = ReturnLIMTypes.None;
                }
            }

            //Recalculate the margin if quantity changed and is accompanied by AutoPriceDown Order free goods
            var litemsToReprice = quote.GetLineItemMastersToReprice(lineItemMaster.BrandID);
            PricingHelper.UpdateMarginWithTieredPromotion(programmingPoints, quote, appObject,
                appObject.UseCustomerListPriceCodes(quote.ClientID), litemsToReprice, lineItemMaster.BrandID, true);
        }

        /// <summary>
        /// Finishes a quantity change after the configurator has run: it syncs service lines,
        /// reapplies the discount, recomputes margin between the before and after hooks, saves the
        /// master to the quote, and fires the quantity change hook. It always returns true.
        /// </summary>
        public static bool AfterConfiguratorQtyUpdate(
            clsQuotation quote,
            clsApplicationObject appObject,
            clsLineItemMaster lineItemMaster,
            clsLineItem lineItem,
            AProgrammingPoints programmingPoints,
            float customerDiscount,
            float oldQuantity)
        {
            bool result = false;
            bool isLineItemArgs = lineItem != null;

            // TFS #820 - Call this logic here instead of in an event
            ServiceLineChangeQuantity(appObject, quote, lineItemMaster);

            // The discount is reapplied only when the pricing helper allows a quote discount
            // update for this value.
            if (PricingHelper.CanUpdateQuoteDiscount(customerDiscount, quote, appObject))
            {
                Pricing.UpdatePricing(lineItemMaster, customerDiscount, appObject.AppConfig.DiscountUserEnteredParts);
            }

            BeforeUpdateMarginParameters beforecUpdateMarginParameters = new BeforeUpdateMarginParameters(
                BeforeUpdateMarginParametersTypes.Quote,
                quote, lineItemMaster, null, appObject);
            programmingPoints.BeforeUpdateMargin(beforecUpdateMarginParameters);
            var customerListPricingEnabled = appObject.UseCustomerListPriceCodes(quote.ClientID);
            // The margin is recomputed between the two margin hooks, so the before hook can adjust
            // inputs and the after hook can see the result.
            appObject.UpdateMarginFromQuote(lineItemMaster, quote, true, customerListPricingEnabled);

            AfterUpdateMarginParameters afterUpdateMarginParameters = new AfterUpdateMarginParameters(
                AfterUpdateMarginParametersTypes.Quote,
                quote, lineItemMaster, null, appObject);
            programmingPoints.AfterUpdateMargin(afterUpdateMarginParameters);

            // Saves the changed master back into the quote before the quantity hooks run.
            quote.EditLineItemMaster(lineItemMaster);

            // Whether a line item was passed chooses between the line item hook and the master
            // hook, as in SetLineItemMasterQuantity.
            if (isLineItemArgs)
            {
                programmingPoints.AfterLIQuantityChange(quote, lineItemMaster, appObject, oldQuantity);
            }
            else
            {
                programmingPoints.AfterLIMQuantityChange(quote, lineItemMaster, appObject, oldQuantity);
            }

            result = true;

            //if the line contains a negative quantity, it must be set to a return
            if (quote.CanContainReturns(appObject.AppConfig.AllowReturnsOnServiceOrders))
            {
                bool returnFlag = false;
                foreach (clsLineItem li in lineItemMaster.LineItems)
                {
                    if (li.Quantity < 0)
                    {
                        returnFlag = true;
                        break;
                    }
                }

                if (returnFlag)
                {
                    lineItemMaster.ReturnLIM = ReturnLIMTypes.Return;
                }
                else
                {
                    lineItemMaster.ReturnLIM = ReturnLIMTypes.None;
                }
            }
            return result;
        }

        /// <summary>
        /// Cleans the room text and then applies it to the item. An empty string skips the cleaning
        /// and is applied as is.
        /// </summary>
        public static void SetRoomComment(clsLineItem lineItem, string newRoomComment, clsApplicationConfiguration appConfig)
        {
            if (newRoomComment != "")
            {
                // convert natively accessed characters back to recognized unicode characters
                // like corner-radius brackets and symbols
                foreach (var charPair in CommonLibrary.StringHelper.CharactersToReplaceInCopyPastedText())
                {
                    // Each key found in the text is replaced by its paired value before filtering,
                    // so pasted characters map back to ones the filter can accept.
                    newRoomComment = newRoomComment.Replace(charPair.Key, charPair.Value);
                }

                // Only text matched by the configured pattern is kept: every match is joined in
                // order and the rest is dropped. If nothing matches the room becomes empty.
                var isAllowed = new Regex(appConfig.AllowedCharactersRegEx);
                MatchCollection allowedMatches = isAllowed.Matches(newRoomComment);

                if (allowedMatches.Count > 0)
                {
                    var newMatch = string.Empty;
                    foreach (Match currentMatch in allowedMatches)
                    {
                        newMatch += currentMatch.Value;
                    }

                    newRoomComment = newMatch;
                }
                else
                {
                    newRoomComment = string.Empty;
                }
            }

            lineItem.SetAllRoom(newRoomComment);
        }

        /// <summary>
        /// Recomputes all extended prices for the item, its installation charges when it has any,
        /// and then each child the same way.
        /// </summary>
        public static void SetLineItemExtendedPrices(clsLineItem oLI, clsApplicationObject appObject, clsQuotation oQuote)
        {
            ComputeExtendedPrices(oLI, true, true, true);

            // Calculate Installation Charges
            if (oLI.InstallationCharges != null && oLI.InstallationCharges.HasCharges())
            {
                oLI.InstallationCharges.ComputePricing(oLI, false, oQuote.MarkupType, false, appObject.User.UserContext);
            }

            foreach (clsLineItem subOLI in oLI.LineItems)
            {
                SetLineItemExtendedPrices(subOLI, appObject, oQuote);
            }
        }

        /// <summary>
        /// Extended price is computed from quantity and unit price. Two-step price and manufacturer
        /// cost are always updated; the three flags control only the customer, dealer and
        /// manufacturer prices, and this class always passes true for all three.
        /// </summary>
        private static void ComputeExtendedPrices(clsLineItem item, bool bCustomerPrice, bool bDealerPrice, bool bManufacturerPrice)
        {
            if (item != null)
            {
                item.TwoStepExtendedPrice = Pricing.ComputeExtendedPrice(item.Quantity, item.TwoStepPrice);

                if (bCustomerPrice)
                {
                    item.CustomerExtendedPrice = Pricing.ComputeExtendedPrice(item.Quantity, item.CustomerPrice);
                }

                if (bDealerPrice)
                {
                    item.DealerExtendedPrice = Pricing.ComputeExtendedPrice(item.Quantity, item.DealerPrice);
                }

                if (bManufacturerPrice)
                {
                    item.ManufacturerExtendedPrice = Pricing.ComputeExtendedPrice(item.Quantity, item.ManufacturerPrice);
                }

                item.ManufacturerExtendedCost = Pricing.ComputeExtendedPrice(item.Quantity, item.ManufacturerCost);
            }
        }

        /// <summary>
        /// Runs a sequence of gates and returns false at the first one that fails. A locked or
        /// missing-PK line that is not a dealer vendor line returns straight from its own branch
        /// and skips the later booking, ordering and per-item checks.
        /// </summary>
        public static bool LineCanBeDeleted(clsQuotation quote, clsLineItemMaster lim, clsLineItem li, clsApplicationObject appObject, AProgrammingPoints programmingPoints, bool inReadOnlyMode, bool applicationIsDisabled, List<Guid> newLineItemMasters)
        {
            if (lim == null || quote == null || lim.LineItems == null) { return false; }

            //Is quote in readonly?
            if (inReadOnlyMode) { return false; }

            //Is appconfig disabled?
            if (applicationIsDisabled) { return false; }

            //Is this a inventory parts line?
            if (lim.LineItemSourceType == LineItemSourceType.InventoryParts) { return false; }

            //Are all the lines canceled or deleted already?
            var allCanceledDeleted = (lim.LineItems.Count != 0);
            foreach (clsLineItem oLI in lim.LineItems)
            {
                // One item that is neither cancelled nor deleted is enough to keep the line
                // deletable.
                if (oLI.Canceled != CanceledStatus.True && !oLI.Deleted)
                {
                    allCanceledDeleted = false;
                    break;
                }
            }
            if (allCanceledDeleted) { return false; }

            //Is this a line from a manufacturer?
            if (lim.IsDealerVendorLine)
            {
                //Contract adjustments
                if (lim.ContractAdjustment) { return false; }

                //S& Less Outbound
                if (lim.ReturnLIM != ReturnLIMTypes.None)
                {
                    // For dealer vendor lines, only a plain Return with no source master may be
                    // deleted; every other return type is blocked.
                    if ((lim.ReturnLIM != ReturnLIMTypes.Return) || lim.SourceLineItemMaster != Guid.Empty)
                    {
                        return false;
                    }
                }
            }
            else if (lim.IsLocked || lim.MissingPK)
            {
                var canDelete = true;
                // Contract adjustments and return lines may be deleted. For other lines the hook
                // decides, with no prompt, since a cancel fee path is expected.
                if (!lim.ContractAdjustment && lim.ReturnLIM == ReturnLIMTypes.None) { canDelete = false; }

                //We dont want to prompt the user, because it will be a cancelfee if appropriate, but we need to make sure that it isn't being blocked.
                if (!canDelete)
                {
                    LineItemMasterRelatedParams paramInfo = new LineItemMasterRelatedParams(appObject, quote, lim);
                    canDelete = programmingPoints.LineItemMissingPKCanDelete(paramInfo);
                }
                return canDelete;
            }

            if (lim.ContractAdjustment)
            {
                // A contract adjustment needs a source master and the DeleteContractAdjustments
                // permission.
                if (lim.SourceLineItemMaster == Guid.Empty)
                {
                    return false;
                }
                else
                {
                    if (!appObject.User.ValidateSecurity("DeleteContractAdjustments"))
                    {
                        return false;
                    }
                }
            }

            //Was the quote ever booked?
            if (quote.WasBooked)
            {
                //Cannot delete selected line item only
                if (li == null || li.POLineItem == null || li.POLineItem.BookDate != DateTime.MinValue)
                {
                    return false;
                }
            }

            //Has the quote been ordered?
            if (quote.FirstOrderDate != DateTime.MinValue && !appObject.AppConfig.CanDeleteLinesAfterOrdering && !appObject.User.ValidateSecurity("CanEditHeldOrders"))
            {
                //See if this is a brand new line which can be deleted after an order
                if (li == null || li.ConfiguratorType != ConfiguratorTypes.ServiceOrder || li.UserContext != UserContexts.DCP)
                {
                    if (!newLineItemMasters.Contains(lim.LineItemMasterID))
                    {
                        return false;
                    }
                }
            }

            //Test delete for each individual line item
            //TFS#39276: For non-charge/service lines, we want to test the delete for any of the lines, cuz
            //a bom could contain both user and non-user context lines
            if (li == null || li.ConfiguratorType != ConfiguratorTypes.ServiceOrder)
            {
                foreach (clsLineItem subLine in lim.LineItems)
                {
                    if (!LineItemCanBeDeleted(subLine, appObject.User))
                    {
                        return false;
                    }
                }
            }
            else
            {
                //For service/charge lines we should only run the test for the single line item,
                //because lineItems will contain all the service components.  TFS #28746
                if (!LineItemCanBeDeleted(li, appObject.User))
                {
                    return false;
                }
            }

            return true;
        }

        /// <summary>
        /// Per-item rules: installable and quick pick items are blocked, and manufacturer special
        /// and user items need the same rights as in the cancel check.
        /// </summary>
        internal static bool LineItemCanBeDeleted(clsLineItem li, clsUser user)
        {
            //installable line
            if (li.Installable == Installable.Installable)
                return false;

            switch (li.ConfiguratorType)
            {
                case ConfiguratorTypes.QuickPick:
                case ConfiguratorTypes.QuickPickSearchPrice:
                    return false;
                case ConfiguratorTypes.ManufacturerSpecial when li.CreatedByInternalUser && !user.Manufacturer:
                    return false;
                case ConfiguratorTypes.User when !user.ValidateSecurity("CustomLineItem"):
                    return false;
                default:
                {
                    //Service lines should only be deleted in their UserContext
                    if (li.UserContext != user.UserContext)
                    {
                        if (li.ConfiguratorType == ConfiguratorTypes.ServiceOrder ||
                            li.ConfiguratorType == ConfiguratorTypes.ChargeLine)
                        {
                            return false;
                        }
                    }

                    break;
                }
            }

            return true;
        }

        /// <summary>
        /// Finds line numbers used by more than one visible master. The numbers are returned in
        /// dupes, sorted and comma separated, and the return value says whether any were found. The
        /// master with dontCheckID is skipped, and activeNum stands in for its number, so a pending
        /// number can be tested before it is saved.
        /// </summary>
        public static bool CheckForDuplicateLineNumbers(ref string dupes, Guid dontCheckID, int activeNum, clsQuotation quote)
        {
            bool duplicateLinesFound = false;
            List<int> checkedList = new List<int>();
            List<int> duplicateList = new List<int>();
            StringBuilder sbDupes = new StringBuilder();

            // activeNum is seeded only when a master is being skipped and the number is positive.
            if (dontCheckID != Guid.Empty && activeNum > 0)
            {
                checkedList.Add(activeNum);
            }

            foreach (clsLineItemMaster lim in quote.LineItemMasters)
            {
                if (lim.LineItemMasterID != dontCheckID)
                {
                    if (!lim.HiddenLine)
                    {
                        // A number seen before goes into the duplicate list once, however often it
                        // repeats. For example, numbers 1, 2, 2, 3, 3, 3 give "2, 3".
                        if (checkedList.Contains(lim.Number))
                        {
                            if (!duplicateList.Contains(lim.Number))
                            {
                                duplicateList.Add(lim.Number);
                            }
                            duplicateLinesFound = true;
                        }
                        else
                        {
                            checkedList.Add(lim.Number);
                        }
                    }
                }
            }

            if (duplicateLinesFound)
            {
                bool first = true;
                duplicateList.Sort();
                foreach (int num in duplicateList)
                {
                    if (!first)
                    {
                        sbDupes.Append(", ");
                    }
                    else
                    {
                        first = false;
                    }
                    sbDupes.Append(num);
                }
            }

            dupes = sbDupes.ToString();

            return duplicateLinesFound;
        }

        /// <summary>
        /// A service line has no configurator ID and exactly one item, which is a service order
        /// item.
        /// </summary>
        public static bool IsServiceLine(clsLineItemMaster line)
        {
            var isServiceLine = (line.ConfiguratorID == Guid.Empty &&
                                 line.LineItems.Count == 1 &&
                                 ((clsLineItem)line.LineItems[0]).ConfiguratorType == ConfiguratorTypes.ServiceOrder);

            return isServiceLine;
        }
        /// <summary>
        /// A charge line has the same shape, but its one item is a charge line.
        /// </summary>
        public static bool IsChargeLine(clsLineItemMaster line)
        {
            var isChargeLine = (line.ConfiguratorID == Guid.Empty &&
                                 line.LineItems.Count == 1 &&
                                 ((clsLineItem)line.LineItems[0]).ConfiguratorType == ConfiguratorTypes.ChargeLine);

            return isChargeLine;
        }

        /// <summary>
        /// True only for a service line whose single item was created in a user context different
        /// from the current user's.
        /// </summary>
        public static bool IsServiceLineFromAnotherOrganization(clsLineItemMaster line, clsApplicationObject appObject)
        {
            //Not a service line
            if (!LineItemMasterHelper.IsServiceLine(line)) { return false; }

            //Service line was created in same user context as the current user
            if (((clsLineItem)line.LineItems[0]).UserContext == appObject.User.UserContext) { return false; }

            return true;
        }

        public static bool IsChargeLineFromAnotherOrganization(clsLineItemMaster line, clsApplicationObject appObject)
        {
            //Not a charge line
            if (!LineItemMasterHelper.IsChargeLine(line)) { return false; }

            //Line was created in same user context as the current user
            if (((clsLineItem)line.LineItems[0]).UserContext == appObject.User.UserContext) { return false; }

            return true;
        }

        /// <summary>
        /// Builds an empty master with the given line number, or the quote's next number if none is
        /// given. It is not added to the quote.
        /// </summary>
        public static clsLineItemMaster CreateLIMObjectForNewLine(clsQuotation quote, bool calledFromPurchaseView, clsApplicationObject appObj, int? lineNumber = null)
        {
            if (lineNumber == null)
            {
                lineNumber = quote.NextLineItemMasterNumber;
            }

            //Left out SimplePOEntry line since it always gets the line number right off the bat
            var lim = new clsLineItemMaster((int)lineNumber);

            // Purchase-order-capable quotes, that is those in PO or backordered status or started
            // as a PO, with PO functionality on, start new lines from the purchase view at
            // quantity 0; all other new lines start at 1.
            var enablePurchasedLine = (quote.Status == QuoteStatus.PurchaseOrder ||
                                      quote.Status == QuoteStatus.Backordered ||
                                      quote.StartedAsPO) && appObj.AppConfig.EnablePOFunctionality;

            if (enablePurchasedLine && calledFromPurchaseView)
            {
                lim.Quantity = 0;
            }
            else
            {
                lim.Quantity = 1;
            }

			lim.CallConfiguratorOnQtyChange = appObj.AppConfig.CallConfiguratorOnQtyChange;

            // The new master is marked as having its unit configuration loaded, as there is
            // nothing yet to load.
            lim.IsUnitConfigurationLoaded = true;

            return lim;
        }

        /// <summary>
        /// True if any item at any depth is a branch or value code item.
        /// </summary>
        public static bool HasValueAddOrBranchLines(clsLineItemMaster lim)
        {
            bool limHasValueAddOrBranch = false;
            foreach (clsLineItem li in lim)
            {
                FindValueAddOrBranchLines(li, ref limHasValueAddOrBranch);
            }
            return limHasValueAddOrBranch;
        }

        private static void FindValueAddOrBranchLines(clsLineItem lineItem, ref bool limHasValueAddOrBranch)
        {
            // Stops at the first match in this subtree and skips the rest of its children.
            if (lineItem.ConfiguratorType == ConfiguratorTypes.Branch || lineItem.ConfiguratorType == ConfiguratorTypes.ValueCode)
            {
                limHasValueAddOrBranch = true;
                return;
            }

            foreach (clsLineItem li in lineItem.LineItems)
            {
                FindValueAddOrBranchLines(li, ref limHasValueAddOrBranch);
                if(limHasValueAddOrBranch) { return; }
            }
        }

        /// <summary>
        /// Returns a message explaining why the line cannot be used, or null when it can be used or
        /// when all its items are cancelled or deleted.
        /// </summary>
        public static string ValidateUseablePermission(clsLineItemMaster lim, clsApplicationConfiguration appConfig, AProgrammingPoints programmingPoints)
        {
            string overrideMsg = null;

            if (lim != null && !lim.AllLinesCanceledOrDeleted())
            {
                var configOn = (appConfig != null && appConfig.UseProductGroupDates);
                switch (lim.UseablePermission)
                {
                    case UseablePermissions.RequiresFeedback:
                        if (configOn)
                        {
                            var tempOverrideMsg = "This line item must be removed or the configuration changed due to the associated product group.";

                            var overrideParams = new OverrideProductGroupFailMessageParamInfo(tempOverrideMsg, lim);
                            // The hook may replace the product group message, but only when the
                            // product group dates setting is on.
                            if (programmingPoints != null && programmingPoints.OverrideProductGroupFailMessage(overrideParams))
                            {
                                tempOverrideMsg = overrideParams.Message;
                            }

                            overrideMsg = tempOverrideMsg;
                        }
                        else
                        {
                            overrideMsg = "This line item must be removed or the configuration changed.";
                        }
                        break;
                    case UseablePermissions.UnavailableCost:
                        overrideMsg = "This line item must be removed due to invalid pricing.";
                        break;
                    case UseablePermissions.CannotUseOutsideDateRange:
                        overrideMsg = "This line item must be removed due to invalid start/stop dates.";
                        break;
                }
            }

            return overrideMsg;
        }

        /// <summary>
        /// Returns the first date rule the item breaks, checked in this order: quote window, order
        /// window, then ship window. Returns null if none is broken. Stop dates are exclusive, so
        /// on the stop date itself the item is already blocked.
        /// </summary>
        public static string ValidateLineItemStartStopDates(clsLineItem lineItem, clsApplicationConfiguration appConfig)
        {
            string overrideMsg = null;

            if (lineItem != null && (lineItem.HasStartStopDates()))
            {
                var configOn = (appConfig != null && appConfig.UseProductGroupDates);

                var quoteDate = DateTime.Today;

                var startQuoteDate = lineItem.GetStartQuoteDate();
                var stopQuoteDate = lineItem.GetStopQuoteDate();
                var startOrderDate = lineItem.GetStartOrderDate();
                var stopOrderDate = lineItem.GetStopOrderDate();
                var startShipDate = lineItem.GetStartShipDate();
                var stopShipDate = lineItem.GetStopShipDate();
                var shipDate = lineItem.GetShipDate();

                // The start quote date has no unset check; an unset MinValue start is never later
                // than today, so it never triggers.
                if (quoteDate < startQuoteDate)
                {
                    //Display a message that the product is before the start quote date
                    if (configOn)
                    {
                        overrideMsg = "This line item cannot be quoted, it is before the Start Quote Date (" + startQuoteDate.ToShortDateString() + ") for the associated product group.";
                    }
                    else
                    {
                        overrideMsg = "This line item cannot be quoted before " + startQuoteDate.ToShortDateString();
                    }
                }
                else if (stopQuoteDate != DateTime.MinValue && quoteDate >= stopQuoteDate)
                {
                    if (configOn)
                    {
                        overrideMsg = "This line item cannot be quoted, the Stop Quote Date (" + stopQuoteDate.ToShortDateString() + ") for the associated product group has passed.";
                    }
                    else
                    {
                        overrideMsg = "This line item cannot be quoted after " + stopQuoteDate.ToShortDateString() + ".";
                    }
                }
                else if (startOrderDate != DateTime.MinValue && quoteDate < startOrderDate)
                {
                    if (configOn)
                    {
                        overrideMsg = "This line item cannot be ordered, it is before the Start Order Date (" + startOrderDate.ToShortDateString() + ") for the associated product group.";
                    }
                    else
                    {
                        overrideMsg = "This line item cannot be ordered before " + startOrderDate.ToShortDateString() + ".";
                    }
                }
                else if (stopOrderDate != DateTime.MinValue && quoteDate >= stopOrderDate)
                {
                    if (configOn)
                    {
                        overrideMsg = "This line item cannot be ordered, the Stop Order Date (" + stopOrderDate.ToShortDateString() + ") for the associated product group has passed.";
                    }
                    else
                    {
                        overrideMsg = "This line item cannot be ordered after " + stopOrderDate.ToShortDateString() + ".";
                    }
                }
                else if (startShipDate != DateTime.MinValue && (shipDate != DateTime.MinValue && shipDate < startShipDate))
                {
                    overrideMsg = "WARNING - Start Ship Date " + startShipDate.ToShortDateString() + " - This product cannot be shipped prior to this date.";
                }
                else if (stopShipDate != DateTime.MinValue && (shipDate != DateTime.MinValue && shipDate >= stopShipDate))
                {
                    overrideMsg = "WARNING - Stop Ship Date " + stopShipDate.ToShortDateString() + " - This product cannot be shipped after this date.";
                }
            }

            return overrideMsg;
        }

        /// <summary>
        /// Runs only when product group dates or line item dates are enforced. A useable permission
        /// message goes on the first item. Otherwise each item gets its own date message, or has
        /// its message and colors cleared, and the quote-level warning is set or removed.
        /// </summary>
        public static void SetLineItemMessages(clsQuotation quote, clsLineItemMaster lim, clsApplicationObject appObject, AProgrammingPoints programmingPoints)
        {
            if (appObject.AppConfig.UseProductGroupDates || appObject.AppConfig.EnforceLineItemDates)
            {
                string overrideMsg = LineItemMasterHelper.ValidateUseablePermission(lim, appObject.AppConfig, programmingPoints);
                if (!string.IsNullOrEmpty(overrideMsg) && lim.LineItemCount() > 0)
                {
                    clsLineItem li = (clsLineItem)lim.LineItems[0];
                    li.LineItemControlErrorMessage = overrideMsg;
                    // Colors are cleared first so the single alert color string replaces any
                    // colors set before.
                    li.LineColors.Clear();
                    li.LineColors.Add("0xffff0000");
                }
                else
                {
                    bool bAnyAlerts = false;

                    foreach (clsLineItem li in lim.LineItems)
                    {
                        overrideMsg = LineItemMasterHelper.ValidateLineItemStartStopDates(li, appObject.AppConfig);
                        if (!string.IsNullOrEmpty(overrideMsg))
                        {
                            bAnyAlerts = true;
                            li.LineItemControlErrorMessage = overrideMsg;
                            li.LineColors.Clear();
                            li.LineColors.Add("0xffff0000");
                        }
                        else
                        {
                            li.LineItemControlErrorMessage = string.Empty;
                            li.LineColors.Clear();
                        }
                    }

                    string warningMessage = "WARNING - This quote contains one or more lines that have limited availability dates.";
                    if (bAnyAlerts)
                    {
                        quote.QuoteErrorMessage = warningMessage;
                    }
                    else
                    {
                        // The quote message is cleared only if it is this same warning, so an
                        // unrelated message is kept.
                        if (quote.QuoteErrorMessage == warningMessage)
                        {
                            quote.QuoteErrorMessage = string.Empty;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Applies the per-master message update to every master on the quote in order.
        /// </summary>
        public static void SetLineItemMessages(clsQuotation quote, clsApplicationObject appObject, AProgrammingPoints programmingPoints)
        {
            foreach (clsLineItemMaster lim in quote.LineItemMasters)
            {
                SetLineItemMessages(quote, lim, appObject, programmingPoints);
            }
        }

        /// <summary>
        /// Writes the primes as DXF text to the stream when there is any output, and closes the
        /// stream in either case. A null stream is ignored.
        /// </summary>
        public static void LoadDXFDrawing(ArrayList primes, Stream s, clsApplicationObject appObject)
        {
            var dxfData = string.Empty;
            if (s != null)
            {
                dxfData = ConvertPrimesToCAD(primes, appObject);

                if (!(string.IsNullOrEmpty(dxfData)))
                {
                    StreamWriter sw = new StreamWriter(s);
                    sw.Write(dxfData);
                    sw.Close();
                }

                s.Close();
            }
        }

        public static string ConvertPrimesToCAD(ArrayList primes, clsApplicationObject appObject)
        {
            var dxfData = string.Empty;

            // Dimension lines are exported only when the export CAD setting asks for them.
            var renderDxf = new RenderDXF(primes) { ExportDimensionLine = appObject.AppConfig.ShowDimensionsOnExportCADButton };
            dxfData = renderDxf.DrawPrimesDXF();

            return dxfData;
        }


        /// <summary>
        /// Renders the primes without dimensions or text at the given scale and unit. It either
        /// saves a BMP chosen through a save dialog or copies the image to the clipboard. A null
        /// list does nothing.
        /// </summary>
        public static void ScaledDrawingForDXF(ArrayList primes, bool toSave, double imageScale, double uom, clsUser user)
        {
            if (primes != null)
            {
                if (toSave)
                {
                    System.Windows.Forms.SaveFileDialog dlgSave = new System.Windows.Forms.SaveFileDialog();

                    dlgSave.InitialDirectory = ".";
                    dlgSave.Filter = "BMP files (*.bmp)|*.bmp|All files (*.*)|*.*";
                    dlgSave.FilterIndex = 1;
                    dlgSave.OverwritePrompt = true;

                    // The image is rendered only when the user confirms the dialog.
                    if (System.Windows.Forms.DialogResult.OK == dlgSave.ShowDialog())
                    {
                        var imageSave = new RenderDrawing
                        {
                            HideDimensions = true,
                            HideTextPrimes = true,
                            PrimeContainers = primes,
                            ImagePPI = user.ApplicationPreferences.ImagePPI
                        };
                            
                        var ImageToCopy = imageSave.DrawOnMe(true, true, imageScale, uom);

                        ImageToCopy.Save(dlgSave.FileName, System.Drawing.Imaging.ImageFormat.Bmp);
                    }
                }
                else
                {
                    var renderImage = new RenderDrawing
                    {
                        HideDimensions = true,
                        HideTextPrimes = true,
                        PrimeContainers = primes,
                        ImagePPI = user.ApplicationPreferences.ImagePPI
                    };

                    Image ImageToCopy = renderImage.DrawOnMe(true, true, imageScale, uom);
                    // Passing true keeps the image on the clipboard after the application exits.
                    System.Windows.Forms.Clipboard.SetDataObject(ImageToCopy, true);
                }

            }
        }


        /// <summary>
        /// Returns whether the local PK version can be downloaded: a positive version with a
        /// configurator ID whose local type is Configurator. Separately, archived is set when the
        /// server lists this version as archived or does not list it at all.
        /// </summary>
        public static bool IsDownloadablePK(clsApplicationObject AppObject, Guid ConfiguratorID, int PKVersion, out bool archived, ref PKVersionInfoList PKVersionList)
        {
            bool IsDownloadable = false;
            bool ServerVersionExists = false;

            if (PKVersion > 0 &&
                ConfiguratorID != Guid.Empty &&
                AppObject.LocalDataAccess.GetConfiguratorType(ConfiguratorID) == ConfiguratorTypes.Configurator)
            {
                IsDownloadable = true;
            }

            //verify that the local PK version is not archived
            archived = false;          //assume that PK is not archived
            // The archive check is skipped when the bypass setting is on, leaving archived false.
            if (AppObject.AppConfig.BypassPKArchiveVerification == false)
            {
                // The server list is fetched only when none was passed in. Because the list is
                // passed by ref, callers can reuse it for later calls with the same configurator.
                if (PKVersionList == null || PKVersionList.Count == 0)
                {
                    //First, make sure the PK is not archived
                    AppObject.RemoteDataAccess.FillServerPKInfo(ref PKVersionList, ConfiguratorID, AppObject.User.UserID);
                }

                foreach (PKVersionInfo aPKVersionInfo in PKVersionList)
                {
                    if (aPKVersionInfo.Version == PKVersion)
                    {
                        ServerVersionExists = true;
                        if (aPKVersionInfo.Archived == false)
                            break;  //break from loop..  don't need to keep looking
                        else
                        {
                            archived = true;
                            break;
                        }
                    }
                }

                // A version the server does not know is treated as archived.
                if (ServerVersionExists == false)
                {
                    archived = true;
                }
            }

            return IsDownloadable;
        }

        /// <summary>
        /// Returns the first item whose source line item ID matches, or null when there is none or
        /// the master is null.
        /// </summary>
        public static clsLineItem GetLineItemBySource(clsLineItemMaster lim, Guid sourceLineItemID)
        {
            if (lim == null) { return null; }

            foreach (clsLineItem li in lim)
            {
                if (sourceLineItemID == li.SourceLineItem)
                {
                    return li;
                }
            }

            return null;

        }

        /// <summary>
        /// Regenerates IDs through nested masters first, then this master's own items. The unit
        /// configuration is fixed once per master, if any item reports that it needs it.
        /// </summary>
        public static void GenerateNewLineItemIDs(clsLineItemMaster LIM, List<Guid> LineItemIDsToRegenerate)
        {
            var needUnitConfigUpdate = false;

            if (LIM.LineItemMasters != null)
            {
                foreach (clsLineItemMaster subLIM in LIM.LineItemMasters)
                {
                    LineItemMasterHelper.GenerateNewLineItemIDs(subLIM, LineItemIDsToRegenerate);
                }
            }

            if (LIM.LineItems != null)
            {
                foreach (clsLineItem li in LIM.LineItems)
                {
                    // The OR keeps the flag true once any item has needed an update.
                    needUnitConfigUpdate |= LineItemHelper.GenerateNewLineItemIDs(li, LineItemIDsToRegenerate);
                }
            }

            if (needUnitConfigUpdate)
            {
                LIM.FixUnitConfigAfterAssignNewIDs();
            }
        }
    }
}
