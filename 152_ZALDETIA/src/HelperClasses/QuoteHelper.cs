using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Preferences;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.StockUnits;
using WeltaRia;
using WeltaRia.ProgrammingPoints;
using WeltaRia.WebCommon;
using ZALDETIA.User;
using ZALDETIA.HelperClasses.Resources;



namespace ZALDETIA.HelperClasses
{
    //====================================================================================================
    /// <summary>
    /// Helper class for <see cref="clsQuotation"/>.
    /// </summary>
    public static class QuoteHelper
    {
        /// <summary>
        /// Perform read only checks on the quote and display a message if the quote is read only due to:
        ///     The reason the quote is opened read only.
        ///     Read only security for anyone.
        ///     Quote status and security.
        ///     Quote certification status.
        ///
        /// NOTE: If opening up a quote on a System.Windows form that can be modified, the
        ///       form must have an event handler that handles the quote's ReadOnly event (see the
        ///       OpenedQuoteReadOnlyEventArgs class) which marks the form as read only when fired and forces the rest of the form
        ///       to be disabled.
        /// </summary>
        public static OpenedLockStatus PerformReadOnlyChecksOnQuote(clsApplicationObject appObject, QuoteStatus quoteStatus, ChildQuoteTypes quoteChildType, CanceledStatus quoteCanceledStatus, bool quoteFlaggedReadOnly, bool quoteWasCertified, int quoteWorkflowQueueStatus, Guid specialOrderOwnerUserID, DateTime firstOrderDate, bool allPOLinesInvoiced, bool quoteIsActiveWarrantyOrder, ref string message, ref string messageCaption)
        {
            // The checks below form one if/else-if chain, so only the first matching rule sets the
            // message, caption and lock status. Reordering branches changes which message a user
            // sees and can change the result, because several later branches test statuses or
            // permissions that earlier ones already decided.
            OpenedLockStatus quoteLockStatus = OpenedLockStatus.Normal;

            // Quote Template
            if ((QuoteStatus)quoteStatus == QuoteStatus.QuoteTemplate && !appObject.User.ValidateSecurity("CanEditTemplates"))
            {
                if (!string.IsNullOrEmpty(appObject.TranslationConfig.YouDoNotHaveEditTemplateSecurityThereforeThisQuoteIsReadOnly))
                {
                    message = appObject.TranslationConfig.YouDoNotHaveEditTemplateSecurityThereforeThisQuoteIsReadOnly;
                }
                else
                {
                    // The template system name is lower-cased so it reads naturally inside the
                    // sentence.
                    message = string.Format(Strings.TheSecurityPermissionsDoNotPermitEditingTemplateQuotes, appObject.AppConfig.SystemNameTemplateSingular.ToLower());
                    message += "  " + Strings.AnyChangesYouMakeWillNotBeAbleToBeSavedThisQuoteIsReadOnly;
                }

                messageCaption = Strings.OpenQuoteValidation;

                quoteLockStatus = OpenedLockStatus.ReadOnly;
            }

            // CannotEditQuotes
            else if (appObject.User.ValidateSecurity("CannotEditQuotes"))
            {
                message = Strings.TheSecurityPermissionsDoNotPermitEditingQuotes;
                messageCaption = "Warning";

                quoteLockStatus = OpenedLockStatus.ReadOnly;
            }

            // CannotEditContractedQuotes
            else if (appObject.User.ValidateSecurity("CannotEditContractedQuotes") && quoteStatus == QuoteStatus.Contracted)
            {
                message = Strings.TheSecurityPermissionsDoNotPermitEditingContractedQuotes;
                messageCaption = Strings.Warning;

                quoteLockStatus = OpenedLockStatus.ReadOnly;
            }

            // CannotEditQuoteAfterCertify
            else if (Convert.ToBoolean(quoteWasCertified) && appObject.User.ValidateSecurity("CannotEditQuoteAfterCertify"))
            {
                message = Strings.ThisQuoteIsReadOnlyBecauseItHasAlreadyBeenCertifiedAnyChangesYouMakeWillNotBeSaved;
                messageCaption = Strings.Notification;

                quoteLockStatus = OpenedLockStatus.ReadOnly;
            }

            else if ((QuoteStatus)quoteStatus == QuoteStatus.Job)
            {
                message = GetMessageForThisDesignReadOnly(appObject, Strings.ThisQuoteIsReadOnly);
                messageCaption = Strings.Notification;

                quoteLockStatus = OpenedLockStatus.ReadOnly;
            }

            else if (allPOLinesInvoiced && !appObject.User.ValidateSecurity("ModifyReadOnlyQuotes"))
            {
                message = Strings.TheLineItemsForThisQuoteHaveBeenInvoicedAndTheQuoteHasBeenMarkedAsReadOnly; //"The line items for this quote have been invoiced and the quote has been marked as read-only.";
                messageCaption = Strings.Notification;

                quoteLockStatus = OpenedLockStatus.ReadOnly;
            }

            // Quote flagged as read only
            else if (quoteFlaggedReadOnly && !appObject.User.ValidateSecurity("ModifyReadOnlyQuotes"))
            {
                message = GetMessageForThisDesignReadOnly(appObject, Strings.ThisQuoteIsReadOnly);
                messageCaption = Strings.Notification;

                quoteLockStatus = OpenedLockStatus.ReadOnly;
            }

            // if the quote is a service quote and service orders are turned off
            else if (quoteChildType == ChildQuoteTypes.ServiceOrder && !QuoteServiceOrderHelper.AllowServiceOrders(appObject))
            {
                message = Strings.TheQuoteIsAServiceQuoteAndHasBeenMarkedAsReadOnly;
                messageCaption = Strings.Notification;

                quoteLockStatus = OpenedLockStatus.ReadOnly;
            }

            // PendingOrderAck or a quote in the order workflow queue
            else if (quoteStatus == QuoteStatus.PendingOrderAck ||
                     (quoteStatus != QuoteStatus.Canceled && quoteWorkflowQueueStatus > 0 && appObject.User.ValidateSecurity("OrderStartWorkflow")))
            {
                // A user with ReOrderQuote leaves this branch with ReadWrite. Because this is an
                // else-if chain, no later status rule is evaluated for such a quote.
                if (appObject.User.ValidateSecurity("ReOrderQuote"))
                {
                    // Do nothing if the user can reorder
                }
                else if (quoteStatus == QuoteStatus.Deleted) // This scenario should not occur in normal circumstances
                {
                    message = Strings.ThisQuoteHasBeenDeletedAnyChangesYouMakeWillNotBeAbleToBeSavedThisQuoteIsReadOnly;
                    messageCaption = Strings.Notification;

                    quoteLockStatus = OpenedLockStatus.ReadOnly;
                }
                else
                {
                    // A user with ModifyReadOnlyQuotes still gets ReadOnly here, only with a
                    // softer message. Whether they may save is decided by
                    // QuoteCanBeSavedProactive, which lets ModifyReadOnlyQuotes override ReadOnly.
                    message = appObject.User.ValidateSecurity("ModifyReadOnlyQuotes") ? Strings.ThisQuoteHasBeenOrderedAndIsReadOnlyButDueToSecuritySettingsYouAreAbleToEditTheQuote : Strings.ThisQuoteHasBeenOrderedAndIsReadOnlyYouWillNotBeAbleToMakeOrSaveChanges;
                    messageCaption = Strings.Notification;

                    quoteLockStatus = OpenedLockStatus.ReadOnly;
                }
            }
            else if (quoteStatus == QuoteStatus.Canceled)
            {
                // DateTime.MinValue means the quote was never ordered, so the "quote canceled"
                // wording is used. Any other date means it was ordered and the "order canceled"
                // wording is used.
                if (firstOrderDate == DateTime.MinValue)
                {
                    message = Strings.ThisQuoteHasBeenCanceledAnyChangesYouMakeWillNotBeAbleToBeSavedThisQuoteIsReadOnly;
                }
                else
                {
                    message = Strings.ThisOrderHasBeenCanceledAnyChangesYouMakeWillNotBeAbleToBeSavedThisOrderIsReadOnly;
                }

                messageCaption = "Notification";

                quoteLockStatus = OpenedLockStatus.ReadOnly;
            }
            else if (quoteStatus == QuoteStatus.Ordered)
            {
                // A manufacturer may edit an ordered quote only when the configuration also allows
                // it; both conditions must hold to keep ReadWrite.
                if (appObject.User.Manufacturer && appObject.AppConfig.ManufacturerModifyOrderAckQuotes)
                {
                    // Do nothing if the user is a manufacturer and can modify Ack'd quotes
                }
                else if (quoteCanceledStatus == CanceledStatus.True)
                {
                    message = Strings.ThisQuoteHasBeenCanceledAnyChangesYouMakeWillNotBeAbleToBeSavedThisQuoteIsReadOnly;

                    messageCaption = Strings.Notification;

                    quoteLockStatus = OpenedLockStatus.ReadOnly;
                }
                else
                {
                    message = appObject.User.ValidateSecurity("ModifyReadOnlyQuotes") ? Strings.ThisQuoteHasBeenOrderedAndIsReadOnlyButDueToSecuritySettingsYouAreAbleToEditTheQuote : Strings.ThisQuoteHasBeenOrderedAndIsReadOnlyYouWillNotBeAbleToMakeOrSaveChanges;

                    messageCaption = Strings.Notification;

                    quoteLockStatus = OpenedLockStatus.ReadOnly;
                }
            }
            else if (quoteStatus == QuoteStatus.PendingCreditHold)
            {
                // For quotes pending a credit hold, only users who can override the hold may edit.
                // Everyone else gets ReadOnly.
                if (!appObject.User.ValidateSecurity("CanOverrideCreditHold"))
                {
                    message = Strings.ThisOrderHasBeenHeldAndIsPendingCreditHoldAnyChangesYouMakeWillNotBeAbleToBeSavedThisOrderIsReadOnly;
                    messageCaption = Strings.Notification;

                    quoteLockStatus = OpenedLockStatus.ReadOnly;
                }
            }
            else if (quoteStatus == QuoteStatus.PendingPrePayNumber)
            {
                // For orders pending a prepay number, only users with CanOrderCustomPrepay keep
                // edit access.
                if (!appObject.User.ValidateSecurity("CanOrderCustomPrepay"))
                {
                    message = Strings.ThisOrderHasBeenHeldAndIsPendingPrepayNumberAnyChangesYouMakeWillNotBeAbleToBeSavedThisOrderIsReadOnly;
                    messageCaption = Strings.Notification;
                    quoteLockStatus = OpenedLockStatus.ReadOnly;
                }
            }
            else if (quoteStatus == QuoteStatus.OrderHeld)
            {
                // The quote stays editable if the user holds either held-order permission. It is
                // locked only when both are missing.
                if (!appObject.User.ValidateSecurity("CanReleaseHeldOrders") && !appObject.User.ValidateSecurity("CanEditHeldOrders"))
                {
                    if (appObject.AppConfig.ShowAltNotificationMessageOrderHeld)
                    {
                        message = Strings.ThisOrderIsReadOnlyPleaseContactYourCustomerServiceRepresentativeForAssistance;
                    }
                    else
                    {
                        message = Strings.ThisOrderHasBeenHeldAndIsPendingApprovalAnyChangesYouMakeWillNotBeAbleToBeSavedThisOrderIsReadOnly;
                    }

                    messageCaption = Strings.Notification;

                    quoteLockStatus = OpenedLockStatus.ReadOnly;
                }
            }
            else if (quoteStatus == QuoteStatus.QuoteAcknowledged || quoteStatus == QuoteStatus.CustomQuoteStatus1 ||
                     quoteStatus == QuoteStatus.Rejected || quoteStatus == QuoteStatus.Deleted && !appObject.AppConfig.DoNotInferOrderedFromDeleted ||
                     quoteStatus == QuoteStatus.QuoteAPIRejected || quoteStatus == QuoteStatus.QuoteVendorPricing)
            {
                message = appObject.User.ValidateSecurity("ModifyReadOnlyQuotes") ? Strings.ThisQuoteHasBeenOrderedAndIsReadOnlyButDueToSecuritySettingsYouAreAbleToEditTheQuote : Strings.ThisQuoteHasBeenOrderedAndIsReadOnlyYouWillNotBeAbleToMakeOrSaveChanges;
                messageCaption = Strings.Notification;

                quoteLockStatus = OpenedLockStatus.ReadOnly;
            }
            else if (quoteStatus == QuoteStatus.Deleted && appObject.AppConfig.DoNotInferOrderedFromDeleted)
            {
                message = Strings.ThisQuoteHasBeenDeletedAnyChangesYouMakeWillNotBeAbleToBeSavedThisQuoteIsReadOnly;
                messageCaption = Strings.Notification;

                quoteLockStatus = OpenedLockStatus.ReadOnly;
            }
            else if (quoteStatus == QuoteStatus.PendingCertification)
            {
                message = Strings.ThisQuoteIsPendingCertificationAnyChangesYouMakeWillNotBeAbleToBeSavedThisQuoteIsReadOnly;
                messageCaption = Strings.Notification;

                quoteLockStatus = OpenedLockStatus.ReadOnly;
            }
            else if (quoteStatus == QuoteStatus.Certified)
            {
                message = Strings.ThisQuoteHasBeenCertifiedCertainChangesWillRequireYouToRecertifyTheQuotation;
                messageCaption = Strings.Notification;

                // Certified quotes open in a distinct state rather than plain ReadOnly.
                // QuoteCanBeSavedProactive only blocks OpenedLockStatus.ReadOnly, so a quote
                // opened in this state can still be saved.
                quoteLockStatus = OpenedLockStatus.ReadOnly_ProactiveRecertification;
            }
            else if (quoteStatus == QuoteStatus.Engineering &&
                     appObject.AppConfig.AllowSpecialOrderUnitModifyBeforeAssignToEngineer && specialOrderOwnerUserID == Guid.Empty)
            {
                // Do nothing here -- let special order pass to editable state
            }
            else if (quoteStatus == QuoteStatus.Engineering && !appObject.AppConfig.AllowEngineeringQuoteEdits &&
                     !appObject.User.ValidateSecurity("Engineer"))
            {
                message = Strings.ThisQuoteIsWaitingForEngineeringAnyChangesYouMakeWillNotBeAbleToBeSavedThisQuoteIsReadOnly;
                messageCaption = Strings.Notification;
                quoteLockStatus = OpenedLockStatus.ReadOnly;
            }
            else if (quoteStatus == QuoteStatus.PendingBooked)
            {
                message = Strings.ThisQuoteIsPendingBookingAnyChangesYouMakeWillNotBeAbleToBeSavedThisQuoteIsReadOnly;
                messageCaption = Strings.Notification;

                quoteLockStatus = OpenedLockStatus.ReadOnly;
            }
            else if (quoteStatus == QuoteStatus.PendingVerification)
            {
                // Manufacturers may always edit quotes pending verification. Others are locked.
                if (!appObject.User.Manufacturer)
                {
                    message = Strings.ThisQuoteIsPendingVerificationAnyChangesYouMakeWillNotBeSavedThisQuoteIsReadOnly;
                    messageCaption = Strings.Notification;

                    quoteLockStatus = OpenedLockStatus.ReadOnly;
                }
            }
            else if (quoteStatus == QuoteStatus.PendingWorkflow)
            {
                // Workflow locking applies only when the configuration requires workflow security.
                if (appObject.AppConfig.RequireWorkflowSecurity && !appObject.User.ValidateSecurity("CanEditWorkflowQuotes"))
                {
                    message = Strings.ThisQuoteIsPendingWorkflowCompletionAnyChangesYouMakeWillNotBeSavedThisQuoteIsReadOnly;

                    messageCaption = Strings.Notification;

                    quoteLockStatus = OpenedLockStatus.ReadOnly;
                }
            }
            return quoteLockStatus;
        }

