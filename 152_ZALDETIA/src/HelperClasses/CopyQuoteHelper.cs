using System;
using System.Collections.Generic;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Preferences;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.HelperClasses.Resources;
using WeltaRia.ProgrammingPoints;
using WeltaRia.WebCommon;

namespace ZALDETIA.HelperClasses
{
    /// <summary>
    /// Entry points for copying a quote: a permission check, a pre-clone validation, the clone
    /// itself, post-form processing and contract template relinking.
    /// </summary>
    public static class CopyQuoteHelper
    {
        /// <summary>
        /// Both security checks are negative flags, so the workflow is shown only when the user
        /// holds neither restriction.
        /// </summary>
        public static bool ShowCopyQuoteWorkflow(clsApplicationObject appObject)
        {
            return !appObject.User.ValidateSecurity("CannotEditQuotes") &&  //do not show the copy quote form if the user doesn't have quote edit permission
                   !appObject.User.ValidateSecurity("CannotCopyQuote");    //do not show the copy quote form if the user doesn't have copy quote form permission
        }

        /// <summary>
        /// Returns null when the quote may be copied, otherwise the first blocking message found.
        /// Line permission checks run before the credit memo, child quote, return and size checks,
        /// so a permission message wins over those.
        /// </summary>
        public static string QuoteCanBeCopiedReactive(clsQuotation quote, clsApplicationObject appObject, bool useLatestPk)
        {
            foreach (clsLineItemMaster lim in quote.LineItemMasters)
            {
                // A contract adjustment line blocks the copy only when the quote is itself a child
                // quote other than a repricing. On a standalone or repricing quote such lines pass
                // this check.
                if (lim.ContractAdjustment && quote.ChildType != ChildQuoteTypes.None &&
                    quote.ChildType != ChildQuoteTypes.Repricing) //do not copy a contract adjustment, as that may produce undesirable results
                    return Strings.YouCanNotCopyAContractAdjustment;

                // A single line master the user may not use blocks the whole copy. Its display
                // number is reported so the user can find it.
                if (!CopyLineHelper.IHavePermissionToUsePK(lim, useLatestPk, appObject))
                    return string.Format(Strings.CopyQuoteLinePermissionMessage, lim.NumberForDisplay.ToString());

                foreach (clsLineItem li in lim.LineItems)
                {
                    if (li.ConfiguratorType == ConfiguratorTypes.Custom &&  //if this line is a custom line and they don't have permission to use custom lines, return a message
                        !appObject.User.ValidateSecurity("CustomLineItem"))
                        return string.Format(Strings.CopyQuoteLinePermissionMessage, lim.NumberForDisplay.ToString());
                } //looking through the lines in the current line item master
            } //looking through the line items in the quote

            if (quote.ChildType == ChildQuoteTypes.Credit) //cannot copy this because it wouldn't be able to be associated to the original order
            {
                return Strings.CannotCopyCreditMemoMessage;
            }

            // Any one return or contract adjustment child blocks the copy. Service order children
            // block it only when returns on service orders are enabled.
            foreach (QuoteRelationShip qr in quote.ChildQuotes) //can not copy a quote if it is related to an order on which we are processing a return
            {
                if (qr.ChildType == ChildQuoteTypes.Return || qr.ChildType == ChildQuoteTypes.ContractAdjustment)
                {
                    return Strings.CannotCopyAQuoteWhichIsAssociatedToAReturnOrContractAdjustmentChildQuote;
                }
                if (appObject.AppConfig.AllowReturnsOnServiceOrders && qr.ChildType == ChildQuoteTypes.ServiceOrder)
                {
                    return Strings.CannotCopyAQuoteWhichIsAssociatedToAServiceOrderChildQuote;
                }
            }

            if (quote.ChildType == ChildQuoteTypes.Return || quote.ContainsReturns) //can't copy a return job
                return Strings.CannotCopyAReturnQuote;

            if (quote.ChildType == ChildQuoteTypes.ContractAdjustment) //can't copy a contract adjustment
                return Strings.CannotCopyAContractAdjustment;

            // A configured maximum of -1 disables the limit. With a maximum of 20, a quote with 21
            // line masters is refused unless the user holds the override permission; exactly 20
            // passes.
            if (appObject.AppConfig.MaximumLineItemMastersPerQuote != -1 && //if the max lines per quote is not -1
                !appObject.User.ValidateSecurity("OverrideLineItemMasterMaximum") && //and user doesn't have permission to override the lines per quote
                quote.LineItemMasterCount() > appObject.AppConfig.MaximumLineItemMastersPerQuote) //and this quote is more than the max allowed lines per quote
            {
                //then inform them that this quote can't be copied because it too many lines
                return string.Format(Strings.CannotCopyMaxLinesMessage, appObject.AppConfig.MaximumLineItemMastersPerQuote);
            }

            return null;
        }

