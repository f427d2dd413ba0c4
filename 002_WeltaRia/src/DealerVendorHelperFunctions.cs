using System;
using System.Collections.Generic;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using System.Linq;

namespace WeltaRia
{
	/// <summary>
	/// Provides helper functions for the Dealer/Vendor project.
	/// </summary>
	public class DealerVendorHelperFunctions
	{
        /// <summary>
        /// Defines a delegate for the ServiceLineChangeQuantity event.
        /// </summary>
        /// <param name="serviceLine">The service line object.</param>
        /// <param name="lim">The LIM that is being edited.</param>
        /// <param name="newQuantity">The new quantity to apply to the serviceLine.</param>
        public delegate void ServiceLineChangeQuantityHandler(clsLineItem serviceLine, clsLineItemMaster lim, float newQuantity);
        /// <summary>
        /// Event - This event takes care of Changing the quantity of service ling product as per its associated configured product quantity
        /// </summary>
        public static event ServiceLineChangeQuantityHandler ServiceLineChangeQuantity;
        private int m_iVendorID;
        /// <summary>
        /// Initializes a new instance of the DealerVendorHelperFunctions class.
        /// </summary>
        /// <param name="VendorID">The VendorID associated with the quote, or 0 if the database.</param>
		public DealerVendorHelperFunctions(int VendorID)
		{
			m_iVendorID = VendorID;
		}

        /// <summary>
        /// Merges the Vendor LIMs into the Dealer LIM lists.
        /// </summary>
        /// <param name="DealerQuote">The Dealer's quote.</param>
        /// <param name="VendorQuote">The Vendor's quote.</param>
        /// <param name="dv">The DealerVendorQuote.</param>
        /// <param name="UserContext">The user context</param>
        public void MergeQuoteExistingVendorQuote(clsQuotation DealerQuote, clsQuotation VendorQuote, DealerVendorQuote dv, UserContexts UserContext)
        {
            // A retention percentage of 0 means no retentions are added to new lines.
            this.MergeQuoteExistingVendorQuote(DealerQuote, VendorQuote, dv, UserContext, 0);
        }

        /// <summary>
        /// Merges the Vendor LIMs into the Dealer LIM lists.
        /// </summary>
        /// <param name="DealerQuote">The Dealer's quote.</param>
        /// <param name="VendorQuote">The Vendor's quote.</param>
        /// <param name="dv">The DealerVendorQuote.</param>
        /// <param name="UserContext">The user context</param>
        /// <param name="fRetentionPct">The retention percentage to use for all new retentions that are added</param>
        public void MergeQuoteExistingVendorQuote(clsQuotation DealerQuote, clsQuotation VendorQuote, DealerVendorQuote dv, UserContexts UserContext, float fRetentionPct)
        {
            // NewUpdate with Guid.Empty updates pricing on every matched LIM; no LIM is singled
            // out to keep its own pricing.
            this.MergeQuoteExistingVendorQuote(DealerQuote, VendorQuote, dv, UserContext, fRetentionPct, IndependentPricingOptions.NewUpdate, Guid.Empty);
        }