        /// <summary>
        /// Gets the appropriate message to display when the quote is read only due to it being flagged as
        /// open as read only for design purposes (line items are not shipped and check ShowLockedMessageIfThisDesignIsReadOnlyDueToLineItems).
        /// </summary>
        public static string GetMessageForThisDesignReadOnly(clsApplicationObject appObject, string message)
        {
            // A non-empty translation replaces the whole message. Otherwise the passed text is
            // treated as a format string whose {0} receives the retail quote name.
            message = (appObject.TranslationConfig != null && !string.IsNullOrEmpty(appObject.TranslationConfig.ThisQuoteIsReadOnly2)) 
                          ? appObject.TranslationConfig.ThisQuoteIsReadOnly2 
                          : string.Format(message, appObject.AppConfig.SystemNameRetailQuoteSingular);

            return message;
        }

        /// <summary>
        /// Performs proactive checks on a quote to determine if it can be saved.
        /// </summary>
        /// <param name="appObject">Application object.</param>
        /// <param name="quoteReadOnly">True if the quote is read only.</param>
        /// <param name="quoteStatus">The quote's status.</param>
        /// <param name="previousCanceledStatus">Whether or not the quote was already canceled.</param>
        /// <param name="newCanceledStatus">Whether or not the quote is going to be canceled.</param>
        /// <param name="openedLockStatus">Whether or not the quote was opened in a read only state.</param>
        /// <returns>True if the quote can be saved, false otherwise.</returns>
        public static bool QuoteCanBeSavedProactive(clsApplicationObject appObject, bool quoteReadOnly, QuoteStatus quoteStatus, CanceledStatus previousCanceledStatus, CanceledStatus newCanceledStatus, OpenedLockStatus openedLockStatus)
        {
            // A hard stop comes first. A read-only flag or a ReadOnly open state blocks saving
            // unless ModifyReadOnlyQuotes is held. Job status and the CannotSaveQuotes deny
            // permission always block.
            if (((quoteReadOnly || openedLockStatus == OpenedLockStatus.ReadOnly) && !appObject.User.ValidateSecurity("ModifyReadOnlyQuotes")) || 
                quoteStatus == QuoteStatus.Job || appObject.User.ValidateSecurity("CannotSaveQuotes"))
            {
                return false;
            }

            bool qcbs = false;

            // Held orders can be barred from re-saving by configuration. The switch below can only
            // lower this result, never raise it.
            if (appObject.AppConfig.DisableReSaveOrderHeldQuote && quoteStatus == QuoteStatus.OrderHeld)
            {
                qcbs = false;
            }
            else
            {
                qcbs = true;
            }

            switch (quoteStatus)
            {
                case QuoteStatus.Canceled:
                    // This blocks un-canceling through a save: a quote that was canceled and is
                    // now marked not canceled cannot be saved.
                    if (previousCanceledStatus == CanceledStatus.True && newCanceledStatus == CanceledStatus.False)
                    {
                        qcbs = false;
                    }
                    break;
                // Archived quotes can never be saved.
                case QuoteStatus.Archived:
                    qcbs = false;
                    break;
            }

            return qcbs;
        }
        