        /// <summary>
        /// Clone the original quote, <see cref="clsQuotation.SmartClone"/>, apply the new LIM quantities and clear the extra fields unless they are kept on copy.
        /// </summary>
        /// <remarks>Support for LIMsToCopy where null will copy all lines and empty (0 count) will copy none.</remarks>
        public static clsQuotation CreateCloneBeforeNewQuoteForm(clsQuotation originalQuote, clsApplicationObject appObject, QuoteCopyOptions options)
        {
            // Null options leave both the selection and the quantities null, which the clone
            // treats as copy all lines with their existing quantities.
            List<Guid> limsToCopy = options?.LIMsToCopy;

            var newLimQuantities = options?.NewLIMQuantities;

            //if the quote attachments haven't been loaded for this quote yet,
            //go load them.  but don't clone them yet, because they may change if we
            //end up copying for a different client.
            if (originalQuote.QuoteAttachments?.Count > 0)
            {
                // Attachment data is loaded on the original before cloning so that the clone does
                // not carry unloaded attachments.
                foreach (QuoteAttachmentBase qa in originalQuote.QuoteAttachments)
                {
                    if (!qa.DataLoaded)
                        qa.AttachmentData = appObject.DataAccess.FillQuoteAttachmentData(qa.AttachmentID, qa.QuoteID, qa.AttachmentHashCode);
                }
            }

            // The positional flags must keep this exact order to match the SmartClone signature.
            clsQuotation copyQuote = originalQuote.SmartClone(
                true, //we always clone lines; this has to go first or we'll blow away any CR line item quantities
                false, //we don't want the template either
                limsToCopy, //these are the LIMs we want to copy into the new quote (null = all)
                newLimQuantities, //sets the new quantities during the clone for purchase and build lines
                true, //when cloning, we want to actually clone the deleted lines so that we'll know the client had them in the past
                true, //we always want to add the (c) to PO textlines when copying.
                true, //a quote-clone should retain the preferred sync shipment date that is set on the quote, unless the client mismatches between the source and the clone (via the .CloneForVendor()).
                true //if the clone isn't for vendor, then keep the initial UOM from the source quote, otherwise it will be reset.
            );

            // Incorporate the selected quantities into the new quote.
            // Make sure this is happening after quote.SmartClone(), because the new quantities could have imported changes from QuotePreferences which would be destroyed in the SmartClone().
            if (options != null && options.NewLIMQuantities != null)
            {
                // Quantities are applied a second time after the clone. An ID that is not in the
                // copy, for example a line master that was not selected, is skipped by the null
                // check.
                foreach (KeyValuePair<Guid, float> kvpNewLimQuantities in options.NewLIMQuantities)
                {
                    clsLineItemMaster lim = copyQuote.GetLineItemMaster(kvpNewLimQuantities.Key);
                    lim?.SetPricesQuantity(kvpNewLimQuantities.Value, true, true);
                }
            }

            if (!copyQuote.KeepExtraFieldsOnCopy)
            {
                copyQuote.ClearExtraFields(); //most people don't want to see data from lines that were deleted
            }

            return copyQuote;
        }