        /// <summary>
        /// Merges the Vendor LIMs into the Dealer LIM lists.
        /// </summary>
        /// <param name="DealerQuote">The Dealer's quote.</param>
        /// <param name="VendorQuote">The Vendor's quote.</param>
        /// <param name="dv">The DealerVendorQuote.</param>
        /// <param name="UserContext">The user context</param>
        /// <param name="fRetentionPct">The retention percentage to use for all new retentions that are added</param>
        /// <param name="resetVendorIndependentPricing">If these are New*, all quotes will be updated with the respective pricing option. If set to Ignore, the
        /// resultant pricing for vendor independent lines will be the hubs pricing for backwards compatibility.</param>
        /// <param name="keepCustomPricingOnlyForThisLIM">If Retain Vendor Pricing new option is set, this is the ONLY lim to keep pricing for.</param>
        public void MergeQuoteExistingVendorQuote(clsQuotation DealerQuote, clsQuotation VendorQuote, DealerVendorQuote dv, UserContexts UserContext, float fRetentionPct,
            IndependentPricingOptions resetVendorIndependentPricing, Guid keepCustomPricingOnlyForThisLIM)
        {
            bool bListChanged = false;

            // A vendor can now remove a line item in the vendor quote.  To register this
            // in the dealer vendor quote, make a pass here to remove any line items in
            // the dealer quote that don't exist in the vendor quote.  This won't help
            // (clear out) the manufacturing messages table though.  The user has to clear
            // those manually.
            List<clsLineItemMaster> dealerLineItemMastersForVendor = DealerQuote.GetVendorLinesForQuote(dv);
            // A dealer line for this vendor that no longer exists in the vendor quote is deleted.
            // Its manufacturing messages stay and must be cleared by hand.
            foreach (clsLineItemMaster dealerLine in dealerLineItemMastersForVendor)
            {
                if (VendorQuote.FindLineItemMasterIndex(dealerLine.LineItemMasterID) < 0)
                {
                    DealerQuote.DeleteLineItemMaster(dealerLine);
                }
            }

            //The vendor LIMs need to replace the existing LIMs in the dealer quote list. New LIMs that do
            //not exist in the dealer quote need to be added; deleted LIMs also need to be removed.
            List<clsLineItemMaster> DealerLIMs = new List<clsLineItemMaster>(DealerQuote.LineItemMasters.Count);
            //Create List of all Dealer LIMs not pertaining to this Vendor, to use later to get vendor in right order in Manufacturing.
            foreach (clsLineItemMaster LIM in DealerQuote.LineItemMasters)
            {
                // Nulls hold the positions of this vendor's existing lines so that merged vendor
                // LIMs go back into the same slots. Example: dealer order A, V1, B, V2 gives [A,
                // null, B, null].
                if (!dealerLineItemMastersForVendor.Contains(LIM))
                {
                    DealerLIMs.Add(LIM);
                }
                else
                {
                    DealerLIMs.Add(null);
                }
            }
            // The search start begins past the end of the list. Each placement moves it down to
            // the slot just filled, so the next, earlier vendor LIM lands above it.
            int indexOfFirstVendorLineInQuote = DealerLIMs.Count;
            // Vendor LIMs are walked from last to first so slots fill bottom up and vendor order
            // is kept. Example: with [A, null, B, null], V2 takes index 3, then V1 searches down
            // from 3 and takes index 1.
            for (int i = VendorQuote.LineItemMasters.Count - 1; i >= 0; i--)
            {
                clsLineItemMaster VendorLIM = VendorQuote.LineItemMasters[i];
                VendorLIM.DealerVendor = new DealerVendorBase();
                VendorLIM.DealerVendor.QuoteID = VendorQuote.QuotationID;
                VendorLIM.DealerVendor.VendorID = m_iVendorID;
                VendorLIM.DealerVendor.VendorQuoteStatus = VendorQuote.Status;
                // Lines are locked and their markups converted before MergeDealerData runs, so
                // dealer data is merged onto lines already in the dealer's markup type.
                LockLineItemMaster(VendorLIM);
                CorrectLineItemMarkups(VendorLIM, VendorQuote.MarkupType, DealerQuote.MarkupType);

                int iListIndex = DealerQuote.FindLineItemMasterIndex(VendorLIM.LineItemMasterID);
                if (iListIndex > -1)
                {
                    clsLineItemMaster clsDealerLineMaster = DealerQuote.LineItemMasters[iListIndex];
                    IndependentPricingOptions eCurrentIPOption = resetVendorIndependentPricing;
                    // This applies only under NewUpdate: the one chosen LIM keeps its custom
                    // pricing by being merged as NewRetain.
                    if (eCurrentIPOption == IndependentPricingOptions.NewUpdate && clsDealerLineMaster.LineItemMasterID == keepCustomPricingOnlyForThisLIM)
                    {
                        eCurrentIPOption = IndependentPricingOptions.NewRetain;
                    }
                    bListChanged |= MergeDealerData(clsDealerLineMaster, ref VendorLIM, UserContext, eCurrentIPOption);

                    //Add the line to it's correct position within the vendor dealer lines for manipulating manually in Manufacturing.
                    int iDealerServiceLinesCount = indexOfFirstVendorLineInQuote;
                    bool bLocationFound = false;
                    // If no null slot is left at or below the start, the loop ends at -1 and this
                    // vendor LIM is not placed in DealerLIMs.
                    while (!bLocationFound && iDealerServiceLinesCount >= 0)
                    {
                        // The bounds check is needed because the search can start at
                        // DealerLIMs.Count.
                        if ((iDealerServiceLinesCount < DealerLIMs.Count) && DealerLIMs[iDealerServiceLinesCount] == null)
                        {
                            DealerLIMs[iDealerServiceLinesCount] = VendorLIM;
                            indexOfFirstVendorLineInQuote = iDealerServiceLinesCount;
                            bLocationFound = true;

                        }
                        else
                        {
                            iDealerServiceLinesCount--;
                        }
                    }
                }
                else
                {
                    // A vendor LIM with no dealer match always counts as a list change for the
                    // reorder prompt below.
                    bListChanged = true;

                    if (fRetentionPct > 0)
                    {
                        LineItemRetention.AddRetentionToNewLine(VendorLIM, fRetentionPct);
                    }

                    //If there is no match in the quote for the vendor LIM, place the line at the top of the order.
                    DealerLIMs.Insert(indexOfFirstVendorLineInQuote, VendorLIM);
                }
            }

            //Add LIMs that aren't in the list to the end of the list.
            //Remove LIMs that need to be removed.
            //Replace all other LIMs
            foreach (clsLineItemMaster LIM in DealerLIMs)
            {
                // Slots still null belong to lines deleted in the first pass and are skipped.
                if (LIM != null)
                {
                    bool bFound = false;
                    // Existing LIMs are replaced by id in place so dealer order is kept; LIMs with
                    // no match are appended.
                    for (int i = 0; i < DealerQuote.LineItemMasters.Count; i++)
                    {
                        if (DealerQuote.LineItemMasters[i].LineItemMasterID == LIM.LineItemMasterID)
                        {
                            DealerQuote.LineItemMasters[i] = LIM;
                            bFound = true;
                            break;
                        }
                    }
                    if (!bFound)
                    {
                        DealerQuote.AddLineItemMaster(LIM);
                    }
                }
            }

            //fix the Mfg. Contracts to have the new Mfg. Inventories
            foreach (clsLineItemMaster dealerLIM in DealerQuote.LineItemMasters)
            {
                // Only this vendor's contract adjustment lines are relinked, because their source
                // LIM may have just been replaced by the vendor's copy.
                if (dealerLIM.DealerVendor.VendorID == dv.VendorID && dealerLIM.ContractAdjustment)
                {
                    clsLineItemMaster newSourceLIM = DealerQuote.GetLineItemMaster(dealerLIM.SourceLineItemMaster);
                    if (newSourceLIM == null) //original source LIM was deleted, search for the new copy instead.
                    {
                        foreach (clsLineItemMaster origLIM in DealerQuote.LineItemMasters)
                        {
                            if (origLIM.OriginalLineItemMasterID.Equals(dealerLIM.SourceLineItemMaster)) {
                                newSourceLIM = origLIM;
                                break;
                            }
                        }
                    }
                    if (newSourceLIM != null)
                    {
                        foreach (clsLineItem li in dealerLIM.LineItems)
                        {
                            // Zero-quantity contract lines are skipped and leave the source
                            // quantity unchanged.
                            if (li.Quantity != 0)
                            {
                                clsLineItem sourceItem = newSourceLIM.GetLineItem(li.SourceLineItem);
                                if (sourceItem == null) //the line item may have been copied line, search the ref. id.
                                {
                                    foreach (clsLineItem infoLI in newSourceLIM.LineItems)
                                    {
                                        if (infoLI.OriginalLineItemID.Equals(li.SourceLineItem))
                                        {
                                            sourceItem = infoLI;
                                            break;
                                        }
                                    }
                                }
                                if (sourceItem != null)
                                {
                                    li.SourceLineItem = sourceItem.LineItemID;
                                    // The contract quantity is taken off the source line. Example:
                                    // source 10, contract 4 leaves 6. The source line is also made
                                    // visible.
                                    sourceItem.Quantity -= li.Quantity;
                                    sourceItem.HiddenLine = false;
                                }
                            }
                        }
                        dealerLIM.SourceLineItemMaster = newSourceLIM.LineItemMasterID;
                        // The LIM quantity is taken from its first line item, so a source LIM with
                        // no line items throws here.
                        newSourceLIM.Quantity = ((clsLineItem)(newSourceLIM.LineItems[0])).Quantity;
                    }
                }
            }

            // Numbers are reset after the list has been reordered and replaced.
            DealerQuote.ResetLineItemMasterNumber();

            //Merge the quote data
            MergeQuoteData(VendorQuote, dv);

            // The vendor's old setup charges are purged before the new ones are merged, so charges
            // are replaced rather than duplicated.
            this.PurgeVendorSetupCharges(VendorQuote, dv, DealerQuote);
            this.MergeSetupCharges(VendorQuote, dv, DealerQuote);

            // The reorder prompt is shown at most once: ForceReorderFromVendor is set so later
            // merges skip it.
            if (bListChanged && DealerQuote.Status == QuoteStatus.Ordered && !DealerQuote.ForceReorderFromVendor)
            {
                ZALDETIABox.Show(DealerVendorResource.Strings.VendorReorderMessage, DealerVendorResource.Strings.MergeDataFromVendor);
                DealerQuote.ForceReorderFromVendor = true;
            }
        }