        /// <summary>
        /// Validate that the quote is ok for saving via Sku Save.  Callls programming point for additional validation.
        /// </summary>
        public static bool ValidateQuoteForSKUSave(ValidateQuoteForSKUSaveParameters param, AProgrammingPoints programmingPoints)
        {
            #region Validate 'ProductBuilderConfiguration.UniqueIdentifierType' StockUnits

            StringBuilder sb = new StringBuilder();
            bool hasDuplicateIdentifierError = false;

            //Dictionary used to store the SKU identifier and the line number it is attached to.
            Dictionary<string, int> SkuIdentifierLineItemDictionary = new Dictionary<string, int>();

            foreach (clsLineItemMaster lineItemMaster in param.Quote.LineItemMasters)
            {
                // Identifiers are trimmed before comparison, so values that differ only by
                // surrounding spaces count as duplicates. The first line that uses an identifier
                // is the one reported for later repeats.
                if (SkuIdentifierLineItemDictionary.ContainsKey(lineItemMaster.SKUIdentifier.Trim()))
                {
                    // first time through, add the header
                    if (!hasDuplicateIdentifierError)
                    {
                        sb.AppendLine(Strings.SKUSaveDuplicateIdentifierHeaderLine);
                        hasDuplicateIdentifierError = true;
                    }

                    // add the detail line
                    sb.AppendLine(
                        string.Format(Strings.SKUSaveDuplicateIdentifierDetail, lineItemMaster.NumberForDisplay.ToString(), SkuIdentifierLineItemDictionary[lineItemMaster.SKUIdentifier.Trim()].ToString(), lineItemMaster.SKUIdentifier));
                }
                else
                {
                    SkuIdentifierLineItemDictionary.Add(lineItemMaster.SKUIdentifier.Trim(), lineItemMaster.NumberForDisplay);
                }
            }
            #endregion

            #region Validate 'ProductBuilderConfiguration.UniqueIdentifierType' HashCode and Part numbers on Stock Units

            bool hasDuplicateHashError = false;

            //Dictionary to store a hash code and the line# that contains it.
            Dictionary<string, string> hashCodeList = new Dictionary<string, string>();
            List<string> missingHashCodeLineNumbers = new List<string>();

            Dictionary<int, string> dsPartNumberList = new Dictionary<int, string>();
            StringBuilder partNumErrorMsgDetails = new StringBuilder();

            foreach (clsLineItemMaster lineItemMaster in param.Quote.LineItemMasters)
            {
                // For masters with several line items, only the presence of hash data is checked.
                // Their hashes are not compared for duplicates.
                if (lineItemMaster.LineItems.Count > 1)
                {
                    foreach (clsLineItem lineItem in lineItemMaster.LineItems)
                    {
                        if (lineItem.ExtraDataClass.ExtraFields["StockUnitHashCodeList"] == null)
                        {
                            missingHashCodeLineNumbers.Add(lineItemMaster.Number + @"-" + lineItem.Number);
                        }
                    }
                }

                else if (lineItemMaster.LineItems.Count == 1)
                {
                    clsLineItem lineItem = lineItemMaster.LineItems[0] as clsLineItem;
                    if (lineItem != null)
                    {
                        // Only single-item masters are checked for duplicates: custom
                        // configurators by hash code, part-number configurators by part number.
                        // Any other configurator type is skipped.
                        if (lineItem.ConfiguratorType == ConfiguratorTypes.CustomConfigurator)
                        {
                            clsNameValue nvp = lineItem.ExtraDataClass.ExtraFields["StockUnitHashCodeList"];
                            if (nvp != null)
                            {
                                StockUnitHashCodeList stockUnitHashCodeList = new StockUnitHashCodeList();
                                stockUnitHashCodeList.LoadSerialization(nvp.Value);

                                // The ProductModelOption hash takes precedence; the Manual hash is
                                // used only when that one is absent. If neither exists, the line
                                // is reported as missing a hash.
                                StockUnitHashCode shashcode = stockUnitHashCodeList.FindByHashingMethod(StockUnitHashMethods.ProductModelOption);

                                if (shashcode == null)
                                {
                                    shashcode = stockUnitHashCodeList.FindByHashingMethod(StockUnitHashMethods.Manual);
                                }

                                if (shashcode != null)
                                {
                                    string stHash = shashcode.HashCode;

                                    if (hashCodeList.ContainsKey(stHash))
                                    {
                                        // first time through, add the header
                                        if (!hasDuplicateHashError)
                                        {
                                            // A blank line separates this section from the
                                            // identifier section when that section has already
                                            // written text.
                                            if (hasDuplicateIdentifierError)
                                            {
                                                sb.AppendLine();
                                            }

                                            hasDuplicateHashError = true;

                                            sb.AppendLine(Strings.SKUSaveDuplicateHashCodeHeaderLine);
                                        }

                                        // add the detail line
                                        sb.AppendLine(
                                            string.Format(Strings.SKUSaveDuplicateHashCodeDetail, hashCodeList[stHash].ToString(), lineItemMaster.Number.ToString(), stHash));
                                    }
                                    else
                                    {
                                        hashCodeList.Add(stHash, lineItemMaster.Number.ToString());
                                    }
                                }
                                else
                                {
                                    missingHashCodeLineNumbers.Add(lineItemMaster.Number.ToString());
                                }
                            }
                            else
                            {
                                missingHashCodeLineNumbers.Add(lineItemMaster.Number.ToString());
                            }
                        }
                        else if (lineItem.ConfiguratorType == ConfiguratorTypes.PartNumberConfigurator)
                        {
                            // Part numbers are compared exactly, without trimming, and each repeat
                            // is reported against the first line that used the part number.
                            if (dsPartNumberList.ContainsKey(lineItem.PartNumber))
                            {
                                // first time through, add the header
                                if (partNumErrorMsgDetails.Length == 0)
                                {
                                    partNumErrorMsgDetails.AppendLine(Strings.SKUSaveDuplicatePartNumberHeaderLine);
                                }

                                // add the detail line
                                partNumErrorMsgDetails.AppendLine(
                                   string.Format(Strings.SKUSaveDuplicatePartNumberDetail, dsPartNumberList[lineItem.PartNumber], lineItemMaster.Number.ToString(), lineItem.PartNumber.ToString()));
                            }
                            else
                            {
                                dsPartNumberList.Add(lineItem.PartNumber, lineItemMaster.Number.ToString());
                            }
                        }
                    }
                }
            }

            // combine
            if (partNumErrorMsgDetails.Length > 0)
            {
                sb.AppendLine(partNumErrorMsgDetails.ToString());
            }

            // add missing hash code lines
            if (missingHashCodeLineNumbers.Count > 0)
            {
                // The blank separator line is added only if an earlier section wrote text.
                if (hasDuplicateIdentifierError || hasDuplicateHashError)
                {
                    sb.AppendLine();
                }

                foreach (string lineMissingHash in missingHashCodeLineNumbers)
                {
                    sb.AppendLine(string.Format(Strings.SKUSaveLineMissingHashCode, lineMissingHash));
                }
            }
            #endregion

            // Return the message and bool.
            param.ErrorMessage = sb.ToString();
            return programmingPoints.ValidateQuoteForSKUSave(param);
        }

