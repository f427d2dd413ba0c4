using ZALDETIA.CommonLibrary.Scheduling;
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlTypes;
using System.Linq;
using System.Text;


namespace ZALDETIA.CommonLibrary.Purchasing
{
    /// <summary>
    /// Stateless helpers for purchase order lines. They return quantity deltas in converted units
    /// and mutate the group lists they are given. None of them write to storage.
    /// </summary>
    public static class PurchaseLib
    {
        /// <summary>
        /// Calculates the amount that the ordered quantity should be changed by, based on how the parts' Status and Quantity Received will be changed.
        /// This is done BEFORE the part's actual status and quantity received are changed.
        /// </summary>
        /// <param name="OrderedQuantity">The quantity ordered for this part.</param>
        /// <param name="QuantityToBeReceived">The quantity that the part's Quantity Received will be incremented/decremented by.</param>
        /// <param name="ConversionFactor">The conversion factor (not multiplied by the item master conversion factor).</param>
        /// <returns>The increment or decrement value.</returns>
        public static double CalculateOrderedQuantity(double OrderedQuantity,
                                                    double QuantityToBeReceived,
                                                    double PreviousQuantityReceived,
                                                    ZALDETIA.CommonLibrary.Scheduling.PurchasedPartStatusEnum PurchaseOrderStatus,
                                                    ZALDETIA.CommonLibrary.Scheduling.PurchasedPartStatusEnum OldPurchaseStatus,
                                                    double ConversionFactor,
                                                    ZALDETIA.CommonLibrary.Scheduling.PurchasedPartStatusEnum PurchasedPartStatus,
                                                    ZALDETIA.CommonLibrary.Scheduling.PurchasedPartStatusEnum PreviousPurchasedPartStatus,
                                                    double PreviousQuantityOrdered,
                                                    double PreviousConversionFactor)
        {
            // Four cases for no difference in the Ordered Quantity change

            // This all becomes very confusing.  The PO status may not mean much for individual parts.
            // The other three parameters are used for the individual part status.

            // The quick summary is to check for everything that shouldn't change the quantity (no difference)
            // And in the end, subtract the extra amount desired to be received from the projected
            // amount (Because the previous code simply re-ordered the exact amount received which would ALWAYS
            // mean all parts were received).

            // PO status of ZALDETIA.CommonLibrary.Scheduling.PurchasedPartStatusEnum.Received overrides part status
            // PO status of ZALDETIA.CommonLibrary.Scheduling.PurchasedPartStatusEnum.PartiallyReceived may have different meanings per part.

            // TheOldPurchaseStatus is the earlier in the day observed purchase status.
            // The PreviousPurchasedPartStatus is the previous status immediately before attempting the save.
            // The PurchasedPartStatus is the desired status upon saving.
            // The OldPurchaseOrderStatus is the previous status of the PO ONLY as seen in the program.
            // The NewPurchaseOrderStatus is the PO status upon saving, regardless of may not be a visible option.

            // The core aspect of the decision to increase or decrease the quantity ordered is:
            // Are we looking at a reduction of the received items?  If so, ABORT BY ADDING THE PREVIOUS QTY RECEIVED!
            // Cheap tricks for Cancel and "Received" states if they haven't changed are taken advantage of.
            // If there may be a change from somewheres other than what's on the GUI, the aborts clear out and code is hit with the 
            // value that may have been incremented on the GUI.  Such a truth is supposed to be in place.

            // If no change or a new cancel or a new received state, then simply increase based on what has been added to QuantityReceived
            
            //THIS CHEAP TRICK
            if ((OldPurchaseStatus == ZALDETIA.CommonLibrary.Scheduling.PurchasedPartStatusEnum.Received) && (PurchasedPartStatus == ZALDETIA.CommonLibrary.Scheduling.PurchasedPartStatusEnum.Received))
            {
                // These early returns must stay ahead of the cancel checks. A line that stays
                // Received must contribute nothing, whatever else changed on it.
                return 0;
            }

            // RECEIVED -> RECEIVED PATCH
            if ((PreviousPurchasedPartStatus == ZALDETIA.CommonLibrary.Scheduling.PurchasedPartStatusEnum.Received) && (PurchasedPartStatus == ZALDETIA.CommonLibrary.Scheduling.PurchasedPartStatusEnum.Received))
            {
                return 0;
            }
            // PO received overrides

            if ((OldPurchaseStatus == ZALDETIA.CommonLibrary.Scheduling.PurchasedPartStatusEnum.Received) && (PurchaseOrderStatus == ZALDETIA.CommonLibrary.Scheduling.PurchasedPartStatusEnum.Received))
            {
                return 0;
            }

            // CANCEL -> CANCEL

            if ((PreviousPurchasedPartStatus  == ZALDETIA.CommonLibrary.Scheduling.PurchasedPartStatusEnum.Cancelled) && (PurchasedPartStatus == ZALDETIA.CommonLibrary.Scheduling.PurchasedPartStatusEnum.Cancelled))
            {
                // Cancelled to Cancelled is a no-op. It is checked before the uncancel branch
                // below, which would otherwise treat a line that stays cancelled as newly
                // reinstated.
                return 0;
            }

            // CATCH WHEN WE'RE NOT GOING FROM A CANCEL->CANCEL SITUATION

            if (PurchasedPartStatus != ZALDETIA.CommonLibrary.Scheduling.PurchasedPartStatusEnum.Cancelled)
            {

                // Reinstating from Cancelled, seen either on the part or on the earlier observed
                // PO status, puts back whatever is still outstanding after this receipt. For
                // example, ordered 10, previously received 4 and receiving 2, all at factor 1,
                // gives 10 - 4 - 2 = 4.
                if ((PreviousPurchasedPartStatus == ZALDETIA.CommonLibrary.Scheduling.PurchasedPartStatusEnum.Cancelled) || (OldPurchaseStatus == ZALDETIA.CommonLibrary.Scheduling.PurchasedPartStatusEnum.Cancelled))
                {
                    // The previous receipt uses the previous conversion factor, so a
                    // unit-of-measure change made in the same save is respected.
                    return (OrderedQuantity * ConversionFactor) - (PreviousQuantityReceived * PreviousConversionFactor) - (QuantityToBeReceived * ConversionFactor);
                }
            }

            // OLD -> NEW

            
            bool partiallyReceived = (((PreviousPurchasedPartStatus != ZALDETIA.CommonLibrary.Scheduling.PurchasedPartStatusEnum.Received) && (OldPurchaseStatus != ZALDETIA.CommonLibrary.Scheduling.PurchasedPartStatusEnum.Received))
                                      && (((PurchasedPartStatus == ZALDETIA.CommonLibrary.Scheduling.PurchasedPartStatusEnum.Received) || (PurchaseOrderStatus == ZALDETIA.CommonLibrary.Scheduling.PurchasedPartStatusEnum.Received))));


            // True only when a part that was Received drops back to PartiallyReceived while the PO
            // itself is not Received.
            bool becameNonReceived = ((((PreviousPurchasedPartStatus == ZALDETIA.CommonLibrary.Scheduling.PurchasedPartStatusEnum.Received))
                                      && ((PurchasedPartStatus == ZALDETIA.CommonLibrary.Scheduling.PurchasedPartStatusEnum.PartiallyReceived))) && (!(PurchaseOrderStatus == ZALDETIA.CommonLibrary.Scheduling.PurchasedPartStatusEnum.Received)));



            // Reopening only adds quantity back when the ordered amount grew in converted units
            // and more is being received now. Other reopenings fall through to the general rules
            // below.
            if ((becameNonReceived == true) && ((OrderedQuantity * ConversionFactor) > (PreviousQuantityOrdered * PreviousConversionFactor)) && (QuantityToBeReceived > 0))
            {
                // For example, ordered 12 (up from 10), previously received 10 and receiving 1,
                // all at factor 1, gives 12 - (10 + 1) = 1.
                return (OrderedQuantity * ConversionFactor) - ((PreviousQuantityReceived * PreviousConversionFactor) + (QuantityToBeReceived * ConversionFactor));
            }


            // Cancelling a line that was already Received changes nothing. Its stock was already
            // removed from the ordered quantity when it was received.
            if (((PreviousPurchasedPartStatus == ZALDETIA.CommonLibrary.Scheduling.PurchasedPartStatusEnum.Received) || (OldPurchaseStatus == ZALDETIA.CommonLibrary.Scheduling.PurchasedPartStatusEnum.Received)))
            {
                if (PurchasedPartStatus == ZALDETIA.CommonLibrary.Scheduling.PurchasedPartStatusEnum.Cancelled)
                {
                    return 0; // Don't do anything at this point
                }

            }
            // This stays 0 when a negative-receipt path below fails its guard, so no adjustment is
            // made in that case.
            double ReturnValue = 0;

         
            // The comparison uses raw previous quantities without conversion factors, so both are
            // assumed to be in the same previous unit.
            if (PreviousQuantityReceived < (PreviousQuantityOrdered))
            {
                if (QuantityToBeReceived > 0) // Increase existing Ordered Quantity
                {
                    // The line becomes Received in this save, so everything still outstanding from
                    // the previous order is removed. For example, previous ordered 10 and received
                    // 4 at factor 1 gives -6.
                    if (partiallyReceived == true)
                    {
                        ReturnValue = -((PreviousQuantityOrdered  - PreviousQuantityReceived) * PreviousConversionFactor);
                    }
                    else if ((OldPurchaseStatus == ZALDETIA.CommonLibrary.Scheduling.PurchasedPartStatusEnum.Received) || (becameNonReceived == true) || ((PreviousPurchasedPartStatus == ZALDETIA.CommonLibrary.Scheduling.PurchasedPartStatusEnum.Received) && (PurchasedPartStatus == ZALDETIA.CommonLibrary.Scheduling.PurchasedPartStatusEnum.Ordered)))
                    {
                        // The line comes back from Received, so the new order minus everything
                        // received is restored. For example, ordered 10, receiving 3 and
                        // previously received 5, at factor 1, gives (10 - 3) - 5 = 2.
                        ReturnValue = (OrderedQuantity - QuantityToBeReceived) * ConversionFactor - (PreviousQuantityReceived * PreviousConversionFactor);
                    }
                    else
                    {
                        // This is the ordinary receipt. The order-size change and the quantity
                        // received now are both taken off. For example, previous ordered 10,
                        // ordered 12 and receiving 3 gives -((10 - 12) + 3) = -1.
                        ReturnValue = -((((PreviousQuantityOrdered * PreviousConversionFactor) - (OrderedQuantity * ConversionFactor)) + (QuantityToBeReceived * ConversionFactor)));
                    }
                }
                else
                {
                    // When nothing is being received, newly Received or Cancelled lines drop their
                    // outstanding balance the same way as the receipt case above.
                    if ((partiallyReceived == true) || (PurchasedPartStatus == ZALDETIA.CommonLibrary.Scheduling.PurchasedPartStatusEnum.Cancelled))
                    {
                        ReturnValue = -((PreviousQuantityOrdered - PreviousQuantityReceived) * PreviousConversionFactor);
                    }

                    else if ((OldPurchaseStatus == ZALDETIA.CommonLibrary.Scheduling.PurchasedPartStatusEnum.Received) || (becameNonReceived == true) || ((PreviousPurchasedPartStatus == ZALDETIA.CommonLibrary.Scheduling.PurchasedPartStatusEnum.Received) && (PurchasedPartStatus == ZALDETIA.CommonLibrary.Scheduling.PurchasedPartStatusEnum.Ordered)))
                    {
                        ReturnValue = ((OrderedQuantity - QuantityToBeReceived) * ConversionFactor) - (PreviousQuantityReceived * PreviousConversionFactor);
                    }
                    else
                    {
                        // With QuantityToBeReceived at 0 or below, this reduces to the change in
                        // the order size. A negative receipt here adds quantity back.
                        ReturnValue = -((((PreviousQuantityOrdered * PreviousConversionFactor) - (OrderedQuantity * ConversionFactor)) + (QuantityToBeReceived * ConversionFactor)));
                    }



                }

            }
            else if (QuantityToBeReceived < 0)
            {
                // A reversed receipt on a line that was fully received only restores ordered
                // quantity when the line ends up short of the order and neither the part nor the
                // PO is marked Received.
                if (((QuantityToBeReceived * ConversionFactor) + (PreviousQuantityReceived * PreviousConversionFactor)) < (OrderedQuantity * ConversionFactor)
                    && PurchaseOrderStatus != ZALDETIA.CommonLibrary.Scheduling.PurchasedPartStatusEnum.Received && PurchasedPartStatus != ZALDETIA.CommonLibrary.Scheduling.PurchasedPartStatusEnum.Received)
                {
                    // QuantityToBeReceived is negative here, so subtracting it adds the reversed
                    // amount back. For example, ordered 10, previously received 10 and receiving
                    // -3 gives 10 - 10 + 3 = 3.
                    ReturnValue = (OrderedQuantity * ConversionFactor) - (PreviousQuantityReceived * PreviousConversionFactor) - (QuantityToBeReceived * ConversionFactor);

                }
            }
            else
            {
                // Got lucky in this case - all the quantity was received, and return value does not need to be changed.
                if (((OrderedQuantity * ConversionFactor)) - ((PreviousQuantityOrdered * PreviousConversionFactor)) != 0)
                {
                    // The line was already fully received, so only a change in the ordered size,
                    // in converted units, is passed on.
                    ReturnValue = -(((PreviousQuantityOrdered * PreviousConversionFactor) - (OrderedQuantity * ConversionFactor)));

                }


            }
            return ReturnValue;
        }

