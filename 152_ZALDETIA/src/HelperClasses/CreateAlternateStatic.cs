using System;
using System.Collections.Generic;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.HelperClasses.Resources;
using WeltaRia.ProgrammingPoints;
using System.Linq;

namespace ZALDETIA.HelperClasses
{
    /// <summary>
    /// Builds an alternate quote from an existing one and validates whether an alternate may be
    /// created.
    /// </summary>
    public static class CreateAlternateStatic
    {
        /// <summary>
        /// Clone the original quote, <see cref="clsQuotation.SmartClone"/>, keep only the lines selected in the settings and reset a couple of properties on the clone.
        /// </summary>
        public static clsQuotation CloneQuoteForAlternate(clsApplicationObject appObject, clsQuotation originalQuote, CreateAlternateOptionsBase settings, bool removeSpecialOrderApproval, bool resetSpecialOrderBOM, AProgrammingPoints programmingPoints)
        {
            // When update-line integration is enabled, a comparison-based clone is used instead of
            // the normal smart clone.
            bool doSmartClone = !appObject.AppConfig.IntegrateUpdateLineItemsIntoAlternateOptionChanges;

            //if the quote attachments haven't been loaded for this quote yet,
            //go load them.  but don't clone them yet, because they may change if we
            //end up copying for a different client.
            if (originalQuote.QuoteAttachments?.Count > 0)
            {
                foreach (QuoteAttachmentBase qa in originalQuote.QuoteAttachments)
                {
                    if (!qa.DataLoaded)
                        qa.AttachmentData = appObject.DataAccess.FillQuoteAttachmentData(qa.AttachmentID, qa.QuoteID, qa.AttachmentHashCode);
                }
            }

            clsQuotation alternateQuote = originalQuote.SmartClone(
                true, //we always clone lines; this has to go first or we'll blow away any CR line item quantities
                false, //we don't want the template either
                null, //will go back and delete the lines in the selected list (legacy options)
                null, //don't set any starting quantities
                true, //clone the deleted lines
                doSmartClone, //whether we should do a normal quote clone or go through a comparison process for the accounting lines (line items and accounting lines should be treated similarly by default those with Copy == false, shouldn't be copied - legacy, lines flagged False should move to deleted lines and restored anyways).
                true, //a quote-clone should retain the preferred sync shipment date that is set on the quote, 
                      //unless the client mismatches between the source and the clone (via the .CloneForVendor()).
                true //if the clone isn't for vendor, then keep the initial UOM from the source quote, otherwise it will be reset.
                );

            // Deleted lines are cloned in with true here, unlike the copy path which passes false.
            // DeleteLinesNotCopied can later restore them from the delete list.
            originalQuote.CloneDeletedLines(alternateQuote, true);

            // The item ID counter is carried over so that new lines on the alternate do not reuse
            // IDs already in the original.
            alternateQuote.NextItemID = originalQuote.NextItemID;

            // Update Personal Info Tag information.
            PersonalInfoTag tag;
            tag.gUserID = appObject.User.UserID;
            tag.gMachineID = appObject.User.MachineID;
            alternateQuote.PIT = tag;

            //reset the PO Number, quote date, ship date and set the ClientDisclaimerID if copying for the same client.
            alternateQuote.ResetFieldsForCopy(
                (alternateQuote.ClientID != originalQuote.ClientID), //reset the PO Number if they're copying for a different client
                appObject.AppConfig.ResetShipDateOnCopyOrAlternate, //reset the ship date if that's what they want
                appObject.AppConfig.QuoteFieldsToResetOnCopy, //supply the list of quote fields that need to be reset
                appObject.AppConfig.ResetDateRequestedOnCopyOrAlternate, //reset the date requested if that's set
                false, //don't reset item ids for an alternate
                appObject.AppConfig.ClearQuoteDiscountsOnCopyOrAlternate
                );
                                
            // Resetting ClientDisclaimerID to null effectively is going to cause the quote disclaimer to be saved with the new quote we are creating. 
            // We don't what to do that, instead we want the default disclaimer which will pick up on the fact something has changed.
            if (alternateQuote.ClientID == originalQuote.ClientID)
                alternateQuote.ClientDisclaimerID = originalQuote.ClientDisclaimerID;

            // Deposits.
            if (appObject.AppConfig.CopyDepositsOnCreateAlternate)
                alternateQuote.QuotePayments = originalQuote.QuotePayments.Clone();

            // resetting all of the fields for bill to/ship to addresses, as well as the CostSelectedAt property so it can be retained if applicable.
            bool resetVendorIndependentCostSelectedAt = appObject.AppConfig.AllowVendorIndependentPricingChanges == AllowVendorIndependentPricingChanges.Never;
            alternateQuote.ResetLIMFieldsForCopy(removeSpecialOrderApproval, appObject.AppConfig.PKSetsSpecialOrderPrice, resetVendorIndependentCostSelectedAt, resetSpecialOrderBOM);

            // Keep the shipping branch of the original quote.
            alternateQuote.ShippingBranchID = originalQuote.ShippingBranchID;

            alternateQuote.IsAlternateQuote = true;

            // we need to remove the line items that are not needed. This will happen after the alternate is cloned, and
            // before proccessing the copy.
            string name = settings.QuotationName ?? GetDefaultQuotationName(appObject, originalQuote);
            // Names longer than the limit are cut rather than rejected. A configured limit of 0,
            // or one at or above 50, falls back to 50.
            int nameMaxLength = GetQuotationNameMaxLength(appObject);
            if (name.Length > nameMaxLength)
                name = name.Substring(0, nameMaxLength);
            alternateQuote.QuotationName = name;

            // Runs after the clone and field resets but before the relationship, numbering and
            // price book steps, so those only see the kept lines.
            DeleteLinesNotCopied(appObject, originalQuote, alternateQuote, settings);

            // Create the alternate relationship.
            if (appObject.AppConfig.ShowAlternateQuotesAsChildren)
            {
                string comment = settings.Comment ?? string.Empty;
                // Comments are cut to 250 characters.
                if (comment.Length > CreateAlternateOptionsBase.MAX_COMMENT_LENGTH)
                    comment = comment.Substring(0, CreateAlternateOptionsBase.MAX_COMMENT_LENGTH);
                QuoteHelper.CreateQuoteRelationship(originalQuote, alternateQuote, comment);
            }

            if (appObject.AppConfig.UseAlternativeItemID)
            {
                // Using the line plus item ordering format, the line item masters are numbered
                // sequentially starting at 1.
                int currentLimCounter = 1;
                // Line masters are renumbered 1, 2, 3 in list order, so numbering has no gaps
                // after deleted masters.
                foreach (clsLineItemMaster lim in alternateQuote.LineItemMasters)
                {
                    lim.ItemID = currentLimCounter;
                    currentLimCounter++; // Go to the next line.
                }
            }

            alternateQuote.LoadDate = originalQuote.LoadDate;
            alternateQuote.CompletionDate = originalQuote.CompletionDate;
            // it's important that this happen last, once we've done everything to the new quote that we need to!!!
            PricingHelper.UpdatePriceBookForQuote(alternateQuote, appObject, programmingPoints, originalQuote.PriceBook, alternateQuote.ClientID);

            return alternateQuote;
        }