        /// <summary>
        /// Name says it all.
        /// </summary>
        /// <param name="param"></param>
        /// <param name="programmingPoints"></param>
        public static void GetConfigurableFilterValuesForProductBuilder(GetConfigurableFilterValuesForProductBuilderParameters param, AProgrammingPoints programmingPoints)
        {
            if (param.AppObject.AppConfig != null)
            {
                // Filters are filled only when the production builder is enabled and a quote is
                // present. The programming point is called in every case.
                if (param.AppObject.AppConfig.ProductBuilderConfiguration.UseProductionBuilder && param.Quote != null)
                {
                    ClientsStruct quoteClient = param.Quote.clientinfo;

                    // Each FilterOptionN names a property of the quote's client. Reflection copies
                    // that property's value as a string, and blank or unknown names leave the
                    // filter untouched. A property that exists but holds null yields an empty
                    // string.
                    if (!string.IsNullOrEmpty(param.AppObject.AppConfig.ProductBuilderConfiguration.FilterOption1) &&
                        quoteClient.GetType().GetProperty(param.AppObject.AppConfig.ProductBuilderConfiguration.FilterOption1) != null)
                    {
                        param.FilterOption1 = Convert.ToString(quoteClient.GetType().GetProperty(param.AppObject.AppConfig.ProductBuilderConfiguration.FilterOption1).GetValue(quoteClient, null));
                    }
                    if (!string.IsNullOrEmpty(param.AppObject.AppConfig.ProductBuilderConfiguration.FilterOption2) &&
                        quoteClient.GetType().GetProperty(param.AppObject.AppConfig.ProductBuilderConfiguration.FilterOption2) != null)
                    {
                        param.FilterOption2 = Convert.ToString(quoteClient.GetType().GetProperty(param.AppObject.AppConfig.ProductBuilderConfiguration.FilterOption2).GetValue(quoteClient, null));
                    }
                    if (!string.IsNullOrEmpty(param.AppObject.AppConfig.ProductBuilderConfiguration.FilterOption3) &&
                        quoteClient.GetType().GetProperty(param.AppObject.AppConfig.ProductBuilderConfiguration.FilterOption3) != null)
                    {
                        param.FilterOption3 = Convert.ToString(quoteClient.GetType().GetProperty(param.AppObject.AppConfig.ProductBuilderConfiguration.FilterOption3).GetValue(quoteClient, null));
                    }

                    if (!string.IsNullOrEmpty(param.AppObject.AppConfig.ProductBuilderConfiguration.FilterOption4) &&
                        quoteClient.GetType().GetProperty(param.AppObject.AppConfig.ProductBuilderConfiguration.FilterOption4) != null)
                    {
                        param.FilterOption4 = Convert.ToString(quoteClient.GetType().GetProperty(param.AppObject.AppConfig.ProductBuilderConfiguration.FilterOption4).GetValue(quoteClient, null));
                    }
                }
            }

            programmingPoints.GetConfigurableFilterValuesForProductBuilder(param);
        }