        /// <summary>
        /// Calculates the amount that the committed quantity should be changed by.
        /// This is done when saving the PO, and is called before the state of the part is changed.
        /// </summary>
        /// <param name="committedQuantity">Current committed quantity before the status is changed.</param>
        /// <param name="purchaseOrderStatus">Status of the PO</param>
        /// <param name="oldPurchaseStatus">Previous value of the Purchase Status</param>
        /// <param name="conversionFactor">Current conversion factor</param>
        /// <param name="purchasedPartStatus">Current value of the Purchase Status</param>
        /// <param name="previousPurchasedPartStatus">Status of the part before the save</param>
        /// <param name="previousCommittedQuantity">Committed quantity before the save</param>
        /// <param name="previousConversionFactor">Conversion factor before the save</param>
        /// <param name="reason">Reason for the change, or null if there is none</param>
        /// <returns>The increment or decrement value.</returns>
        public static double CalculateCommittedQuantity(double committedQuantity,
                                                        ZALDETIA.CommonLibrary.Scheduling.PurchasedPartStatusEnum purchaseOrderStatus, 
                                                        ZALDETIA.CommonLibrary.Scheduling.PurchasedPartStatusEnum oldPurchaseStatus,
                                                        double conversionFactor,
                                                        ZALDETIA.CommonLibrary.Scheduling.PurchasedPartStatusEnum purchasedPartStatus,
                                                        ZALDETIA.CommonLibrary.Scheduling.PurchasedPartStatusEnum previousPurchasedPartStatus,
                                                        double previousCommittedQuantity,
                                                        double previousConversionFactor,
                                                        out string reason)
        {

            double psCommittedQuantity = 0;
            reason = null;

            
            // This condition is false only when the line was Cancelled and stays Cancelled.
            if ((previousPurchasedPartStatus != ZALDETIA.CommonLibrary.Scheduling.PurchasedPartStatusEnum.Cancelled) || (purchasedPartStatus != ZALDETIA.CommonLibrary.Scheduling.PurchasedPartStatusEnum.Cancelled))
            {
               
                if (purchasedPartStatus != ZALDETIA.CommonLibrary.Scheduling.PurchasedPartStatusEnum.Cancelled)
                {
                    // If PO was uncancelled
                    if ((previousPurchasedPartStatus == ZALDETIA.CommonLibrary.Scheduling.PurchasedPartStatusEnum.Cancelled) || (oldPurchaseStatus == ZALDETIA.CommonLibrary.Scheduling.PurchasedPartStatusEnum.Cancelled))
                    {
                        // An uncancel adds back the full current committed quantity in converted
                        // units. The previous committed values are not used.
                        psCommittedQuantity = committedQuantity * conversionFactor;
                        reason = "PO Uncanceled";

                    }
                }
                //If it becomes cancelled
                else if (purchasedPartStatus == ZALDETIA.CommonLibrary.Scheduling.PurchasedPartStatusEnum.Cancelled && previousPurchasedPartStatus != ZALDETIA.CommonLibrary.Scheduling.PurchasedPartStatusEnum.Cancelled)
                {
                    // If the earlier observed status was already Cancelled, the commitment was
                    // already released, so nothing is subtracted a second time.
                    if ((oldPurchaseStatus != ZALDETIA.CommonLibrary.Scheduling.PurchasedPartStatusEnum.Cancelled))
                    {
                        psCommittedQuantity = -committedQuantity * conversionFactor;
                        reason = "PO Canceled";
                    }
                }
            }

            return psCommittedQuantity;
        }