        public static void ProcessCopyAfterNewQuoteForm(clsQuotation originalQuote, clsQuotation copyQuote, clsApplicationObject appObject, bool copyCancelledLines, AProgrammingPoints programmingPoints, QuoteResetFieldsForCopyOptions resetOptions)
        {
            // Skipping cancelled lines removes every line master that holds any deleted or
            // cancelled line, not just the offending lines.
            if (!copyCancelledLines)
            {
                RemoveUnneededLines(copyQuote);
            }

            // An empty client on the copy falls back to the original client, so the client
            // comparisons below treat it as a same-client copy.
            if (copyQuote.ClientID == Guid.Empty)
            {
                copyQuote.ClientID = originalQuote.ClientID;
            }
            copyQuote.SourceQuoteID = originalQuote.QuotationID;

            //pricing type needs to be set before shipping and install are set because they refer to PriceType
            MarkupTypes pricingType = PricingHelper.GetNewQuoteMarkupType(copyQuote.ClientID, appObject); //set the quote's PriceType to the client's Default pricing type.

            //get the default group and markup type for the selected client
            if (copyQuote.ClientID != originalQuote.ClientID) //if they're not copying for the same client then do the updates
            {
                // For a new client, the two-step company is looked up for that client. When none
                // exists the quote reverts to a traditional quote with no two-step discounts.
                Guid twoStepCompanyID = appObject.DataAccess.GetDefaultTwoStepCompanyID(appObject.User.UserID, false, copyQuote.ClientID);
                TwoStepCompanyData newCompanyData = null;
                if (twoStepCompanyID != Guid.Empty)
                {
                    newCompanyData = appObject.DataAccess.GetCompany(twoStepCompanyID);
                }

                if (newCompanyData != null)
                {
                    copyQuote.TwoStepCompanyID = newCompanyData.CompanyID;
                    switch (newCompanyData.MarkupType)
                    {
                        case TwoStepCompanyMarkupTypes.SupplyOnly:
                            copyQuote.SetMarkupType(MarkupTypes.SupplyOnly);
                            break;
                        case TwoStepCompanyMarkupTypes.Installation:
                            copyQuote.SetMarkupType(MarkupTypes.Installed);
                            break;
                        case TwoStepCompanyMarkupTypes.ClientDefault:
                        default:
                            copyQuote.SetMarkupType(pricingType);
                            break;
                    }
                    copyQuote.TwoStepCompanyMarkupPriceType = newCompanyData.MarkupPriceType;
                    copyQuote.TwoStepCompanyDiscounts = appObject.DataAccess.GetTwoStepCompanyDiscounts(newCompanyData.CompanyID);
                }
                else
                {
                    copyQuote.TwoStepCompanyID = Guid.Empty;
                    copyQuote.QuoteType = QuoteTypes.Traditional;

                    copyQuote.TwoStepCompanyMarkupPriceType = TwoStepCompanyMarkupPriceTypes.Fixed;

                    copyQuote.TwoStepCompanyDiscounts.Clear();
                    copyQuote.SetMarkupType(pricingType);
                }
            }

            // Runs after the two-step switch, so when the reset option is on it can override a
            // supply-only or installed markup chosen there.
            if (appObject.AppConfig.ResetPricingTypeOnQuoteCopy &&
                copyQuote.MarkupType != pricingType)
            {
                copyQuote.SetMarkupType(pricingType);

                //in corporate ApplicationObject_QuotePref's CorpVendor mode (LoadPricingProfile), 
                //a pricing profile may, or may not, be applied to a quote depending on the configurator type.
                //If it was, we need to reset it here if the pricing type was changed.
                if (copyQuote.PricingProfile != null)
                {
                    copyQuote.PricingProfile = null;
                    QuotePreferencesHelper.RegenerateQuotePreferencesXml(copyQuote);
                }
            }

            if (copyCancelledLines)
            {
                // Remove lines from the copy that are no longer in the LineList but instead are in the DeletedLineList.
                // This helps ensure that data is not duplicated between both LineLists.
                originalQuote.CloneDeletedLines(copyQuote, false);
            }

            // copy customer price items from original quote to the copy.
            if (appObject.AppConfig.ShowPromotionalCustomerPricing && originalQuote != null)
            {
                //If the client is the same, we don't need to load the data again.
                if (copyQuote.ClientID != originalQuote.ClientID)
                {
                    // Retrieve list of items for the new quote's client.
                    copyQuote.CustomerPriceItems = appObject.DataAccess.GetQuoteCustomerPriceItems(copyQuote.ClientID,
                                                                                                   copyQuote.QuotationID);
                }
            }

            PersonalInfoTag tag;
            tag.gUserID = appObject.User.UserID;
            tag.gMachineID = appObject.User.MachineID;
            copyQuote.PIT = tag;

            // Reset the fields on the copy.
            if (copyQuote.ClientID != originalQuote.ClientID || appObject.VendorMode)
            {
                copyQuote.QuoteHeader.QuoteHeaderXML = null;
                copyQuote.PONumber = "";
                copyQuote.DateRequested = DateTime.Today;

                // An installation count of zero for the client drops the install line master,
                // since that client has no installation.
                if (appObject.AppConfig.InstallationLinesEnabled && appObject.DataAccess.GetClientInstallation(copyQuote.ClientID) == 0)
                {
                    // No install, so remove the install line if it exists.
                    copyQuote.RemoveInstallLIM();
                }
            }

            // The fifth argument true asks for item ids to be reset, unlike the alternate path,
            // which passes false.
            copyQuote.ResetFieldsForCopy(
                copyQuote.ClientID != originalQuote.ClientID, //reset the PO Number if they're copying for a different client
                appObject.AppConfig.ResetShipDateOnCopyOrAlternate, //reset the ship date if that's what they want
                appObject.AppConfig.QuoteFieldsToResetOnCopy, //supply the list of quote fields that need to be reset
                appObject.AppConfig.ResetDateRequestedOnCopyOrAlternate, //reset the date requested if that's set
                true,
                appObject.AppConfig.ClearQuoteDiscountsOnCopyOrAlternate
            );

            copyQuote.ResetLIMFieldsForCopy(resetOptions);

            // Keep the shipping branch and disclaimer only when copying for the same client.
            if (copyQuote.ClientID == originalQuote.ClientID)
            {
                copyQuote.ShippingBranchID = originalQuote.ShippingBranchID;
                copyQuote.ClientDisclaimerID = originalQuote.ClientDisclaimerID;
            }
            
            // Deposits.
            if (appObject.AppConfig.CopyDepositsOnQuoteCopy)
                copyQuote.QuotePayments = originalQuote.QuotePayments.Clone();
            else
                copyQuote.QuotePayments = new QuotePaymentList();

            //Increment price book after all of the work has been completed copying the quote.
            PricingHelper.UpdatePriceBookForQuote(copyQuote, appObject, programmingPoints, originalQuote.PriceBook, copyQuote.ClientID);
        }