        public static string AlternateCanBeCreatedReactive(clsQuotation sourceQuote, clsApplicationObject appObject, bool useLatestPK)
        {
            // Here any contract adjustment line blocks the alternate, unlike the copy check, which
            // allows them on standalone or repricing quotes.
            if (sourceQuote.ChildType == ChildQuoteTypes.Return || sourceQuote.ContainsReturns) // can't copy return
                return Strings.CannotCopyAReturnQuote;

            bool hasCustomLineItemPermission = appObject.User.ValidateSecurity("CustomLineItem");

            foreach (clsLineItemMaster lim in sourceQuote.LineItemMasters)
            {
                if (lim.ContractAdjustment) //do not copy a contract adjustment, as that may produce undesirable results
                    return Strings.YouCanNotCreateAnAlternateOfAContractAdjustmentOrContractAdjustedQuote;

                if (!CopyLineHelper.IHavePermissionToUsePK(lim, useLatestPK, appObject))
                    return string.Format(Strings.CopyQuoteLinePermissionMessage, lim.NumberForDisplay.ToString());

                foreach (clsLineItem li in lim.LineItems)
                {
                    if (li.ConfiguratorType == ConfiguratorTypes.Custom && //if this line is a custom line and they don't have permission to use custom lines, return a message
                        !hasCustomLineItemPermission)
                        return string.Format(Strings.CopyQuoteLinePermissionMessage, lim.NumberForDisplay.ToString());
                } //looking through the lines in the current line item master
            }

            // Uses > -1 where the copy check uses != -1. Both disable the limit at -1, but here
            // any negative value also disables it.
            if (appObject.AppConfig.MaximumLineItemMastersPerQuote > -1 && //if the max lines per quoteis not -1
                !appObject.User.ValidateSecurity("OverrideLineItemMasterMaximum") && //and user doesn't have permission to override the lines per quote
                sourceQuote.LineItemMasterCount() > appObject.AppConfig.MaximumLineItemMastersPerQuote) //and this quote is more than the max allowed lines per quote
            {
                return Strings.ThisQuoteHas + sourceQuote.LineItemMasterCount() + Strings.LineItemMastersAndAnAlternateCannotBeCreatedDeleteSomeLineItemMastersFromTheQuoteAndTryAgain;
            }

            return null;
        }
        