        /// <summary>
        /// Returns true if the two items are considered to be the same (saleable catagory is not identical)
        /// </summary>
        /// <param name="Group1">Group 1</param>
        /// <param name="Group2">Group 2</param>
        /// <param name="IsStock"></param>
        /// <returns></returns>
        public static bool PurchasedPartGroupsAreIdentical(PurchasedPartsGroup Group1, PurchasedPartsGroup Group2, bool IsStock)
        {
            // Every predicate must hold. The array form lets All stop at the first false rule.
            return new Func<bool>[]
                {
                    () => Group1.PartCode == Group2.PartCode,
                    () => !(Group1.Status == PurchasedPartStatusEnum.Cancelled ^ Group2.Status == PurchasedPartStatusEnum.Cancelled),
                    () => (Group1.Description.Trim() == Group2.Description.Trim()) | IsStock,
                    () => Group1.LineItemID == Group2.LineItemID
                }.All(predicate => predicate() == true);
        }


        /// <summary>
        /// This overload never forces the stock path. Stock groups are still detected by their
        /// Type.
        /// </summary>
        public static void MergePurchasedPartWithPurchasedPartGroup(List<PurchasedPartsGroup> ExistingPurchasedPartsGroups, PurchasedPartsGroup NewPurchasedPartsGroup)
        {
            MergePurchasedPartWithPurchasedPartGroup(ExistingPurchasedPartsGroups, NewPurchasedPartsGroup, false);
        }