        /// <summary>
        /// Merges the new dealer/vendor quote into the main dealer quote for a dealer/vendor quote that isn't in the main dealer quote.
        /// </summary>
        /// <param name="DealerQuote">The dealer quote.</param>
        /// <param name="VendorQuote">The vendor quote.</param>
        /// <param name="dv">The DealerVendorQuote.</param>
        /// <param name="fRetentionPct">The retention percentage to use for all new retentions that are added</param>
        public void MergeQuoteNewVendorQuote(clsQuotation DealerQuote, clsQuotation VendorQuote, DealerVendorQuote dv, float fRetentionPct)
        {
            this.MergeQuoteNewVendorQuote(DealerQuote, VendorQuote, dv, fRetentionPct, false, null);
        }

        /// <summary>
        /// Merges the new dealer/vendor quote into the main dealer quote for a dealer/vendor quote that isn't in the main dealer quote.
        /// </summary>
        /// <param name="DealerQuote">The dealer quote.</param>
        /// <param name="VendorQuote">The vendor quote.</param>
        /// <param name="dvNew">The new DealerVendorQuote with updated PriceFormula field.</param>
        /// <param name="fRetentionPct">The retention percentage to use for all new retentions that are added</param>
        ///<param name="bFromCopyQuote">Tells the quote merger not to create new LineItem/LIM IDs when adding a quote.</param>
        /// <param name="dvOld">The target (old) dealer/vendor quote that should be merged into.
        ///If not null, the setup charges for that dealer/vendor quote in the destination are replaced with the ones in VendorQuote. 
        ///To be used with the bFromCopyQuote parameter to link lines from copied quote to the correct LIM.</param>
        public void MergeQuoteNewVendorQuote(clsQuotation DealerQuote, clsQuotation VendorQuote, DealerVendorQuote dvNew, float fRetentionPct, bool bFromCopyQuote, DealerVendorQuote dvOld)
        {
            foreach (clsLineItemMaster VendorLIM in VendorQuote.LineItemMasters)
            {
                VendorLIM.DealerVendor = new DealerVendorBase();
                VendorLIM.DealerVendor.QuoteID = VendorQuote.QuotationID;
                VendorLIM.DealerVendor.VendorID = m_iVendorID;
                VendorLIM.DealerVendor.VendorQuoteStatus = VendorQuote.Status;
                LockLineItemMaster(VendorLIM);
                CorrectLineItemMarkups(VendorLIM, VendorQuote.MarkupType, DealerQuote.MarkupType);
                bool inserted = false;

                // When copying, an existing LIM with the same OriginalLineItemMasterID is replaced
                // in place; otherwise the LIM is appended.
                if (bFromCopyQuote)
                {
                    //Don't create all new OriginalLineItemMasterIDs or  OriginalLineItemIDs. Keep it consistent.
                    for (int indexLM = 0; indexLM < DealerQuote.LineItemMasters.Count; indexLM++)
                    {
                        if (DealerQuote.LineItemMasters[indexLM].OriginalLineItemMasterID == VendorLIM.OriginalLineItemMasterID)
                        {
                            DealerQuote.LineItemMasters[indexLM] = VendorLIM;
                            inserted = true;
                            break;
                        }
                    }
                }
                if (!inserted)
                {
                    DealerQuote.AddLineItemMaster(VendorLIM);
                }
                
                // Retention is added to every merged LIM here, including ones that replaced an
                // existing LIM.
                if (fRetentionPct > 0)
                {
                    LineItemRetention.AddRetentionToNewLine(VendorLIM, fRetentionPct);
                }
            }

            DealerQuote.ResetLineItemMasterNumber();

            //De-activate old setup charges if it's an update.
            MergeQuoteData(VendorQuote, dvNew);
            // Without dvOld, existing setup charges are not removed and the merge only adds to
            // them.
            if (dvOld != null)
            {
                this.PurgeVendorSetupCharges(VendorQuote, dvOld, DealerQuote);
            }
            this.MergeSetupCharges(VendorQuote, dvNew, DealerQuote);
        }

