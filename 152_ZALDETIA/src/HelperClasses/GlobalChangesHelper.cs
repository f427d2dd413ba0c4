/*
 * Decides which quote lines a global change or a series change may touch, and runs the shared
 * follow-up work once those changes have been applied. GetCandidateLinesForGlobalChanges filters a
 * line item master by configurator, lock, special-order and adjustment rules, and returns its
 * matching line items or null; the other checks wrap it. After each line is changed, the
 * Determine…Output methods turn raw results into user messages and an update flag. The
 * After…ToSpecificLine methods then write the line back into the quote and record its ID.
 * AfterRunGlobalChanges and AfterRunSeriesChanges use the collected IDs to reprice, retax and
 * renumber the whole quote.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Xml;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.PerformanceData;
using WeltaRia.ProgrammingPoints;
using ZALDETIA.User;

namespace ZALDETIA.HelperClasses
{
    using WeltaRia;


    public static class GlobalChangesHelper
    {
        /// <summary>
        /// Determines if a dealer should be able to see/use the Global Dealer Pricing tab
        /// </summary>
        public static bool ShowGlobalDealerPricingTab(clsUser user, clsApplicationConfiguration appConfig)
        {
            // The tab needs the EditDlrPrice security point plus both the GCDealerPrice and
            // EditDealerPrice settings, the last of which it gets through AllowEditDealerPrice.
            return user.ValidateSecurity("EditDlrPrice") && appConfig.GCDealerPrice && AllowEditDealerPrice(user, appConfig);
        }

        public static bool AllowEditDealerPrice(clsUser user, clsApplicationConfiguration appConfig)
        {
            return user.ValidateSecurity("EditDlrPrice") && appConfig.EditDealerPrice;
        }


        /// <summary>
        /// Determines if the customer should be able to see/use the Global Customer Pricing tab
        /// </summary>
        public static bool ShowGlobalCustomerPricingTab(clsUser user)
        {
            // The logic is inverted: this security point hides the tab, so a user who lacks it
            // sees the tab.
            return !user.ValidateSecurity("HideCustomerPriceButton");
        }

        /// <summary>
        /// True as soon as any other line item master in the quote yields at least one candidate
        /// line. The configurator type comes from the first line item of the edited master, so an
        /// edited master with no line items, or one that is not WindowAndDoor, never has
        /// candidates.
        /// </summary>
        public static bool HasCandidatesForGlobalChangeOnEdit(clsApplicationObject appObject,
            clsQuotation quote, AProgrammingPoints programmingPoints, clsLineItemMaster editedLIM)
        {
            if (editedLIM.LineItems.Count > 0)
            {
                ConfiguratorTypes configuratorType = ((clsLineItem)editedLIM.LineItems[0]).ConfiguratorType;
                if (configuratorType == ConfiguratorTypes.WindowAndDoor)
                {
                    foreach (clsLineItemMaster lineItemMaster in quote.LineItemMasters)
                    {
                        // The edited master is skipped so that a line does not count as a
                        // candidate for its own change.
                        if (lineItemMaster.LineItemMasterID != editedLIM.LineItemMasterID)
                        {
                            // Masters of a different brand are considered only when the edited
                            // master has an assessment without configuration.
                            if ((lineItemMaster.BrandID == editedLIM.BrandID) || (editedLIM.HasAssessmentWithoutConfiguration()))
                            {
                                List<clsLineItem> lineItems = GlobalChangesHelper.GetCandidateLinesForGlobalChanges(appObject,
                                    quote, programmingPoints, lineItemMaster, editedLIM.ConfiguratorID, 
                                    configuratorType, false);

                                // Null, meaning disqualified, and an empty list, meaning no
                                // matching lines, are both treated as no candidates.
                                if ((lineItems != null) && (lineItems.Count > 0))
                                {
                                    return true;
                                }
                            }
                        }
                    }
                }
            }

            return false;
        }


        /// <summary>
        /// Returns null when the master is disqualified as a whole, and otherwise a list that may
        /// be empty, holding the line items whose configurator type matches and that are not locked
        /// individually. Checks run in this order: configurator match, master lock, dealer vendor
        /// and empty lines, manufacturer price lock, special order state, and contract or return
        /// adjustment.
        /// </summary>
        public static List<clsLineItem> GetCandidateLinesForGlobalChanges(clsApplicationObject appObject, clsQuotation quote, 
            AProgrammingPoints programmingPoints, clsLineItemMaster lineItemMaster, Guid configuratorID, 
            ConfiguratorTypes configuratorType, bool forAssessment)
        {
            if (forAssessment) // Must be the same configurator being checked - OR must be the Assessment Line
            {
                // In assessment mode, the master's touch quote must have an assessment unit
                // configuration whose configurator ID equals the one being checked.
                if (!lineItemMaster.TouchQuote.HasAssessmentUnitConfiguration() || lineItemMaster.TouchQuote.AssessmentConfiguratorID != configuratorID)
                    return null;
            }
            else
            {
                // Must be the same configurator being checked - OR no configurator ID is associated with this quote (imported Comdata)
                if (lineItemMaster.ConfiguratorID != Guid.Empty && lineItemMaster.ConfiguratorID != configuratorID && configuratorID != Guid.Empty)
                    return null;
            }

            //If the line is locked, don't count it as a candidate
            if (lineItemMaster.IsLocked) { return null; }

            // Masters with no line items, and dealer vendor lines, fall through to the final null.
            if ((lineItemMaster.LineItems.Count > 0) && (lineItemMaster.IsDealerVendorLine == false))
            {
                // If the line has a manufacturer price lock,
                // only allow changes to the line if the "CanEditLinesWithLockedManufacturerPrices" security point is on.
                // note: a line with a manufacturer price lock should never have a special order unit,
                // but just in case it does have one, this won't break anything.
                if (!lineItemMaster.HasManufacturerPriceLock() || CanEditPriceLockedLines(appObject))
                {
                    // special order units should be should be processed
                    // if there is a user logged in who is a manufacturer
                    bool hasSpecialOrderUnit = lineItemMaster.HasSpecialOrderUnit();
                    // Special order approval is read only from the first line item, which the
                    // count check above guarantees exists.
                    bool specialOrderApprovalIs = ((clsLineItem)lineItemMaster.LineItems[0]).SpecialOrderApproval;
                    bool quotePendingSpecialOrderApproval = (quote.Status == QuoteStatus.PendingSpecialOrderApproval);
                    // A master qualifies if it has no special order unit and the quote is not
                    // pending special order approval. It also qualifies if it has an unapproved
                    // special order unit and the quote is either not pending or the user is a
                    // manufacturer. For example, a pending quote with a plain line is rejected,
                    // while a pending quote with an unapproved special order unit is accepted only
                    // for a manufacturer user.
                    if ((!hasSpecialOrderUnit && !quotePendingSpecialOrderApproval) ||
                        (hasSpecialOrderUnit && !specialOrderApprovalIs &&
                        (!quotePendingSpecialOrderApproval || appObject.User.Manufacturer)))
                    {
                        // skip adjustment lines
                        // even though if they had a pricing-related global change applied,
                        // it might belong adjustment line into the adjustment-tabs,
                        // we don't have to worry about updating its classification here,
                        // because it will happen the next time the quote is loaded,
                        // and the GetLineItemMasters is called again to retrieve the line.
                        if ((!lineItemMaster.ContractAdjustment) &&
                            (lineItemMaster.ReturnLIM == ReturnLIMTypes.None))
                        {
                            List<clsLineItem> lineItems = new List<clsLineItem>();

                            // When only the first line item is shown on the line item control,
                            // each line item's sub-items are reduced to the single one that would
                            // be displayed, and only that one is tested.
                            if (appObject.AppConfig.ShowFirstLIOnlyOnLIControl)
                            {
                                int highestLineOrderOnLIControl = 1;
                                int highestIndex = 0;

                                // Line items without sub-items add nothing in this mode, even if
                                // the line item itself matches.
                                foreach (clsLineItem lineItem in lineItemMaster)
                                {
                                    if (lineItem.LineItems != null && lineItem.LineItems.Count > 0)
                                    {
                                        for (int i = 0; i < lineItem.LineItems.Count; i++)
                                        {
                                            clsLineItem currentLineItem = lineItem.LineItems[i];
                                            // The first sub-item seeds the search. After that, a
                                            // sub-item replaces the current pick if its Number is
                                            // positive and lower, or if the current pick's Number
                                            // is below 1. For Numbers [3, 1, 2] the pick is index
                                            // 1. For [0, 5, 2], the 0 is replaced by 5 and then by
                                            // 2, so the pick is index 2.
                                            if (i == 0)
                                            {
                                                highestLineOrderOnLIControl = currentLineItem.Number;
                                                highestIndex = i;
                                            }
                                            else if ((currentLineItem.Number < highestLineOrderOnLIControl && currentLineItem.Number > 0)
                                                || (highestLineOrderOnLIControl < 1))
                                            {
                                                highestLineOrderOnLIControl = currentLineItem.Number;
                                                highestIndex = i;
                                            }
                                        }

                                        clsLineItem highestLineItem = lineItem.LineItems[highestIndex];

                                        if (highestLineItem.ConfiguratorType == configuratorType && !highestLineItem.IsLocked)
                                        {
                                            lineItems.Add(highestLineItem);
                                        }
                                    }
                                }
                            }
                            else
                            {
                                foreach (clsLineItem lineItem in lineItemMaster)
                                {
                                    if (lineItem.ConfiguratorType == configuratorType && !lineItem.IsLocked)
                                    {
                                        lineItems.Add(lineItem);
                                    }
                                }
                            }

                            // The extension hook runs only after the list is fully built and only
                            // when a programming points object is supplied. It receives the list
                            // together with the quote.
                            if (programmingPoints != null)
                            {
                                AfterGetCandidateLinesForGlobalChangesParameters parameters
                                    = new AfterGetCandidateLinesForGlobalChangesParameters(lineItems, quote);

                                programmingPoints.AfterGetCandidateLinesForGlobalChanges(parameters);
                            }

                            return lineItems;
                        }
                    }
                }
            }
            return null;
        }


        /// <summary>
        /// Runs the same candidate search as GetCandidateLinesForGlobalChanges and reduces it to a
        /// yes or no answer, so null and an empty list both give false.
        /// </summary>
        public static bool IsGloballyChangeableLIM(clsApplicationObject appObject, clsQuotation quote, 
            AProgrammingPoints programmingPoints, clsLineItemMaster lineItemMaster, Guid configuratorID,
            ConfiguratorTypes configuratorType, bool ForAssessment)
        {
            List<clsLineItem> lineItems = GlobalChangesHelper.GetCandidateLinesForGlobalChanges(appObject, quote,
                programmingPoints, lineItemMaster, configuratorID, configuratorType, ForAssessment);

            return (lineItems != null && lineItems.Count > 0);
        }


        private static bool CanEditPriceLockedLines(clsApplicationObject appObject)
        {
            // A null application object denies editing of price-locked lines.
            return appObject != null && appObject.User.ValidateSecurity("CanEditLinesWithLockedManufacturerPrices");
        }

        /// <summary>
        /// Finishes a global change run over the whole quote. The order is: reprice if a discount
        /// was given, recompute margin, call the hook before refresh, set default taxes on each
        /// affected master, renumber if the quote was never ordered or booked, run the final quote
        /// update, then log usage once per distinct brand.
        /// </summary>
        public static void AfterRunGlobalChanges(clsQuotation quote, List<Guid> affectedLineItemMasterIDs,
            bool findAndReplace, bool productChange, float customerDiscount, clsApplicationObject appObject, AProgrammingPoints programmingPoints)
        {
            // A customer discount of -1 means no discount was entered, so line repricing is
            // skipped. The -1 is still passed to UpdateQuoteAfterLineChanges further down.
            if (customerDiscount != -1)
            {
                PricingHelper.UpdatePricing(quote, customerDiscount, appObject, programmingPoints);
            }

            PricingHelper.UpdateMargin(quote, appObject, programmingPoints, false, false);


            GlobalChangesInfo globalChangesInfo
                = new GlobalChangesInfo(appObject, quote, affectedLineItemMasterIDs.ToArray(), productChange);
            programmingPoints.AfterGlobalChangesBeforeRefresh(globalChangesInfo);

            foreach (Guid affectedLineItemMasterID in affectedLineItemMasterIDs)
            {
                PricingShared.SetDefaultTaxes(appObject, quote, affectedLineItemMasterID);     // set tax
            }

            // Masters are renumbered only while FirstOrderDate is still DateTime.MinValue and the
            // quote was never booked, so numbers on ordered or booked quotes stay stable.
            if (quote.FirstOrderDate == DateTime.MinValue && quote.WasBooked == false)
            {
                quote.ResetLineItemMasterNumber();
            }

            PricingHelper.UpdateQuoteAfterLineChanges(quote, customerDiscount, appObject, programmingPoints);

            // Collects distinct brand IDs of the affected masters and silently skips IDs that are
            // no longer found in the quote. For example, affected masters in brands 4, 4 and 7
            // produce two performance records.
            List<int> brands = new List<int>();
            foreach (Guid id in affectedLineItemMasterIDs)
            {
                clsLineItemMaster lim = quote.LineItemMasters.GetLineItemMaster(id);
                if (lim != null && !brands.Contains(lim.BrandID))
                {
                    brands.Add(lim.BrandID);
                }
            }

            if (AddPerformanceDataStatic.AddPerformanceDataObject != null)
            {
                foreach (int brand in brands)
                {
                    // The record is tagged as a find-and-replace use or a plain global change use,
                    // depending on findAndReplace.
                    AddPerformanceDataStatic.AddPerformanceDataObject.InsertPerformanceRecordOperationTotals(
                        findAndReplace ? OperationType.GlobalChangesFindAndReplaceUsed : OperationType.GlobalChangesUsed, true,
                        ConfiguratorTypes.NoConfigurator, null, false, string.Empty, brand);
                }
            }
        }

        /// <summary>
        /// Same sequence as AfterRunGlobalChanges, with the series-change hook in place of the
        /// global-change hook and no performance logging.
        /// </summary>
        public static void AfterRunSeriesChanges(List<Guid> affectedLineItemMasterIDs, 
            clsQuotation quote, float customerDiscount, clsApplicationObject appObject, AProgrammingPoints programmingPoints)
        {
            if (customerDiscount != -1)
            {
                PricingHelper.UpdatePricing(quote, customerDiscount, appObject, programmingPoints);
            }

            PricingHelper.UpdateMargin(quote, appObject, programmingPoints, false, false);


            AfterGlobalSeriesChangesInfo info
                = new AfterGlobalSeriesChangesInfo(appObject, quote) { AffectedItemMasters = affectedLineItemMasterIDs };
            programmingPoints.AfterGlobalSeriesChangesBeforeRefresh(info);

            foreach (Guid affectedLineItemMasterId in affectedLineItemMasterIDs)
            {
                PricingShared.SetDefaultTaxes(appObject, quote, affectedLineItemMasterId);     // set tax
            }

            if (quote.FirstOrderDate == DateTime.MinValue && quote.WasBooked == false)
            {
                quote.ResetLineItemMasterNumber();
            }

            PricingHelper.UpdateQuoteAfterLineChanges(quote, customerDiscount, appObject, programmingPoints);
        }

        /// <summary>
        /// Turns the outcome of applying global changes to one line into outputs for the caller.
        /// First, exactly one of five branches is chosen in order: error message, deferred load
        /// with nothing changed, no results, product change, or side effects. After that, a
        /// separate step handles cancellation or the post-change validation messages. The outputs
        /// are reset first, so every return path leaves them set.
        /// </summary>
        public static void DetermineGlobalChangesToSpecificLineOutput(
             ref GlobalChangesResultInfoList oResults,
             clsApplicationObject AppObject,
             string sErrorMessage,
             bool DeferLoading,
             bool bMadeAnyChanges,
             bool bWasSuccessful,
             bool IsProductChange,
             bool bTempSuccess,
             bool DoSideEffects,
             clsLineItemMaster lim1,
             AProgrammingPoints ProgrammingPoints,
             string sPKUpdateMessages,

             out bool bUpdateLineInQuote,
             out bool bUpdateUI,
             out string sLimitations,
             out List<string> sDetailText,
             out bool bHasSoftLimitations,
             out bool bHasHardLimitations,

             BackgroundWorker backgroundWorker1 = null, DoWorkEventArgs e = null)
        {
            bUpdateLineInQuote = false;

            bUpdateUI = true;
            sLimitations = null;

            bHasSoftLimitations = false;
            bHasHardLimitations = false;

            sDetailText = new List<string>();

            String newMessage;

            #region first process exceptions and setup conditions that need to impact this function's outputs (and then skip it if exception occurred)

            if (!string.IsNullOrEmpty(sErrorMessage))
            {
                // An error message wins over every other branch, but the post-change block below
                // can still run and add more text.
                sDetailText.Add(Resources.Strings.GlobalChangesAnErrorOccurred + Environment.NewLine + sErrorMessage);
            }
            else if (DeferLoading && !bMadeAnyChanges & bWasSuccessful)
            {
                bUpdateUI = false;
            }
            else if (oResults == null || oResults.Count == 0)
            {
                sDetailText.Add(Resources.Strings.NoGlobalChangesWereApplied);
            }
            else if (IsProductChange)
            {
                // A product change, meaning a series change, affects a single line, so only the
                // first result's code decides the outcome.
                GlobalChangeResult result = oResults[0].ResultCode;
                switch (result)
                {
                    case GlobalChangeResult.Successful:  // the response message is what shows the user what was changed on the line (this is for series change, which can only affect a single line)
                        bUpdateLineInQuote = bTempSuccess;
                        sDetailText.Add(oResults[0].Message);
                        break;
                    case GlobalChangeResult.IndividualLineSeriesChangesCanceled:
                        // Canceling the background work stops the lines that are still queued, not
                        // just this one.
                        if (e != null)
                        {
                            e.Cancel = true;
                        }
                        sDetailText.Add(Resources.Strings.RemainingLinesCanceled);
                        break;
                    default:
                        sDetailText.Add(Resources.Strings.LineNotChanged);
                        foreach (GlobalChangesResultInfo resultInfo in oResults)
                        {
                            sDetailText.Add(resultInfo.Message);
                        }
                        break;
                }
                // Clears the caller's result list through the ref parameter once it has been
                // turned into messages.
                oResults = null;
            }
            else if (DoSideEffects)
            {
                bool bHasSuccessfulChanges = false;
                bool bHasUnSuccessfulChanges = false;
                bool bHasOtherProblemChanges = false;
                // Tallies the result codes so that the summary can tell all, some or none apart.
                // For example, one Successful and one UnSuccessful result adds the "some applied"
                // and "some not applied" messages.
                foreach (GlobalChangesResultInfo resultInfo in oResults)
                {
                    switch (resultInfo.ResultCode)
                    {
                        case GlobalChangeResult.Successful:
                            bHasSuccessfulChanges = true;
                            break;
                        case GlobalChangeResult.UnSuccessful:
                            bHasUnSuccessfulChanges = true;
                            break;
                        case GlobalChangeResult.CanceledFromOverride:  // the user purposely canceled - this is not an error
                            sDetailText.Add(Resources.Strings.NoGlobalChangesWereApplied);
                            sDetailText.Add(resultInfo.Message);
                            bHasOtherProblemChanges = true;
                            // Returning here skips the limitation lookup and the post-change block
                            // below, so bUpdateLineInQuote stays false for a canceled override.
                            return;
                        default:
                            bHasOtherProblemChanges = true;
                            break;
                    }
                }

                // show summary message
                if (bHasSuccessfulChanges)
                {
                    if (!bHasUnSuccessfulChanges && !bHasOtherProblemChanges)
                    { sDetailText.Add(Resources.Strings.AllGlobalChangesAppliedSuccessfully); }
                    else
                    { sDetailText.Add(Resources.Strings.SomeGlobalChangesAppliedSuccessfully); }
                }

                if (bHasUnSuccessfulChanges)
                { sDetailText.Add(Resources.Strings.SomeGlobalChangesWereNotApplied); }

                if (bHasOtherProblemChanges)
                { sDetailText.Add(Resources.Strings.SomeGlobalChangesWereUnsuccessful); }



                // this is show that a line that was edited can
                // be displayed with a processing color next to it (the user can tell that is may have additional limitations that were not determined in the normal edit process)

                sLimitations = lim1.GetAllLimitations();

                if (!string.IsNullOrEmpty(sLimitations))
                {
                    // Sets the soft and hard limitation flags from the limitation text, through
                    // the ref parameters.
                    LimitationForUpdatePK.DetermineLevels(sLimitations, ref bHasSoftLimitations, ref bHasHardLimitations);
                    sDetailText.Add(Resources.Strings.LimitationsArePresent);
                }
            }

            #endregion


            // cancel that will block the CheckProductGroupDatesAfterChange and the PromoCode / RulesErrorMessage, because this content is very specific to the line, and can be misleading when viewed as part of a Global Changes
            if (backgroundWorker1 != null && backgroundWorker1.CancellationPending && e != null)
            {
                e.Cancel = true;
            }
            else if (bTempSuccess & DoSideEffects)
            {
                bUpdateLineInQuote = true;

                #region the problem is that the ProductGroups dates might filter out our line - and we are not checking for that every time we check if the line applies to various criteria (because it is only done once after all the line's other checkings are completed)

                newMessage = CheckProductGroupDatesAfterChange(lim1, AppObject, ProgrammingPoints);
                if (!string.IsNullOrEmpty(newMessage))
                {
                    sDetailText.Add(newMessage);
                }

                #endregion


                #region PKUpdate errors/warnings could be shown to the user (when on - they are automatically shown for pricing, but this is a separate problem - since the editing can result in an invalid configuration - that the updatepk might need to be shown for)

                newMessage = CheckPKUpdateMessagesAfterChange(sPKUpdateMessages, AppObject);
                if (!string.IsNullOrEmpty(newMessage))
                {
                    sDetailText.Add(newMessage);
                }

                #endregion
            }
        }

        /// <summary>
        /// Returns an empty string when product group dates are turned off or the line is Valid.
        /// Otherwise it returns the removal message that matches the line's UseablePermission.
        /// </summary>
        private static string CheckProductGroupDatesAfterChange(clsLineItemMaster lim, clsApplicationObject appObject, AProgrammingPoints programmingPoints)
        {
            string sMessage = string.Empty;

            if (appObject.AppConfig.UseProductGroupDates)
            {
                switch (lim.UseablePermission)
                {
                    case UseablePermissions.NotValidForProductGroup:
                        sMessage = Resources.Strings.ThisLineMustBeRemovedDueToProductGroupFiltering;

                        OverrideProductGroupFailMessageParamInfo msgOverrideProductGroupFailMessageParams
                             = new OverrideProductGroupFailMessageParamInfo(sMessage, lim);

                        // The hook may replace the message only for the NotValidForProductGroup case.
                        if (programmingPoints.OverrideProductGroupFailMessage(msgOverrideProductGroupFailMessageParams))
                        {
                            sMessage = msgOverrideProductGroupFailMessageParams.Message;
                        }

                        break;
                    case UseablePermissions.PricingNotValid:
                        sMessage = Resources.Strings.ThisLineMustBeRemovedDueToInvalidPricingInfo;
                        break;
                    case UseablePermissions.NotValidForStartStopDate:
                        sMessage = Resources.Strings.ThisLineMustBeRemovedDueToDateFiltering;
                        break;
                    case UseablePermissions.Valid:
                        // nothing to do
                        break;
                    default:
                        // nothing to do
                        break;
                }
            }

            return sMessage;
        }

        /// <summary>
        /// This is a plain substring search on the PK update text. ErrorLevel="0" is checked first,
        /// so text holding both levels reports errors, not warnings. It returns an empty string
        /// when warnings are turned off or there is no text.
        /// </summary>
        private static string CheckPKUpdateMessagesAfterChange(string pkUpdateMessages, clsApplicationObject appObject)
        {
            string sMessage = string.Empty;

            if (appObject.AppConfig.DisplayWarningsOnPKUpdate && !string.IsNullOrEmpty(pkUpdateMessages))
            {
                if (pkUpdateMessages.Contains("ErrorLevel=\"0\""))
                {
                    sMessage = Resources.Strings.GlobalChangesPKUpdateErrors;
                }
                else if (pkUpdateMessages.Contains("ErrorLevel=\"1\""))
                {
                    sMessage = Resources.Strings.GlobalChangesPKUpdateWarnings;
                }
            }

            return sMessage;
        }


        /// <summary>
        /// Writes the changed line back into the quote only when the update flag is set and both
        /// quote and line are present. The line's ID is added to the affected list once, with no
        /// duplicates. The hook runs in every case, including when nothing was written.
        /// </summary>
        public static void AfterApplyGlobalChangesToSpecificLine(
            clsQuotation Quote, clsLineItemMaster lim1, bool bUpdateLineInQuote, clsApplicationObject AppObject, bool IsProductChange, bool bTempSuccess,
            AProgrammingPoints ProgrammingPoints, List<Guid> AffectedLineItemMasters)
        {
            if (bUpdateLineInQuote && Quote != null && lim1 != null)
            {
                Guid lim1ID = lim1.LineItemMasterID;
                if (AffectedLineItemMasters != null && !AffectedLineItemMasters.Contains(lim1ID))
                {
                    AffectedLineItemMasters.Add(lim1ID);
                }

                Quote.EditLineItemMaster(lim1);
            }

            GlobalChangesInfo globalChangesInfo = new GlobalChangesInfo(AppObject, Quote, bTempSuccess, IsProductChange);

            globalChangesInfo.AffectedLineItemMaster = lim1;
            ProgrammingPoints.AfterApplyGlobalChangesToLIM(globalChangesInfo);
        }

        /// <summary>
        /// Produces the row that a series change shows for one line: description, image type,
        /// status, per-question detail text, and whether to write the line back. The main branch is
        /// chosen by, in order: an earlier error, a temporary success with no result XML, result
        /// XML present, or neither.
        /// </summary>
        public static void DetermineSeriesChangeToSpecificLineOutput(string resultXML,
            clsApplicationObject appObject,
            string originalDescription, string errorMessage, bool isTempSuccess,
            clsLineItemMaster lim, AProgrammingPoints programmingPoints, string pkUpdateMessages,
            ref bool errorOccurred,

            out bool updateLineInQuote, out int imageType, out string status, out string newDescription,
            out string resultDetailsText, out List<string>validationMessages,
            BackgroundWorker backgroundWorker = null, DoWorkEventArgs doWorkEvent = null)
        {
            // Normalizes the description so that the branches that reuse it never yield null.
            originalDescription = originalDescription ?? string.Empty;
            updateLineInQuote = false;
            resultDetailsText = string.Empty;
            validationMessages = new List<string>();

            if (errorOccurred)
            {
                newDescription = GetLineDescriptionForSeriesChange(lim);
                imageType = 3;
                // An earlier error keeps the current line description and never marks the line for
                // update.
                status = "Error";
            }
            else if (isTempSuccess && string.IsNullOrWhiteSpace(resultXML))  // no changes made (i.e. default series must be chosen)
            {
                newDescription = GetLineDescriptionForSeriesChange(lim);
                imageType = 1;
                status = "Successful";

                updateLineInQuote = true;
            }
            else if (!string.IsNullOrWhiteSpace(resultXML))  // if there is no resultXml and no exception then something was canceled or there was no change to the line - no updates are needed
            {
                // The result XML needs a root with a Result child. Each Question child needs at
                // least one attribute and a Result child, while Message is optional.
                XmlDocument doc = new XmlDocument();
                doc.LoadXml(resultXML);
                XmlElement root = doc.DocumentElement;

                XmlNode resultNode = root.SelectSingleNode("Result");
                XmlNodeList questionNodeList = root.SelectNodes("Question");

                // Only "UnSuccessful" keeps the original description. "Successful" and any other
                // text show the line's current description, and status copies the result text
                // exactly as given.
                if (resultNode.InnerText == "Successful")
                {
                    newDescription = GetLineDescriptionForSeriesChange(lim);
                    imageType = 2;
                }
                else if (resultNode.InnerText == "UnSuccessful")
                {
                    newDescription = originalDescription;
                    imageType = 3;
                }
                else
                {
                    newDescription = GetLineDescriptionForSeriesChange(lim);
                    imageType = 3;
                }
                status = resultNode.InnerText;

                foreach (XmlNode questionNode in questionNodeList)
                {
                    string questionNum = questionNode.Attributes.Item(0).Value;
                    XmlNode answerNode = questionNode.SelectSingleNode("Answer");
                    XmlNode questionResultNode = questionNode.SelectSingleNode("Result");
                    XmlNode messageNode = questionNode.SelectSingleNode("Message");

                    // Each question adds one line of the form tab, first attribute value, " - ",
                    // result, and then " - " and the message if one is present. For example,
                    // attribute 12, result Successful and message "x" give "\t12 - Successful -
                    // x\n".
                    resultDetailsText = resultDetailsText + "\t" + questionNum + " - " + questionResultNode.InnerText;

                    if (messageNode != null && messageNode.InnerText.Length > 0)
                    {
                        resultDetailsText = resultDetailsText + " - " + messageNode.InnerText;
                    }

                    resultDetailsText = resultDetailsText + "\n";
                }


                // A pending cancellation blocks the update even after a temporary success. The
                // blank-XML success branch above makes no such check.
                if (doWorkEvent != null && backgroundWorker?.CancellationPending == true)
                {
                    doWorkEvent.Cancel = true;
                }
                else if (isTempSuccess)
                {
                    updateLineInQuote = true;
                }
            }
            else
            {
                newDescription = originalDescription;

                // With no XML and no temporary success, an error message turns the line into a
                // failure and sets the caller's errorOccurred through the ref parameter.
                if (!string.IsNullOrEmpty(errorMessage))
                {
                    errorOccurred = true;
                    imageType = 3;
                    status = "Failed";
                }
                else
                {
                    imageType = 1;
                    status = "No Changes Made";
                }
            }

            bool hasValidationIssue = false;
            // Product group date checks run only for lines that will be written back. The PK
            // update check below runs for every outcome.
            if (updateLineInQuote)
            {
                string newMessage = CheckProductGroupDatesAfterChange(lim, appObject, programmingPoints);
                if (!string.IsNullOrEmpty(newMessage))
                {
                    hasValidationIssue = true;
                    validationMessages.Add(newMessage);
                }
            }

            string pkUpdateMessage = CheckPKUpdateMessagesAfterChange(pkUpdateMessages, appObject);
            if (!string.IsNullOrEmpty(pkUpdateMessage))
            {
                hasValidationIssue = true;
                validationMessages.Add(pkUpdateMessage);
            }

            // The warning suffix is added only when the status is exactly "Successful". For
            // example, an "UnSuccessful" status with a PK warning stays unchanged.
            if (hasValidationIssue && status == "Successful")
            {
                status = $"{status} - with warning(s)";
            }
        }

        public static string GetLineDescriptionForSeriesChange(clsLineItemMaster lim)
        {
            // For example, display number 3 with a first line item described as "Casement" gives
            // "Line Number 3 - Casement". A master with no line items gives just "Line Number 3".
            string lineDescription = $"Line Number {lim.NumberForDisplay}";

            if (lim.LineItems.Count > 0)
            {
                lineDescription = $"{lineDescription} - {((clsLineItem)lim.LineItems[0]).Description}";
            }

            return lineDescription;
        }

        /// <summary>
        /// The series-change counterpart of AfterApplyGlobalChangesToSpecificLine: it writes back
        /// conditionally, records the affected ID once, and always calls the series hook with the
        /// temporary result.
        /// </summary>
        public static void AfterApplySeriesChangeToSpecificLine(
            clsQuotation quote, clsLineItemMaster lim, bool updateLineInQuote, clsApplicationObject appObject, bool tempSuccess,
            AProgrammingPoints programmingPoints, List<Guid> affectedLineItemMasters)
        {
            if (updateLineInQuote && quote != null && lim != null)
            {
                Guid lineItemID = lim.LineItemMasterID;
                if (affectedLineItemMasters != null && !affectedLineItemMasters.Contains(lineItemID))
                {
                    affectedLineItemMasters.Add(lineItemID);
                }

                quote.EditLineItemMaster(lim);
            }

            AfterGlobalSeriesChangesInfo info = new AfterGlobalSeriesChangesInfo(appObject, quote) { AffectedLineItemMaster = lim, CurrentResult = tempSuccess };

            programmingPoints.AfterApplyGlobalChangeSeriesToLIM(info);
        }
    }
}