        public static void MergePurchasedPartWithPurchasedPartGroup(List<PurchasedPartsGroup> ExistingPurchasedPartsGroups, PurchasedPartsGroup NewPurchasedPartsGroup, bool fromStockPO)
        {
            bool HasBeenMerged = false;
            string newGroupingString = NewPurchasedPartsGroup.GroupingKey;

            // Stock groups are never merged. They are always appended as their own entry.
            if (fromStockPO || NewPurchasedPartsGroup.Type == PurchaseOrderType.Stock)
            {
                ExistingPurchasedPartsGroups.Add(NewPurchasedPartsGroup);
                return;
            }
            string existingGroupingString = String.Empty;
            // Groups match only on GroupingKey. Only the first non-stock group with an equal key
            // absorbs the new one.
            foreach (PurchasedPartsGroup ppg in ExistingPurchasedPartsGroups.FindAll(ppg => ppg.Type != PurchaseOrderType.Stock))
            {
                existingGroupingString = ppg.GroupingKey;

                if (newGroupingString == existingGroupingString)
                {
                    HasBeenMerged = true;
                    //Calculate new quantities and conversion factors:
                    double oldConversionFactor = ppg.ConversionFactor;
                    double newConversionFactor = NewPurchasedPartsGroup.ConversionFactor;
                    double newQuantity = NewPurchasedPartsGroup.Quantity;

                    // The new quantities are rescaled into the existing group's unit. For example,
                    // 5 at factor 12 merged into a group at factor 1 becomes 60. The existing
                    // factor must not be 0.
                    double combinedQuantity = ((newQuantity * newConversionFactor) / oldConversionFactor);

                    double newQtyReceived = NewPurchasedPartsGroup.QuantityReceived;
                    double combinedQuantityReceived = ((newQtyReceived * newConversionFactor) / oldConversionFactor);
                    
                    int newPartsCount = NewPurchasedPartsGroup.PurchasedParts.Count;

                    //set the merge parts qty,
                    if (newPartsCount > 1)
                    {
                        foreach (PurchasedPart ptd in NewPurchasedPartsGroup.PurchasedParts)
                        {
                            // Each part keeps its share of the group total after rescaling. For
                            // example, parts of 2 and 3 out of 5, rescaled to 60, become 24 and
                            // 36.
                            double qtyRatio = (newQuantity != 0) ? (ptd.Quantity / newQuantity) : (1 / newPartsCount);
                            double qtyReceivedRatio = (newQtyReceived != 0) ? (ptd.QuantityReceived / newQtyReceived) : (1 / newPartsCount);
                            ptd.Quantity = combinedQuantity * qtyRatio;
                            ptd.QuantityReceived = combinedQuantityReceived * qtyReceivedRatio;
                        }
                    }
                    else
                    {
                        // A single part takes the whole rescaled amount. This branch assumes the
                        // group has at least one part.
                        NewPurchasedPartsGroup.PurchasedParts[0].Quantity = combinedQuantity;
                        NewPurchasedPartsGroup.PurchasedParts[0].QuantityReceived = combinedQuantityReceived;
                    }

                    //Finally, add merged purchased parts:
                    ppg.PurchasedParts.AddRange(NewPurchasedPartsGroup.PurchasedParts);

                    //And group numbers:
                    if (ppg.WorkOrderNumber != NewPurchasedPartsGroup.WorkOrderNumber)
                        ppg.WorkOrderNumber = "Grouped";
                    
                    // Differing source numbers collapse to the literal "Grouped" marker, so the
                    // merged group no longer names a single order.
                    if(ppg.SalesOrderNumber != NewPurchasedPartsGroup.SalesOrderNumber)
                        ppg.SalesOrderNumber = "Grouped";
                    
                    if (ppg.LineItemMasterLineNumber != NewPurchasedPartsGroup.LineItemMasterLineNumber)
                        ppg.LineItemMasterLineNumber = "Grouped";
                 
                    
                    break; //If we just merged the two groups, do not add the NewPurchasedPartsGroup because it will be a duplicate at this point.

                }

            }

            if (!HasBeenMerged)
                ExistingPurchasedPartsGroups.Add(NewPurchasedPartsGroup);

        } // End of MergePurchasedPartWithPurchasedPartGroup()