        /// <summary>
        /// Takes off all setup charges for this vendor
        /// </summary>
        /// <param name="VendorQuote">The Vendor Quote</param>
        /// <param name="dv">The DealerVendor quote for this vendor</param>
        /// <param name="DealerQuote">The dealer quote container</param>
        public void PurgeVendorSetupCharges(clsQuotation VendorQuote, DealerVendorQuote dv, clsQuotation DealerQuote)
        {
            var vendorLines = from SetupCharge sc in DealerQuote.SetupCharges where sc.DealerVendorID == dv.QuoteID select sc;
            // The query is materialized with ToList first, because removing from SetupCharges
            // while enumerating the live query would break the enumeration.
            vendorLines.ToList<SetupCharge>().ForEach(delegate(SetupCharge sc) { DealerQuote.SetupCharges.Remove(sc); });
        }

        /// <summary>
        /// Merges Setup Charges into the quote from the vendor
        /// </summary>
        /// <param name="VendorQuote">The Vendor Quote</param>
        /// <param name="dv">The DealerVendor quote for this vendor</param>
        /// <param name="DealerQuote">The dealer quote container</param>
        public void MergeSetupCharges(clsQuotation VendorQuote, DealerVendorQuote dv, clsQuotation DealerQuote)
        {
            var vendorLines = from SetupCharge sc in VendorQuote.SetupCharges select sc;
            // Each charge is copied and tagged with dv.QuoteID, the key PurgeVendorSetupCharges
            // later matches on.
            vendorLines.ToList<SetupCharge>().ForEach(delegate(SetupCharge sc) { DealerQuote.SetupCharges.Add(new SetupCharge(sc) { DealerVendorID = dv.QuoteID }); });
        }