        //only copy quantity line items that aren't deleted or canceled, and only copy LIMs that are not deleted
        private static void RemoveUnneededLines(clsQuotation quote)
        {
            // Matching masters are collected first and deleted in a second pass, because deleting
            // while enumerating LineItemMasters would change the collection mid-loop.
            List<clsLineItemMaster> limsToDelete = new List<clsLineItemMaster>();
            
            foreach (clsLineItemMaster lim in quote.LineItemMasters)
            {
                if (HasDeletedOrCanceledLine(quote, lim))
                {
                    limsToDelete.Add(lim);
                }
            }

            foreach (clsLineItemMaster lim in limsToDelete)
            {
                quote.DeleteLineItemMaster(lim);
            }
        }

        /// <summary>
        /// True when the master or any one of its lines is deleted, cancelled or has nothing to
        /// order; the loop stops at the first such line.
        /// </summary>
        public static bool HasDeletedOrCanceledLine(clsQuotation quote, clsLineItemMaster lineItemMaster)
        {
            bool hasDeletedOrCanceledLine = lineItemMaster.Deleted;
            foreach (clsLineItem li in lineItemMaster.LineItems)
            {
                // A line with zero quantity and zero order quantity counts as not copyable. On a
                // quote that started as a PO, a purchasable line with a zero order quantity also
                // counts.
                if (li.Deleted || li.Canceled == CanceledStatus.True || (li.Quantity == 0 && li.POLineItem.OrderQty == 0) || //canceled and deleted lines are not copied
                     (quote.StartedAsPO && !PurchaseQuantityAlwaysZero(li) && li.POLineItem != null && li.POLineItem.OrderQty == 0)) //lines that start as a PO but have no purchase quantity are not copied
                {
                    hasDeletedOrCanceledLine = true;
                    break; //don't copy any lines from a LIM that contains at least 1 deleted or canceled line.
                }
            }
            return hasDeletedOrCanceledLine;
        }