        /// <summary>
        /// This is for QuoteHeaderControl.DataCustomerInformationChanged
        /// </summary>
        public static bool QuoteShippingAddressIsLocked(clsQuotation quote, clsApplicationObject appObject)
        {
            // Shipping can be locked only once the quote has line items. An empty or null quote is
            // never locked.
            if (quote != null && quote.LineItemMasterCount() > 0)
            {
                // The global setting locks shipping regardless of brand and regardless of any
                // override permission.
                if (appObject.AppConfig.LockShippingBranchWhenExistLineItems) return true;

                // brand lock
                if (appObject.AppConfig.LockShippingBranchByBrandWhenExistLineItems.Count > 0)
                {
                    foreach (clsLineItemMaster li in quote.LineItemMasters)
                    {
                        if (li.Branded)
                        {
                            foreach (string brand in appObject.AppConfig.LockShippingBranchByBrandWhenExistLineItems)
                            {
                                // The brand lock matches a branded line's brand name against the
                                // configured names, with the configured names trimmed. It is
                                // skipped for users with OverrideShippingAddressBrandLock or when
                                // there is no data access.
                                if (!appObject.User.ValidateSecurity("OverrideShippingAddressBrandLock") && appObject.DataAccess != null && brand.Trim() == appObject.DataAccess.GetBrandName(Convert.ToInt32(appObject.DataAccess.GetConfiguratorType(li.ConfiguratorID)), appObject.DataAccess.GetVersionInfo(li.ConfiguratorVersion).PKVersion, li.BrandID))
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
        /// This is for QuoteHeaderControl.DataCustomerInformationChanged
        /// </summary>
        public static void DetermineQuoteShippingAddressActionsAllowed(clsUser user, QuoteStatus quotestatus, out bool allowChangingAddress, out bool allowOverridingAddress)
        {
            // Both outputs default to false, so an ordered quote without
            // OverRideCustomerAfterOrder allows neither change nor override.
            allowChangingAddress = false;
            allowOverridingAddress = false;

            // Overriding the address always requires OverRideShipAddress. On ordered or
            // awaiting-acknowledgment quotes, changing it also requires
            // OverRideCustomerAfterOrder.
            if (quotestatus == QuoteStatus.Ordered || quotestatus == QuoteStatus.PendingOrderAck)
            {
                if (user.ValidateSecurity("OverRideCustomerAfterOrder"))
                {
                    allowChangingAddress = true;
                    allowOverridingAddress = user.ValidateSecurity("OverRideShipAddress");
                }
            }
            else
            {
                allowChangingAddress = true;
                allowOverridingAddress = user.ValidateSecurity("OverRideShipAddress");
            }
        }
        
        /// <summary>
        /// Saves child quote and parent (if necessary) without invoking "Update" programming point 
        /// to prevent changing the "Zip Used for Freight" in the `tlbPricedQuoteMaster` when quotation link is used.
        /// </summary>
        public static bool SaveChildQuote(clsQuotation parentQuote, clsQuotation childQuote, clsApplicationObject appObject, SimpleQuoteOperations simpleQuoteOperations, AProgrammingPoints programmingPoints)
        {
            bool saved = false;

            if (childQuote != null)
            {
                // The parent is used only when it has a real ID. Otherwise the child is saved on
                // its own.
                bool slavedQuote = (parentQuote != null && parentQuote.QuotationID != Guid.Empty);

                // The link is made only for a child with no parents yet, so re-saving does not add
                // a duplicate relationship.
                if (childQuote.ParentQuotes.Count == 0 && slavedQuote)
                {
                    CreateQuoteRelationship(parentQuote, childQuote);
                }

                // The parent is saved before the child, and its save result is ignored. The return
                // value reflects only the child's save.
                if (slavedQuote)
                {
                    // The before-save programming point is raised for each quote just before that
                    // quote is saved.
                    programmingPoints.BeforeQuoteSaveEvent(new SaveQuoteInfo(appObject, parentQuote));
                    simpleQuoteOperations.SaveQuote(parentQuote, false, true);
                }

                programmingPoints.BeforeQuoteSaveEvent(new SaveQuoteInfo(appObject, childQuote));
                saved = simpleQuoteOperations.SaveQuote(childQuote, false, true);
            }

            return saved;
        }
        
        /// <summary>
        /// Add a relationship for type quote link
        /// </summary>
        /// <param name="parentQuote"></param>
        /// <param name="childQuote"></param>
        /// <param name="comment"></param>
        public static void CreateQuoteRelationship(clsQuotation parentQuote, clsQuotation childQuote, string comment = null)
        {
            // A child gets at most one parent link through this method. The same relationship
            // object is added to both quotes, so the two sides share it.
            if (childQuote != null && parentQuote != null && parentQuote.QuotationID != Guid.Empty && childQuote.ParentQuotes.Count == 0)
            {
                var quoteRelationship = new QuoteRelationShip
                                            {
                                                Comment = comment ?? string.Empty,
                                                ChildID = childQuote.QuotationID,
                                                ChildQuoteNumber = childQuote.UserQuoteNumber,
                                                ParentID = parentQuote.QuotationID,
                                                ParentQuoteNumber = parentQuote.UserQuoteNumber,
                                                ChildType = childQuote.ChildType
                                            };

                childQuote.ParentQuotes.Add(quoteRelationship);
                parentQuote.ChildQuotes.Add(quoteRelationship);
            }
        }

        /// <summary>
        /// Set up the quote to use the twostep preference company information for the current user
        /// only for two step users.
        /// </summary>
        /// <param name="quote">New quote to set company preferences on</param>
        public static void UpdateTwoStepDataForNewQuote(clsQuotation quote, clsApplicationObject appObject)
        {
            // Check security, never blank for twostep users.
            bool isUserTwoStepSecurity = appObject.User.ValidateSecurity("TwoStepUser") || appObject.User.ValidateSecurity("TwoStep");
            // Two step user.
            if (isUserTwoStepSecurity)
            {
                quote.QuoteType = QuoteTypes.TwoStep;
            }
            // Grab default
            quote.TwoStepCompanyID = appObject.DataAccess.GetDefaultTwoStepCompanyID(appObject.User.UserID,
                                                                                    isUserTwoStepSecurity, quote.ClientID);
            // Still only returns empty guid for non-twostep clients.
            if (quote.TwoStepCompanyID != Guid.Empty)
            {
                // Not set by desktop app.
                quote.QuoteType = QuoteTypes.TwoStep;

                quote.TwoStepCompanyMarkupPriceType = appObject.DataAccess.GetTwoStepCompanyMarkupPriceType(quote.TwoStepCompanyID);
                quote.TwoStepCompanyDiscounts = appObject.DataAccess.GetTwoStepCompanyDiscounts(quote.TwoStepCompanyID);
            }
        }

        /// <summary>
        /// Change the two step company on a quote. This is more involved as it may require
        /// updating all of the line items on the quote in certain circumstances.
        /// </summary>
        /// <param name="quote">Quote to update</param>
        /// <param name="appObject"></param>
        /// <param name="programmingPoints"></param>
        /// <param name="newCompanyId">The new company guid.</param>
        /// <param name="updateCustomerMarkups">If company difference, update customer if set to, do it.</param>
        /// <param name="newMarginPct">Set the values of the new margins.</param>
        /// <param name="newMarginAmt">Set the values of the new margins.</param>
        public static void ChangeTwoStepCompanyOnQuote(clsQuotation quote, clsApplicationObject appObject, 
                                                AProgrammingPoints programmingPoints, Guid newCompanyId,
                                                bool updateCustomerMarkups, decimal? newMarginPct = null, decimal? newMarginAmt = null)
        {
            // Check the exclusions.
            if (newCompanyId != quote.TwoStepCompanyID && newCompanyId != Guid.Empty)
            {
                TwoStepCompanyData company = appObject.DataAccess.GetCompany(newCompanyId);

                // An unknown company, either null or with an empty ID, leaves the quote unchanged.
                if (company != null && company.CompanyID != Guid.Empty)
                {
                    //copy the vars in.
                    quote.TwoStepCompanyID = company.CompanyID;
                    quote.TwoStepCompanyMarkupPriceType = company.MarkupPriceType;
                    quote.TwoStepCompanyDiscounts = company.Discounts;

                    // Sanity
                    quote.QuoteType = QuoteTypes.TwoStep;

                    // NOTE:
                    // WebPrice is the price the web sends to 2Step Connect and the price that the 2Step user pays this
                    // dealer when 2Step orders the SKU.
                    // 2Step calculates the selling price and the margin.
                    // Update WebPrice on each line when:
                    // 1) the margin dialog is closed with OK (Apply)
                    // 2) the 2Step company changes on a 2Step quote

                    UpdateQuoteAfterChangingTwoStepCompany(quote, appObject, programmingPoints, updateCustomerMarkups, newMarginPct, newMarginAmt);
                }
            }
        }

        /// <summary>
        /// Pulled from ChangeTwoStepCompanyOnQuote because calculation in margin dlg requires it.
        /// </summary>
        public static void UpdateQuoteAfterChangingTwoStepCompany(clsQuotation quote, clsApplicationObject appObject, AProgrammingPoints programmingPoints, bool updateCustomerMarkups, decimal? newMarginPct = null, decimal? newMarginAmt = null)
        {
            // Support passing in the amounts.
            bool updateMargins = newMarginPct.HasValue || newMarginAmt.HasValue;

            // Supplying either margin value replaces both, with the missing one set to 0. For
            // example, passing only 10 for the percentage sets the amount preference to 0. The
            // pricing profile is cleared, and the preferences XML is regenerated so it matches the
            // new values.
            if (updateMargins)
            {
                quote.TwoStepMarginPctPreference = Convert.ToSingle(newMarginPct ?? 0);
                quote.TwoStepMarginAmtPreference = Convert.ToSingle(newMarginAmt ?? 0);
                quote.PricingProfile = null;

                // sync xml데이터 업데이트 값 동기화
                QuotePreferencesHelper.RegenerateQuotePreferencesXml(quote);
            }
            
            // Every line item is updated, so the new margins or company markups reach each line
            // before the quote margin is recalculated.
            foreach (clsLineItemMaster lineItemMaster in quote.LineItemMasters)
            {
                foreach (clsLineItem lineItem in lineItemMaster.LineItems)
                {
                    if (updateMargins)
                    {
                        lineItem.TwoStepMarkupPct = quote.TwoStepMarginPctPreference;
                        lineItem.TwoStepMarkupAmt = quote.TwoStepMarginAmtPreference;
                    }

                    if (updateCustomerMarkups)
                    {
                        PricingShared.SetLineItemMarkupFromTwoStepCompany(lineItem, quote, appObject);
                    }

                    // Each line's margin is validated after its markups are set, and the
                    // quote-level margin update runs last.
                    PricingShared.ValidateLineItemMargin(lineItem, quote, appObject, true);
                }
            }

            PricingHelper.UpdateMargin(quote, appObject, programmingPoints, true, true);
        }

        /// <summary>
        /// Remove two step companies from a quote.
        /// </summary>
        /// <param name="quote"></param>
        public static void RemoveTwoStepCompanyFromQuote(clsQuotation quote, clsApplicationObject appObject, AProgrammingPoints programmingPoints)
        {
            // A new TwoStepCompanyData supplies the "no company" values, so the quote's company
            // fields are reset to that object's defaults.
            TwoStepCompanyData company = new TwoStepCompanyData();

            quote.TwoStepCompanyID = company.CompanyID;
            quote.TwoStepCompanyMarkupPriceType = company.MarkupPriceType;
            quote.TwoStepCompanyDiscounts = company.Discounts;

            quote.QuoteType = QuoteTypes.CustomerQuote;

            PricingHelper.UpdateMargin(quote, appObject, programmingPoints, true, true);
        }

        /// <summary>
        /// Gets the line item master on the quote whose source line item master matches the given ID.
        /// </summary>
        /// <param name="quote"></param>
        /// <param name="sourceLineItemMasterID"></param>
        /// <returns></returns>
        public static clsLineItemMaster GetLineItemMasterBySource(clsQuotation quote, Guid sourceLineItemMasterID)
        {
            if (quote == null) return null;
            // This returns the first master whose source matches, or null if none matches.
            foreach (clsLineItemMaster li in quote)
            {
                if (sourceLineItemMasterID == li.SourceLineItemMaster)
                    return li;
            }
            return null;
        }

        /// <summary>
        /// Gets the line item on the quote whose source line item matches the given ID.
        /// </summary>
        /// <param name="quote"></param>
        /// <param name="sourceLineItemID"></param>
        /// <returns></returns>
        public static clsLineItem GetLineItemBySource(clsQuotation quote, Guid sourceLineItemID)
        {
            if (quote == null) return null;
            // The search goes through the masters in order and returns the first matching line
            // item.
            foreach (clsLineItemMaster item in quote)
            {
                clsLineItem subItem = LineItemMasterHelper.GetLineItemBySource(item, sourceLineItemID);
                if (subItem != null)
                    return subItem;
            }
            return null;
        }

        /// <summary>
        /// Called before a "Template Option" (therefore a child quote w/ type set to "TemplateOption")
        /// is added to the list of child quotes on the parent quote.
        /// </summary>
        public static void BeforeTemplateOptionSave(AProgrammingPoints programmingPoints, clsApplicationObject appObject, clsQuotation childTemplateOption, Guid rootParentQuoteId)
        {
            // Only children of type TemplateOption are affected. The PO number is cleared so the
            // option does not carry the parent's PO.
            if (childTemplateOption != null && childTemplateOption.ChildType == ChildQuoteTypes.TemplateOption)
            {
                childTemplateOption.PONumber = string.Empty;

                VerifyNextChildQuoteNumberSet(programmingPoints, appObject, childTemplateOption, rootParentQuoteId);
            }
        }

        /// <summary>
        /// Ensure that the next child quote number in the sequence for the root parent quote is set for the specified child quote, whose
        /// root parent quote Id is the specified quote Id (in the event that the child quote is nested at a level deeper than 2) if the
        /// user is online.
        /// </summary>
        /// <param name="programmingPoints">The programming points. Cannot be null</param>
        /// <param name="appObject">The application object. Cannot be null</param>
        /// <param name="childQuote">The child quote. Cannot be null</param>
        /// <param name="parentQuoteId">The root parent quote Id. Guid.Empty is ignored and no actions performed</param>
        public static void VerifyNextChildQuoteNumberSet(AProgrammingPoints programmingPoints, clsApplicationObject appObject, clsQuotation childQuote, Guid parentQuoteId)
        {
            // If any required argument is null, the method returns silently rather than throwing.
            if (childQuote == null || programmingPoints == null || appObject == null)
            {
                return;
            }

            // The next number is fetched only when a remote connection or the network is
            // available. An existing number is never replaced, and an empty parent ID is ignored.
            if (appObject.RemoteDataAccessSQL != null || appObject.NetworkIsAvailable)
            {
                if (string.IsNullOrEmpty(childQuote.UserQuoteNumber))
                {
                    // If this method is called before the root parent is set on the child
                    if (parentQuoteId != Guid.Empty)
                    {
                        childQuote.UserQuoteNumber = programmingPoints.GetNextChildQuoteNumber(appObject, parentQuoteId);
                    }
                }
            }
        }

        /// <summary>
        /// Checks to see if a quote is a warranty order
        /// </summary>
        /// <param name="quote">The quote to check</param>
        /// <returns>Whether or not the quote is part of a warranty order</returns>
        public static bool QuoteIsWarrantyOrder(clsQuotation quote)
        {
            // A warranty order needs warranty data and a first order date after MinValue, meaning
            // it has actually been ordered.
            return quote != null && quote.WarrantyInfo != null && quote.WarrantyInfo.ContainsData && quote.FirstOrderDate > DateTime.MinValue;
        }

        /// <summary>
        /// Check whether or not all PO lines that belong to the quote are set as invoiced.
        /// </summary>
        /// <param name="quote">The quote to check</param>
        /// <returns>True if each line item in the all line item masters of the quote's PO Line Item Collection are invoiced, else false if no line masters or no line items found exist or the line item is not invoiced</returns>
        public static bool AllPOLinesAreInvoiced(clsQuotation quote)
        {
            // A quote with no masters counts as not invoiced, so it is never locked for being
            // invoiced.
            if (quote == null || quote.LineItemMasters == null || quote.LineItemMasters.Count <= 0)
            {
                return false;
            }
            
            foreach (clsLineItemMaster lineItemMaster in quote.LineItemMasters)
            {
                foreach (clsLineItem lineItem in lineItemMaster.LineItems)
                {
                    // A single line without a PO line, or one not invoiced, makes the whole result
                    // false.
                    if (lineItem.POLineItem == null || !lineItem.POLineItem.Invoiced)
                    {
                        return false;
                    }
                }
            }

            return true;
        }
    }
}