        /// <summary>
        /// Merges the Quote data from the vendor into the DealerVendorQuote object
        /// </summary>
        /// <param name="VendorQuote">The Vendor Quote</param>
        /// <param name="dv">The DealerVendor quote for this vendor</param>
        public void MergeQuoteData(clsQuotation VendorQuote, DealerVendorQuote dv)
        {
            dv.LineItemCount = VendorQuote.LineItemMasterCount();
            dv.QuoteXML = VendorQuote.GetSerialization(false);
            dv.QuoteNumber = VendorQuote.QuoteNumber;
            dv.VendorQuoteStatus = VendorQuote.Status;
            dv.ErrorMessage = VendorQuote.QuoteErrorMessage;
        }

        /// <summary>
        /// Sets all of the lines in the LIM to locked
        /// </summary>
        /// <param name="oLIM">The LIM whose lines to lock</param>
        private void LockLineItemMaster(clsLineItemMaster oLIM)
        {
            foreach (clsLineItem line in oLIM.LineItems)
            {
                line.IsLocked = true;
            }
        }

        /// <summary>
        /// Merges The Dealer information into the vendor LIM
        /// </summary>
        /// <param name="OldLIM">The original LIM from the dealer quote</param>
        /// <param name="NewLIM">The new LIM from the vendor quote</param>
        /// <param name="UserContext">The Gross or net context from which to get the information</param>
        /// <param name="resetVendorIndependentPricing">A pricing options that specifies if the option for resetting the 
        /// new lim's vendor independent pricing setup</param>
        private bool MergeDealerData(clsLineItemMaster OldLIM, ref clsLineItemMaster NewLIM, UserContexts UserContext, IndependentPricingOptions resetVendorIndependentPricing)
        {
            // The dealer's line numbering is kept over the vendor's.
            NewLIM.Number = OldLIM.Number;
			
			MergeInstallCharges(OldLIM, ref NewLIM, UserContext);

            NewLIM.VendorIndependentPricing = OldLIM.VendorIndependentPricing;

            List<Guid> listOldLIDs = new List<Guid>();
            List<Guid> listNewLIDs = new List<Guid>();
            foreach (clsLineItem line in OldLIM.GetAllLineItems())
            {
                // Service lines are left out of the unmatched list; unmatched ones are carried
                // over below instead of being paired.
                if (line.ConfiguratorType != ConfiguratorTypes.ServiceOrder)
                {
                    listOldLIDs.Add(line.LineItemID);
                }
            }
            foreach (clsLineItem line in NewLIM.GetAllLineItems())
            {
                listNewLIDs.Add(line.LineItemID);
            }

            foreach (clsLineItem oldLine in OldLIM.GetAllLineItems())
            {
                clsLineItem newLine = NewLIM.GetLineItem(oldLine.LineItemID);
                if (newLine != null)
                {
                    // Matched ids are removed from both lists, leaving only the unmatched ids.
                    listOldLIDs.Remove(oldLine.LineItemID);
                    listNewLIDs.Remove(newLine.LineItemID);

                    MergeDealerData(oldLine, newLine, UserContext, OldLIM.VendorIndependentPricing, resetVendorIndependentPricing, false);
                }
                else
                {
                    // This is a service line.  Don't leave the ref to an old LIM. 
                    if (oldLine.ConfiguratorType == ConfiguratorTypes.ServiceOrder)
                    {
                        // The dealer's service line is moved onto the new LIM, and any handler
                        // resizes it to the LIM quantity.
                        NewLIM.LineItems.Add(oldLine);
                        if (ServiceLineChangeQuantity != null)
                        {
                            ServiceLineChangeQuantity(oldLine, NewLIM, NewLIM.Quantity);
                        }
                    }
                }
            }

            //Process any line items that aren't in the list
            for (int i = 0; i < listOldLIDs.Count; i++)
            {
                clsLineItem newLine = null;
                clsLineItem oldLine = null;

                oldLine = OldLIM.GetLineItem(listOldLIDs[i]);

                if (i < listNewLIDs.Count)
                {
                    newLine = NewLIM.GetLineItem(listNewLIDs[i]);
                }

                if (oldLine != null && newLine != null)
                {
                    MergeDealerData(oldLine, newLine, UserContext, OldLIM.VendorIndependentPricing,resetVendorIndependentPricing, false);
                }
            }
            
            // Any line unmatched by id counts as a list change for the caller.
            return (listNewLIDs.Count > 0 || listOldLIDs.Count > 0);
        }