        /// <summary>
        /// Returns whether the line's Purchase Quantity is always zero
        /// </summary>
        public static bool PurchaseQuantityAlwaysZero(clsLineItem lineItem)
        {
            ConfiguratorTypes configType = lineItem.ConfiguratorType;
            // Notes, groups, templates and lines numbered -1 never carry a purchase quantity, so a
            // zero order quantity on them is not treated as missing.
            return configType == ConfiguratorTypes.Note
                || configType == ConfiguratorTypes.Group
                || configType == ConfiguratorTypes.Template
                || lineItem.Number == -1
                ;
        }

        /// <summary>
        /// The line masters are renumbered before the field reset and repricing, so both work on
        /// the final numbering. The return value is whatever the AfterQuoteCopy programming point
        /// returns.
        /// </summary>
        public static bool ProcessCopyAfterUpdateLines(clsQuotation originalQuote, clsQuotation copyQuote, clsApplicationObject appObject, AProgrammingPoints programmingPoints, WeltaRia.ExtraPricing.AExtraPricing extraPricing, float customerDiscount, bool keptOverriddenPrices, bool keepOverriddenCustomerPrices, QuoteResetFieldsForCopyOptions resetOptions)
        {
            copyQuote.ResetLineItemMasterNumber();
            copyQuote.ResetLIMFieldsForCopy(resetOptions);

            PricingHelper.UpdateQuotePricing(copyQuote, customerDiscount, appObject, programmingPoints);

            CopyExtraPricingData(copyQuote, appObject, programmingPoints, extraPricing, customerDiscount);

            return programmingPoints.AfterQuoteCopy(new AfterQuoteCopyOrAlternateInfo(appObject, originalQuote, copyQuote, keptOverriddenPrices, keepOverriddenCustomerPrices));
        }

        public static void CopyExtraPricingData(clsQuotation copyQuote, clsApplicationObject appObject, AProgrammingPoints programmingPoints, WeltaRia.ExtraPricing.AExtraPricing extraPricing, float customerDiscount)
        {
            if (extraPricing != null)
            {
                extraPricing.QuoteCopy(copyQuote);
            }

            // Setup charges are computed here only for display; they are recalculated when the
            // quote is saved.
            QuoteBasedPricing.CalculateSetupCharges(copyQuote, customerDiscount, appObject, programmingPoints); //changes here aren't going to be saved until after they're done at which point they'll recalculate...
            programmingPoints.CalculateQuoteClientMarkupSetupCharge(copyQuote, appObject, null);
            programmingPoints.CalculatePKCustomSetupCharge(copyQuote, appObject);
        }