        /// <summary>
        /// This rebuilds the grouping from the current state. The copies of the original saved
        /// groups are all marked deleted and cancelled. The re-merged copies come back as new,
        /// unsaved groups. Both sets are returned together and renumbered.
        /// </summary>
        public static List<PurchasedPartsGroup> RefreshPurchasedPartsGroupsWithPurchaseOrderGrouping(List<PurchasedPartsGroup> purchasedPartsGroups)
        {
            List<PurchasedPartsGroup> separatedPurchasedPartsGroups = new List<PurchasedPartsGroup>();
            foreach (PurchasedPartsGroup ppg in purchasedPartsGroups)
            {
                // This works on copies, so the caller's groups are not altered by the steps below.
                separatedPurchasedPartsGroups.Add((PurchasedPartsGroup)ppg.Clone(true));
            }

            // This must run before RemoveUnsavedPurchasedPartsGroups, so that unsaved groups are
            // still split into the re-merged set.
            List<PurchasedPartsGroup> remergedPurchasedPartsGroups = SeparatePurchasedPartsGroups(separatedPurchasedPartsGroups);
            // Only groups that already exist in storage remain in the separated set, so that set
            // can be flagged for deletion.
            RemoveUnsavedPurchasedPartsGroups(separatedPurchasedPartsGroups);
            // Groups already marked for deletion are kept out of the new grouping.
            RemoveDeletedPurchasedPartsGroups(remergedPurchasedPartsGroups);
            RemergePurchasedPartsGroups(remergedPurchasedPartsGroups);
            // Clearing the IDs makes the re-merged groups and their parts save as new rows rather
            // than overwrite the old ones.
            ResetAllPurchasedPartsGroupsAsUnsaved(remergedPurchasedPartsGroups);
            // The old groups are flagged deleted and cancelled, and the new ones are explicitly
            // cleared of both flags.
            SetPurchasedPartsGroupsToBeDeletedAndCanceled(separatedPurchasedPartsGroups, true);
            SetPurchasedPartsGroupsToBeDeletedAndCanceled(remergedPurchasedPartsGroups, false);


            // Finalize step - remerge and reset the part order, etc.
            List<PurchasedPartsGroup> allPurchasedPartGroups = new List<PurchasedPartsGroup>();
            allPurchasedPartGroups.AddRange(separatedPurchasedPartsGroups);
            allPurchasedPartGroups.AddRange(remergedPurchasedPartsGroups);
            // The order is separated first, then re-merged. Live groups are numbered from 1 in
            // that order.
            SetPartOrderForPurchasedPartsGroupList(allPurchasedPartGroups);

            return allPurchasedPartGroups;
        }
        
        // helper function for RefreshPurchasedPartsGroupsWithPurchaseOrderGrouping
        public static List<PurchasedPartsGroup> SeparatePurchasedPartsGroups(List<PurchasedPartsGroup> purchasedPartsGroups)
        {
            List<PurchasedPartsGroup> newPurchasedPartsGroups = new List<PurchasedPartsGroup>();

            foreach (PurchasedPartsGroup ppg in purchasedPartsGroups)
            {
                // There should only be one, and almost certainly should be one.
                if (ppg.PurchasedParts.Count > 1)
                {
                    foreach (PurchasedPart ptd in ppg.PurchasedParts)
                    {
                        // Each part becomes its own group, which copies the group settings and
                        // holds only that part.
                        PurchasedPartsGroup copiedPpg = (PurchasedPartsGroup)ppg.Clone(false);
                        PurchasedPart copiedPtd = (PurchasedPart)ptd.Clone();
                        copiedPpg.PurchasedParts.Clear();
                        copiedPpg.PurchasedParts.Add(copiedPtd);

                        if (!String.IsNullOrEmpty(copiedPtd.WorkOrderNumber))
                        {
                            // Only the text before the first space of the part's work order number
                            // is kept as the group's work order number, or the whole number when it has no space.
                            copiedPpg.WorkOrderNumber = copiedPtd.WorkOrderNumber.IndexOf(' ') >= 0 ? copiedPtd.WorkOrderNumber.Substring(0, copiedPtd.WorkOrderNumber.IndexOf(' ')) : copiedPtd.WorkOrderNumber;
                        }

                        if (!String.IsNullOrEmpty(copiedPtd.QuoteNumber))
                        {
                            copiedPpg.SalesOrderNumber = copiedPtd.QuoteNumber;
                        }
                        
                        if (!String.IsNullOrEmpty(copiedPtd.LineItemMasterLineNumber))
                        {
                            copiedPpg.LineItemMasterLineNumber = copiedPtd.LineItemMasterLineNumber;
                        }
                        copiedPpg.PartID = copiedPtd.PartID;
                        
                        newPurchasedPartsGroups.Add(copiedPpg);
                    }
                }
                else
                {
                    // Groups with zero or one part are copied as they are.
                    PurchasedPartsGroup copiedPpg = (PurchasedPartsGroup)ppg.Clone(true); // should stay the same
                    newPurchasedPartsGroups.Add(copiedPpg);                    
                }
            }

            return newPurchasedPartsGroups;
        }

        // helper function for RefreshPurchasedPartsGroupsWithPurchaseOrderGrouping
        public static void RemergePurchasedPartsGroups(List<PurchasedPartsGroup> purchasedPartsGroups)
        {
            List<PurchasedPartsGroup> PurchasedPartsGroupsClone = new List<PurchasedPartsGroup>();
            PurchasedPartsGroupsClone.AddRange(purchasedPartsGroups);
            // The list is emptied and refilled through the merge, so the caller's list reference
            // ends up holding the merged result.
            purchasedPartsGroups.Clear();

            foreach (PurchasedPartsGroup ppg in PurchasedPartsGroupsClone)
            {
                //Same method used in order not to duplicate code.
                MergePurchasedPartWithPurchasedPartGroup(purchasedPartsGroups, ppg, false); // take out first, then do a comparison & try to reconcile
            }
        }