        /// <summary>
        /// fromCopy selects the copy-line rules; otherwise the vendor-merge rules apply. Child
        /// lines are merged recursively with the same options.
        /// </summary>
        private void MergeDealerData(clsLineItem oldLine, clsLineItem newLine, UserContexts userContext, bool vendorIndependentPricing, 
            IndependentPricingOptions ePricingOption, bool fromCopy)
        {
            newLine.ProductTypeID = oldLine.ProductTypeID;
            if (fromCopy)
            {
                newLine.InstallationCharges.MergeLists(oldLine.InstallationCharges);
                newLine.HeldItems = oldLine.HeldItems.Clone();

                // only need to port over non-base value retentions from source quote
                // if the retention was originally non-base value and the target quote
                // has a higher base value already.
                LineItemRetention oldBaseRetention = oldLine.Retentions.FindBaseRetention();
                LineItemRetention newBaseRetention = newLine.Retentions.FindBaseRetention();
                // Example: old base 5% and new base 3% gives a list holding only a clone of the 5%
                // retention, so the new line's other retentions are dropped.
                if (oldBaseRetention != null && (newBaseRetention == null || oldBaseRetention.Percentage > newBaseRetention.Percentage))
                {
                    //Only take the base retention
                    newLine.Retentions = new LineItemRetentionList();
                    newLine.Retentions.Add(oldBaseRetention.Clone());
                }
            }
            else
            {
                // Outside a copy, the new line takes the old line's retention and held-item
                // objects, not clones.
                newLine.Retentions = oldLine.Retentions;
                newLine.HeldItems = oldLine.HeldItems;
                newLine.ManufacturingStatus = oldLine.ManufacturingStatus;
                newLine.ExtraFields[1] = oldLine.ExtraFields[1];
                newLine.ProductCode = oldLine.ProductCode;

                // A vendor-independent cancellation is reapplied when the vendor line itself is
                // not canceled.
                if (oldLine.VendorIndependentCanceled == CanceledStatus.True && newLine.Canceled == CanceledStatus.False)
                {
                    newLine.Canceled = oldLine.Canceled;
                    newLine.VendorIndependentCanceled = oldLine.VendorIndependentCanceled;
                }
                else if (oldLine.VendorIndependentCanceled == CanceledStatus.True && newLine.Canceled != CanceledStatus.False)
                {
                    // If we go here, the line was forced to cancel by vendor independent configuration.
                    // If the configurator unselects itself or a different configurator overrides the quantity to be non-zero we need to remove 
                    // the "Vendor Independant Canceled" status.
                    newLine.Canceled = CanceledStatus.True;
                    newLine.VendorIndependentCanceled = CanceledStatus.False;
                }
            }

            // Pricing is carried over only for vendor-independent LIMs; otherwise the vendor's
            // prices stand.
            if (vendorIndependentPricing)
            {
                if (ePricingOption == IndependentPricingOptions.NewUpdate)
                {
                    // Take the new pricing items from the Vendor Independent quote
                    newLine.CustomerListPriceService = oldLine.CustomerListPriceService;
                    newLine.CustomerListPriceLocked = oldLine.CustomerListPriceLocked;
                    newLine.CustomerPriceLocked = oldLine.CustomerPriceLocked;
                    newLine.CustomerPrice = oldLine.CustomerPrice;
                    newLine.CustomerExtendedPrice = oldLine.CustomerExtendedPrice;
                    newLine.CustomerIsTaxable = oldLine.CustomerIsTaxable;
                    newLine.CustomerTaxableLocked = oldLine.CustomerTaxableLocked;
                    newLine.CustomerListPrice = oldLine.CustomerListPrice;
                    newLine.IndependentCustomerPrice = oldLine.IndependentCustomerPrice;
                    newLine.CachedCustomerPrice = oldLine.CachedCustomerPrice;
                    newLine.CachedCustomerListPrice = oldLine.CachedCustomerListPrice;
                    newLine.CachedCustomerExtendedPrice = oldLine.CachedCustomerExtendedPrice;
                    newLine.MarkupPct = oldLine.MarkupPct;
                    newLine.MarkupAmt = oldLine.MarkupAmt;
                    newLine.FreightPct = oldLine.FreightPct;
                    newLine.FreightCharge = oldLine.FreightCharge;
                    newLine.OverrideCustomerPrice = oldLine.OverrideCustomerPrice;
                    newLine.LaborBucketPct = oldLine.LaborBucketPct;
                    newLine.LaborBucketAmt = oldLine.LaborBucketAmt;
                    newLine.LaborTaxable = oldLine.LaborTaxable;
                    newLine.FreightTaxable = oldLine.FreightTaxable;
                    newLine.Tax1 = oldLine.Tax1;
                    newLine.Tax2 = oldLine.Tax2;
                    newLine.Tax1ClientsTaxCodeID = oldLine.Tax1ClientsTaxCodeID;
                    newLine.Tax2ClientsTaxCodeID = oldLine.Tax2ClientsTaxCodeID;
                    newLine.PricingModifiersCustomer = oldLine.PricingModifiersCustomer;
                    newLine.PricingModifiersCustomerBase = oldLine.PricingModifiersCustomerBase;
                }
                else if (ePricingOption == IndependentPricingOptions.NewRetain)
                {
                    // Only update the tax and markup info in the Vendor Independent Pricing quote
                    newLine.CustomerIsTaxable = oldLine.CustomerIsTaxable;
                    newLine.CustomerTaxableLocked = oldLine.CustomerTaxableLocked;
                    newLine.MarkupPct = oldLine.MarkupPct;
                    newLine.MarkupAmt = oldLine.MarkupAmt;
                    newLine.FreightPct = oldLine.FreightPct;
                    newLine.FreightCharge = oldLine.FreightCharge;
                    newLine.LaborBucketPct = oldLine.LaborBucketPct;
                    newLine.LaborBucketAmt = oldLine.LaborBucketAmt;
                    newLine.LaborTaxable = oldLine.LaborTaxable;
                    newLine.FreightTaxable = oldLine.FreightTaxable;
                    newLine.Tax1 = oldLine.Tax1;
                    newLine.Tax2 = oldLine.Tax2;
                    newLine.Tax1ClientsTaxCodeID = oldLine.Tax1ClientsTaxCodeID;
                    newLine.Tax2ClientsTaxCodeID = oldLine.Tax2ClientsTaxCodeID;
                }
                // IndependentPricingOptions.Ignore - we don't care about pricing, do nothing.
            }

          

            //Merge the matching child line items
            foreach (clsLineItem oldLocalLine in oldLine.LineItems)
            {
                // Children are matched by id; children with no match are left as the vendor sent
                // them.
                for (int i = 0; i < newLine.LineItems.Count; i++)
                {
                    clsLineItem newLocalLine = newLine.LineItems[i];
                    if (newLocalLine.LineItemID == oldLocalLine.LineItemID)
                    {
                        MergeDealerData(oldLocalLine, newLocalLine, userContext, vendorIndependentPricing, ePricingOption, fromCopy);
                        break;
                    }
                }
            }
        }