        /// <summary>
        /// Relinks the contract adjustment lines on the copied option so they point at the copied
        /// template instead of the source template. The chain goes from the copy option line,
        /// through the source option line and the source template line, to the copy template line.
        /// </summary>
        public static ContractAdjustmentInfo CopyContractTemplate(clsQuotation sourceQuoteTemplate, clsQuotation copyQuoteTemplate, clsQuotation sourceQuoteOption, clsQuotation copyQuoteOption, clsApplicationObject appObject, AProgrammingPoints programmingPoints)
        {
            copyQuoteOption.QuotationName = sourceQuoteOption.QuotationName;
            copyQuoteOption.ProjectName = copyQuoteTemplate.ProjectName;
            copyQuoteOption.ClientID = copyQuoteTemplate.ClientID;

            foreach (clsLineItemMaster lim in copyQuoteOption.LineItemMasters)
            {
                if (lim.ContractAdjustment)
                {
                    clsLineItemMaster sourceQoLIM = null;
                    clsLineItemMaster sourceQtLIM = null;
                    clsLineItemMaster copyQtLIM = null;

                    //need to find the right source and copy qt lims so we link the relationships appropriately
                    foreach (clsLineItemMaster sourceLIM in sourceQuoteOption.LineItemMasters)
                    {
                        // Source option and copy option masters are matched through their shared
                        // source master ID.
                        if (sourceLIM.SourceLineItemMaster.Equals(lim.SourceLineItemMaster))
                        {
                            sourceQoLIM = sourceLIM;
                            break; //we found it, don't need to continue
                        }
                    }

                    if (sourceQoLIM != null) //found it
                    {
                        sourceQtLIM = sourceQuoteTemplate.GetLineItemMaster(sourceQoLIM.SourceLineItemMaster);
                    }

                    if (sourceQtLIM != null)
                    {
                        foreach (clsLineItemMaster copyLIM in copyQuoteTemplate.LineItemMasters)
                        {
                            // The copied template master is found through its
                            // OriginalLineItemMasterID, which points back to the source template
                            // master.
                            if (copyLIM.OriginalLineItemMasterID.Equals(sourceQtLIM.LineItemMasterID))
                            {
                                copyQtLIM = copyLIM;
                                break; //found it, so stop processing
                            }
                        }
                    }

                    // If any link in the chain is missing, the master keeps its old source
                    // references unchanged.
                    if (copyQtLIM != null) //if we found it, then process lines
                    {
                        lim.SourceLineItemMaster = copyQtLIM.LineItemMasterID; //set the source LIM to be the line item master on the copy template

                        //now update all line items
                        foreach (clsLineItem li in lim.LineItems)
                        {
                            clsLineItem qSourceLineItem = null;
                            clsLineItem qCopyTemplateLI = null;
                            clsLineItem qCopyLineItem = null;

                            //first need to find the line item in the source qt option that had matching source line id
                            foreach (clsLineItem copyLI in sourceQoLIM.LineItems)
                            {
                                //if the source qo's line item source ID is the same as the copy qo's line source ID
                                if (copyLI.SourceLineItem.Equals(li.SourceLineItem))
                                {
                                    qCopyLineItem = copyLI;
                                    break;
                                }
                            }

                            //if we found it, then grab the corresponding line item from the source contract template
                            if (qCopyLineItem != null)
                            {
                                qSourceLineItem = sourceQtLIM.GetLineItem(qCopyLineItem.SourceLineItem);
                            }

                            //then if we found it, find its copy in the copy template so we can reassign the source dynamically
                            if (qSourceLineItem != null)
                            {
                                foreach (clsLineItem copyLI in copyQtLIM)
                                {
                                    //if its original line id is the same as our source line item
                                    if (copyLI.OriginalLineItemID.Equals(qSourceLineItem.LineItemID))
                                    {
                                        qCopyTemplateLI = copyLI;
                                        break;
                                    }
                                }
                            }
    
                            //if we found it, then reassign the source line on the copy qo to reference the new lim
                            if (qCopyTemplateLI != null)
                                li.SourceLineItem = qCopyTemplateLI.LineItemID;
                        }
                    }
                }
            }
            // The status is set to QuoteTemplate whether or not any lines were relinked.
            copyQuoteOption.Status = QuoteStatus.QuoteTemplate; //reset quote status to template, that's the intent

            return new ContractAdjustmentInfo(appObject) {QuoteToAdjust = copyQuoteTemplate, ChildQuote = copyQuoteOption, LISelectSetup = {SaveWithNoRows = true, ReadOnlyIfOrdered = false}}; //set up quote information needed for contract adjustment form
        }
    }
}