        /// <summary>
        /// Resolves which lines to Delete depending on the status of the passed in options.
        /// </summary>
        /// <param name="settings">Settings that dictate which lines are in the alternate.</param>
        private static void DeleteLinesNotCopied(clsApplicationObject appObject, clsQuotation originalQuote, clsQuotation alternateQuote, CreateAlternateOptionsBase settings)
        {
            // No longer should there be null limsToCopy. Default them.
            if (settings.LineItemMastersToCopy == null)
                settings.LineItemMastersToCopy = GetLinesToCopyByDefault(appObject, originalQuote);

            // Remove the need to look up the contains.
            var limsToCopyHashSet = new HashSet<Guid>(settings.LineItemMastersToCopy);

            
            // Before doing things like the PO copy, restore the restorableLims.
            var restorableLims = alternateQuote.LineItemMasterListToDelete.ToArray();
            foreach (clsLineItemMaster lim in restorableLims)
            {
                // Masters are matched by OriginalLineItemMasterID, because the selection holds IDs
                // from the original quote.
                if (limsToCopyHashSet.Contains(lim.OriginalLineItemMasterID))
                {
                    alternateQuote.AddLineItemMaster(lim);
                    alternateQuote.LineItemMasterListToDelete.Remove(lim);
                }
            }

            // Delete LIM that don't exist in the limsToCopy hash.
            var deletableLims = alternateQuote.LineItemMasters.ToArray();
            foreach (clsLineItemMaster lim in deletableLims)
            {
                if (!limsToCopyHashSet.Contains(lim.OriginalLineItemMasterID))
                    alternateQuote.DeleteLineItemMaster(lim);
            }

                // Ensure the others are not deleted.
            foreach (clsLineItemMaster lim in alternateQuote.LineItemMasters)
            {
                foreach (clsLineItem li in lim)
                {
                    li.Deleted = false; // make sure they aren't in the deleted lines list
                }
                lim.Deleted = false;
            }

            // Update internal (a) numbering at the Lim level with any Lims removed.
            // We only need to update the numbering at the LIM level because the numbering for the lines, which doesn't exist on entry, is
            // handled later in the SmartClone functions. We only need the LIM numbering update so that the line numbering will be up to date.
            alternateQuote.ResetLineItemMasterNumber();
        }

        /// <summary>
        /// Returns a Guid[] of the LineItemMasterIDs of the quote's lines that have no deleted or canceled line.
        /// </summary>
        private static Guid[] GetLinesToCopyByDefault(clsApplicationObject appObject, clsQuotation quote)
        {
            // These IDs come from the original quote, which is what the OriginalLineItemMasterID
            // matching expects.
            var limsToCopy = new List<Guid>();

            foreach (clsLineItemMaster lim in quote.LineItemMasters)
            {
                if (CopyQuoteHelper.HasDeletedOrCanceledLine(quote, lim))
                {
                    continue; // Skip.
                }

                limsToCopy.Add(lim.LineItemMasterID);
            }

            return limsToCopy.ToArray();
        }

        public static int GetQuotationNameMaxLength(clsApplicationObject appObject)
        {
            if (appObject.AppConfig.QuoteNameMaxLength > 0 && appObject.AppConfig.QuoteNameMaxLength < CreateAlternateOptionsBase.MAX_QUOTATIONNAME_LENGTH)
                return appObject.AppConfig.QuoteNameMaxLength;

            return CreateAlternateOptionsBase.MAX_QUOTATIONNAME_LENGTH;
        }

        public static string GetDefaultQuotationName(clsApplicationObject appObject, clsQuotation originalQuote)
        {
            return appObject.AppConfig.AlternateQuoteNamePrePend + originalQuote.QuotationName;
        }

        public static bool AllowDeletedOrCanceledLinesOnAlternates(clsApplicationObject appObject)
        {
            // Deleted or cancelled lines are offered only when the copy-lines checkbox is shown
            // and they are not set to be removed for alternates.
            return appObject.AppConfig.DisplayCopyLinesCheckBox && !appObject.AppConfig.RemoveCanceledAndDeletedLinesForCreateAlternate;
        }
    }
}