        private void CorrectLineItemMarkups(clsLineItemMaster oLIM, MarkupTypes eVendorMarkup, MarkupTypes eDealerMarkup)
        {
            // When the markup types are the same there is nothing to convert.
            if (eVendorMarkup == eDealerMarkup)
            {
                return;
            }

            foreach (clsLineItem line in oLIM.LineItems)
            {
                double dMarkupPct = line.MarkupPct;
                double dMarkupAmt = line.MarkupAmt;

                // Values are written back only when the conversion reports success.
                if (clsLineItem.ConvertLineItemMarkups(line, eVendorMarkup, eDealerMarkup, ref dMarkupPct, ref dMarkupAmt))
                {
                    line.MarkupPct = dMarkupPct;
                    line.MarkupAmt = dMarkupAmt;
                }
            }
        }

        /// <summary>
        /// Finds the copy of oOldLIM in oDealerQuote and merges the old lines' dealer data into it.
        /// If no copy is found, nothing is changed.
        /// </summary>
        public void MergeDealerDataToCopiedLine(clsQuotation oDealerQuote, clsLineItemMaster oOldLIM, UserContexts eUserContext, bool bUseOriginalIDs, bool keepVendorIndependentPricing)
        {
            clsLineItemMaster oNewLIM = null;
            foreach (clsLineItemMaster oCurLIM in oDealerQuote.LineItemMasters)
            {
                //When lines are copied within the line, the OriginalLineItemMasterID and OriginalLineItemID fields are not changed.
                //If we're copying within a quote, bUseOriginalIDs should be true, otherwise, bUseOriginalIDs should be false.
                if (!bUseOriginalIDs && oCurLIM.OriginalLineItemMasterID == oOldLIM.LineItemMasterID && oCurLIM.LineItemMasterID != oOldLIM.LineItemMasterID)
                {
                    oNewLIM = oCurLIM;
                    break;
                }
                else if (bUseOriginalIDs && oCurLIM.OriginalLineItemMasterID == oOldLIM.OriginalLineItemMasterID && oCurLIM.LineItemMasterID != oOldLIM.LineItemMasterID)
                {
                    oNewLIM = oCurLIM;
                    break;
                }
            }

            if (oNewLIM != null)
            {
                //When a new LineItemMaster is created for the copy, the pricing options are going to be set to the parent default.  We want
                //to maintain the option used for the quote that is being copied although the values because the pricing option will have already
                //been updated (in QuoteDataAccess when the method GetLineItemMasterDAO is called).
                if (keepVendorIndependentPricing)
                {
                    oNewLIM.VendorIndependentPricing = oOldLIM.VendorIndependentPricing;
                }

                foreach (clsLineItem oLineItem in oOldLIM.LineItems)
                {
                    clsLineItem oNewLineItem;
                    if (!bUseOriginalIDs)
                    {
                        oNewLineItem = oNewLIM.GetLineItem(oLineItem.LineItemID, true);
                    }
                    else
                    {
                        oNewLineItem = oNewLIM.GetLineItem(oLineItem.OriginalLineItemID, true);
                    }

                    if (oNewLineItem != null)
                    {
                        // The copy path always uses NewUpdate pricing and the fromCopy rules.
                        MergeDealerData(oLineItem, oNewLineItem, eUserContext, oNewLIM.VendorIndependentPricing, IndependentPricingOptions.NewUpdate, true);
                    }
                }
            }
        }
		