        // helper function for RefreshPurchasedPartsGroupsWithPurchaseOrderGrouping
        public static void SetPartOrderForPurchasedPartsGroupList(List<PurchasedPartsGroup> purchasedPartsGroups)
        {
            int counter = 1;
            foreach (PurchasedPartsGroup ppg in purchasedPartsGroups)
            {
                // Cancelled or deleted groups do not use up a number, so live lines stay
                // consecutive.
                if (ppg.Status != PurchasedPartStatusEnum.Cancelled && !ppg.ToBeDeleted)
                {
                    ppg.PartOrder = counter;
                    counter++;
                }
                else
                {
                    // Every cancelled or deleted group shares this fixed PartOrder.
                    ppg.PartOrder = 999;
                }

            }
        }

        // helper function for RefreshPurchasedPartsGroupsWithPurchaseOrderGrouping
        public static void ResetAllPurchasedPartsGroupsAsUnsaved(List<PurchasedPartsGroup> purchasedPartsGroups)
        {
            foreach (PurchasedPartsGroup ppg in purchasedPartsGroups)
            {               
                ppg.PurchasedPartsGroupID = 0;
                foreach (PurchasedPart ptd in ppg.PurchasedParts)
                {                    
                    ptd.PurchasedPartID = 0;

                }
            }
        }

        // helper function for RefreshPurchasedPartsGroupsWithPurchaseOrderGrouping
        public static void RemoveUnsavedPurchasedPartsGroups(List<PurchasedPartsGroup> purchasedPartsGroups)
        {
            //Removes unsaved parts that are now merged
            for (int i = purchasedPartsGroups.Count - 1; i >= 0; i--)
            {
                // An ID of 0 or less is treated as never saved. Iterating backwards keeps RemoveAt
                // from skipping elements.
                if (purchasedPartsGroups[i].PurchasedPartsGroupID <= 0)
                    purchasedPartsGroups.RemoveAt(i);
            }

        }

        // helper function for RefreshPurchasedPartsGroupsWithPurchaseOrderGrouping
        public static void RemoveDeletedPurchasedPartsGroups(List<PurchasedPartsGroup> purchasedPartsGroups)
        {
            for (int i = purchasedPartsGroups.Count - 1; i >= 0; i--)
            {
                if (purchasedPartsGroups[i].ToBeDeleted)
                    purchasedPartsGroups.RemoveAt(i);
            }
        }

        // helper function for RefreshPurchasedPartsGroupsWithPurchaseOrderGrouping
        public static void SetPurchasedPartsGroupsToBeDeletedAndCanceled(List<PurchasedPartsGroup> purchasedPartsGroups, bool deleteAndCancel)
        {
            foreach (PurchasedPartsGroup ppg in purchasedPartsGroups)
            {
                ppg.ToBeDeleted = deleteAndCancel;
                // The same flag drives both deletion and the cancelled status.
                ppg.UpdateCanceledStatus(deleteAndCancel);
            }
        }

        //Purchase-Order Grouping Method Enum Table
        public static DataTable GetPurchaseOrderGroupingMethodsDataTable()
        {
            DataTable table = new DataTable("POGroupingMethods");
            table.Columns.Add("DisplayName", typeof(string));
            // The Value column uses the enum's underlying type, so rows store numeric values that
            // compare against the 0 in the filter.
            table.Columns.Add("Value", Enum.GetUnderlyingType(typeof(PurchaseOrderGroupingMethod)));
            table.DefaultView.Sort = "DisplayName ASC";
            // The default view hides the member whose value is 0 and lists the rest by display
            // name. The table itself still holds every member.
            table.DefaultView.RowFilter = "Value <> 0";

            foreach (PurchaseOrderGroupingMethod category in (PurchaseOrderGroupingMethod[])Enum.GetValues(typeof(PurchaseOrderGroupingMethod)))
            {
                table.Rows.Add(new object[] { LandedCostLib.GetEnumDescription(category), category });
            }

            return table;
        }

        /// <summary>
        /// Gets receiving thresholds which are applicable and over/under-received in the given PO.
        /// </summary>
        /// <param name="PurchaseOrder"></param>
        /// <param name="Thresholds"></param>
        /// <returns></returns>
        public static List<ReceivingThreshold> GetExceededReceivingThresholds(PurchaseOrder PurchaseOrder, List<ReceivingThreshold> Thresholds)
        {
            // This overload discards the message text.
            string message = string.Empty;
            return GetExceededReceivingThresholds(PurchaseOrder, Thresholds, ref message);
        }