		/// <summary>
		/// Method that will merge oldLIM Install charges into the new LIM charge list if they don't already exist.
		/// </summary>
		/// <param name="oOldLIM">
        /// The loaded system decides that there is an update and returns the old lim which is the parent of the updated new lim. 
        /// </param>
		/// <param name="oNewLIM">
		/// The oNewLIM is the updated lim which should get the oldLIM install charges merged into it.  This comes from vendor export 
		/// file.
		/// </param>
		private void MergeInstallCharges(clsLineItemMaster oOldLIM, ref clsLineItemMaster oNewLIM, UserContexts UserContext)
		{
            Dictionary<Guid, ChargeList> olditemCharges = new Dictionary<Guid, ChargeList>();
            // Only lines that have charges are recorded. Line ids must be unique, because
            // Dictionary.Add throws on a duplicate key.
            foreach (clsLineItem oli in oOldLIM)
            {
                if (oli.InstallationCharges != null && oli.InstallationCharges.Count > 0)
                {
                    olditemCharges.Add(oli.LineItemID, oli.InstallationCharges);
                }
            }

            foreach (clsLineItem oli in oNewLIM)
            {
                if (olditemCharges.ContainsKey(oli.LineItemID))
                {
                    ChargeList chrgs = new ChargeList();
                    if (olditemCharges.TryGetValue(oli.LineItemID, out chrgs))
                    {
                        // The old charges are merged into the new line's list, not swapped for it.
                        oli.InstallationCharges.MergeLists(chrgs);
                    }
                }
            }
		}
    }
}