        /// <summary>
        /// Gets receiving thresholds which are applicable and over/under-received in the given PO.
        /// </summary>
        /// <param name="PurchaseOrder"></param>
        /// <param name="Thresholds"></param>
        /// <param name="message">parameter receiving the message</param>
        /// <returns></returns>
        public static List<ReceivingThreshold> GetExceededReceivingThresholds(PurchaseOrder PurchaseOrder,
                                                                              List<ReceivingThreshold> Thresholds,
                                                                              ref string message)
        {
            List<ReceivingThreshold> exceededThresholds = new List<ReceivingThreshold>();
            List<PurchasedPartsGroup> applicableParts = new List<PurchasedPartsGroup>();
            Dictionary<PurchasedPartsGroup, ReceivingThreshold> ppGroupsExceedingOverReceivingThresholds = new Dictionary<PurchasedPartsGroup, ReceivingThreshold>();
            Dictionary<PurchasedPartsGroup, ReceivingThreshold> ppGroupsWithBestThresholdMatches = new Dictionary<PurchasedPartsGroup, ReceivingThreshold>();

            ReceivingThreshold tempPPGPreviousThreshold = null;
            decimal percentageReceived = default(decimal);
            double PO_Quantity = 0;
            double PO_QuantityReceived = 0;


            StringBuilder errorMessage = new StringBuilder();
            StringBuilder errorMessageLine = new StringBuilder();

            Dictionary<PurchasedPartsGroup, decimal> dbgCheckPercentage = new Dictionary<PurchasedPartsGroup, decimal>();
            bool firstInLineErrorMessage = true;

            foreach (ReceivingThreshold Threshold in Thresholds)
            {
                // Filter by vendor
                if (Threshold.VendorID == null || Threshold.VendorID == Convert.ToInt32(PurchaseOrder.VendorID))
                {
                    if (Threshold.ItemMasterID != null)
                    {
                        // The scope is chosen in priority order: item master, then item group,
                        // then category, then vendor only. Cancelled lines and lines with an ID of
                        // 0 or an empty category never match.
                        applicableParts = PurchaseOrder.PurchasedPartsGroups.FindAll(PPG => Threshold.ItemMasterID.Value == PPG.ItemMasterID && PPG.ItemMasterID != 0 && PPG.Status != ZALDETIA.CommonLibrary.Scheduling.PurchasedPartStatusEnum.Cancelled);
                    }
                    else if (Threshold.ItemGroupID != null)
                    {
                        applicableParts = PurchaseOrder.PurchasedPartsGroups.FindAll(PPG => Threshold.ItemGroupID == PPG.ItemGroupID && PPG.ItemGroupID != 0 && PPG.Status != ZALDETIA.CommonLibrary.Scheduling.PurchasedPartStatusEnum.Cancelled);
                    }
                    else if (Threshold.ItemCategory != null)
                    {
                        applicableParts = PurchaseOrder.PurchasedPartsGroups.FindAll(PPG => Threshold.ItemCategory == PPG.Category && !String.IsNullOrEmpty(PPG.Category) && PPG.Status != ZALDETIA.CommonLibrary.Scheduling.PurchasedPartStatusEnum.Cancelled);
                    }
                    else if (Threshold.VendorID != null && Threshold.VendorID == Convert.ToInt32(PurchaseOrder.VendorID))
                    {
                        // Threshold applies to the vendor only, so it covers every line, including
                        // cancelled ones.
                        applicableParts = PurchaseOrder.PurchasedPartsGroups.FindAll(PPG => true);
                    }


                    foreach (PurchasedPartsGroup ppg in applicableParts)
                    {
                        if (Threshold.Level == ReceivingThresholdLevels.PurchasedPartsGroup)
                        {
                            // Lines with a zero quantity are skipped so the percentage never
                            // divides by zero.
                            if (ppg.Quantity == 0)
                                continue;

                            // The result is the signed deviation from the ordered amount, counting
                            // both this receipt and earlier ones. For example, ordered 100 with 60
                            // received now and 50 before gives +10.
                            percentageReceived = (decimal)((ppg.QuantityReceived + ppg.PreviousQuantityReceived - ppg.Quantity) / (ppg.Quantity)) * 100;
                            if (!dbgCheckPercentage.ContainsKey(ppg))
                            {
                                dbgCheckPercentage.Add(ppg, percentageReceived);
                            }
                            // Under-receiving counts only once the PO is Received, since a short
                            // line is normal while receipts are still expected. Over-receiving
                            // counts at any time.
                            if ((percentageReceived < 0 && Threshold.UnderReceivingPercentage != null && percentageReceived < -(Threshold.UnderReceivingPercentage.Value) && PurchaseOrder.Status == PurchasedPartStatusEnum.Received)
                                || percentageReceived > 0 && Threshold.OverReceivingPercentage != null && percentageReceived > Threshold.OverReceivingPercentage.Value)
                            {
                                if (ppGroupsWithBestThresholdMatches.TryGetValue(ppg, out tempPPGPreviousThreshold))
                                {
                                    // The second argument to CompareTo says whether the line is
                                    // over-received.
                                    if (!(Threshold.CompareTo(tempPPGPreviousThreshold, (ppg.QuantityReceived + ppg.PreviousQuantityReceived) > ppg.Quantity) > 0))
                                    {
                                        ReceivingThreshold tempReceivingThreshold = new ReceivingThreshold();
                                        if (ppGroupsExceedingOverReceivingThresholds.TryGetValue(ppg, out tempReceivingThreshold))
                                        {
                                            if (tempPPGPreviousThreshold.CompareTo(tempReceivingThreshold, (ppg.QuantityReceived + ppg.PreviousQuantityReceived) > ppg.Quantity) > 0)
                                            {
                                                tempPPGPreviousThreshold.PurchasedPartsGroupID = ppg.PurchasedPartsGroupID;
                                                ppGroupsExceedingOverReceivingThresholds[ppg] = tempPPGPreviousThreshold;
                                            }
                                        }
                                    }
                                    else
                                    {
                                        // A better threshold that the line does not exceed wins,
                                        // so any earlier violation recorded for the line is
                                        // dropped.
                                        if (ppGroupsExceedingOverReceivingThresholds.ContainsKey(ppg))
                                        {
                                            ppGroupsExceedingOverReceivingThresholds.Remove(ppg);
                                        }
                                    }
                                }
                                else
                                {
                                    // The threshold object is tagged with this line's group ID.
                                    // When one threshold applies to several lines, it ends up
                                    // tagged with the last line that wrote to it.
                                    Threshold.PurchasedPartsGroupID = ppg.PurchasedPartsGroupID;
                                    if (ppGroupsExceedingOverReceivingThresholds.ContainsKey(ppg))
                                    {
                                        if (Threshold.CompareTo(ppGroupsExceedingOverReceivingThresholds[ppg], (ppg.QuantityReceived + ppg.PreviousQuantityReceived) > ppg.Quantity) > 0)
                                        {
                                            ppGroupsExceedingOverReceivingThresholds[ppg] = Threshold;
                                        }
                                    }
                                    else
                                    {
                                        ppGroupsExceedingOverReceivingThresholds.Add(ppg, Threshold);
                                    }
                                }
                            }
                            else
                            {
                                if (ppGroupsWithBestThresholdMatches.TryGetValue(ppg, out tempPPGPreviousThreshold))
                                {
                                    if (Threshold.CompareTo(tempPPGPreviousThreshold, (ppg.QuantityReceived + ppg.PreviousQuantityReceived) > ppg.Quantity) > 0)
                                    {
                                        ppGroupsWithBestThresholdMatches[ppg] = Threshold;
                                    }
                                }
                                else
                                {
                                    ppGroupsWithBestThresholdMatches.Add(ppg, Threshold);
                                }
                            }
                        }
                        else if (Threshold.Level == ReceivingThresholdLevels.PurchaseOrder)
                        {
                            // PO-level totals add up all applicable lines. Each deviating line is
                            // also listed by PartOrder for the message.
                            PO_Quantity += ppg.Quantity;
                            PO_QuantityReceived += (ppg.QuantityReceived + ppg.PreviousQuantityReceived);
                            if (((ppg.QuantityReceived + ppg.PreviousQuantityReceived) - ppg.Quantity) < 0 && PurchaseOrder.Status == PurchasedPartStatusEnum.Received
                                || ((ppg.QuantityReceived + ppg.PreviousQuantityReceived) - ppg.Quantity) > 0)
                            {
                                if (!firstInLineErrorMessage)
                                    errorMessageLine.Append(", ");
                                else
                                    firstInLineErrorMessage = false;

                                errorMessageLine.Append(ppg.PartOrder);
                            }
                        }
                    }

                    // The check is skipped when the applicable lines total 0, to avoid dividing by
                    // zero.
                    if (Threshold.Level == ReceivingThresholdLevels.PurchaseOrder && PO_Quantity != 0)
                    {
                        // For example, 200 ordered against 230 received across the lines gives
                        // +15%.
                        percentageReceived = (decimal)((PO_QuantityReceived - PO_Quantity) / (PO_Quantity)) * 100;
                        if ((percentageReceived < 0 && Threshold.UnderReceivingPercentage != null && percentageReceived < -(Threshold.UnderReceivingPercentage.Value) && PurchaseOrder.Status == PurchasedPartStatusEnum.Received)
                                || percentageReceived > 0 && Threshold.OverReceivingPercentage != null && percentageReceived > Threshold.OverReceivingPercentage.Value)
                        {
                            Threshold.PurchaseOrderID = Convert.ToInt32(PurchaseOrder.PurchaseOrderID);
                            exceededThresholds.Add(Threshold);
                            errorMessage.AppendLine(String.Format("Threshold {0} is violated by {1}-receiving {2}% for PO line(s) {3}.",
                                Threshold.Name,
                                percentageReceived < 0 ? "under" : "over",
                                Math.Abs(percentageReceived).ToString("f2"),
                                errorMessageLine.ToString()));
                        }
                    }

                    // The per-threshold accumulators are reset so the next threshold starts clean.
                    applicableParts.Clear();
                    PO_Quantity = 0;
                    PO_QuantityReceived = 0;
                    firstInLineErrorMessage = true;
                    errorMessageLine.Clear();
                }
            }

            // Item-level winners are added after all PO-level violations, and each is reported
            // with the percentage recorded for its line.
            exceededThresholds.AddRange(ppGroupsExceedingOverReceivingThresholds.Values);
            foreach (PurchasedPartsGroup ppg in ppGroupsExceedingOverReceivingThresholds.Keys)
            {
                errorMessage.AppendLine(String.Format("Threshold {0} is violated by {1}-receiving {2}% for PO line {3}.",
                                ppGroupsExceedingOverReceivingThresholds[ppg].Name,
                                dbgCheckPercentage[ppg] < 0 ? "under" : "over",
                                Math.Abs(dbgCheckPercentage[ppg]).ToString("f2"),
                                ppg.PartOrder));
            }
            // The heading is added only when at least one threshold was exceeded.
            message = exceededThresholds.Count > 0 ? "You are not allowed to violate the receiving thresholds:" + Environment.NewLine + errorMessage.ToString() : String.Empty;
            return exceededThresholds;
        }

        public static string CreatePartInstructionWarning(string PartInstruction, List<PurchasedPartsGroup> InvalidPurchasedPartGroups)
        {
            string s = String.Empty;
            // A null list produces the single-part wording. A non-null empty list still produces
            // the heading with no lines under it.
            if (InvalidPurchasedPartGroups != null)
            {
                s = "The '" + PartInstruction + "' instruction does not exist or is not a valid number for the following parts: " + Environment.NewLine;
                foreach (PurchasedPartsGroup ppg in InvalidPurchasedPartGroups)
                {
                     // Each invalid line is listed as "PartOrder - PartCode" on its own line.
                     s = s + Environment.NewLine + ppg.PartOrder + " - " + ppg.PartCode;
                }
            }
            else
            {
                s = "The '" + PartInstruction + "' instruction for this part does not exist or is not a valid number." ;
            }

            return s;

        }     
    }
}
