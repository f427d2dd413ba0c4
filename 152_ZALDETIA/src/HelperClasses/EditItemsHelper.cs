using System;
using System.Collections.Generic;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia;
using WeltaRia.ProgrammingPoints;

namespace ZALDETIA.HelperClasses
{
   /// <summary>Helps with "editing items", meaning Cab/non-spec Item Entry, Edit Item,
   /// Show All and Selected dialogs</summary>
   /// <remarks>We do this to make sure they all use the same logic for the new lines, edit lines,
   /// allow the programming points to run, etc, and to not be modified separately.
   /// This also kind of helps sort out all the funky stuff that was going on mid way through it.</remarks>
   public static class EditItemsHelper
   {
      /// <summary>Called by dialogs after editing an item, but before the the no change check</summary>
      /// <remarks>This is only called in the internal/manufacturers portal dialogs for cab/non-spec Item Entry, 
      /// Edit Item, Show All and Selected dialogs</remarks>
      /// <param name="quote">The Quote the item was edited in</param>
      /// <param name="lim">The LineItemMaster that was edited</param>
      /// <param name="customerDiscount">The discount to apply to the pricing</param>
      /// <param name="useCustomerListPriceCodes">If Customer List Price codes should be used, which can have their own pricing levels</param>
      /// <param name="appObject">The ApplicationObject</param>
      /// <param name="programmingPoints">Allows changes to be made to the flow for the group</param>
      public static void AfterEditItemBeforeNoChangeCheck(clsQuotation quote, clsLineItemMaster lim,
         float customerDiscount, bool useCustomerListPriceCodes,
         clsApplicationObject appObject, AProgrammingPoints programmingPoints)
      {
         // update the margin and the pricing
         if (PricingHelper.CanUpdateQuoteDiscount(customerDiscount, quote, appObject))
         {
            // The discount is pushed into the pricing before margins are recalculated below, so
            // the margin step works from the discounted price.
            Pricing.UpdatePricing(lim, customerDiscount, appObject.AppConfig.DiscountUserEnteredParts);
         }

         // Each line item is checked for margin preferences and return status before the margin
         // update runs for the whole LineItemMaster.
         foreach (clsLineItem li in lim.LineItems)
         {
            if (!li.MarginPreferencesSet)
            {
               // Preferences are only set once per line item, so an earlier saved preference is
               // not overwritten by a later edit.
               PricingShared.SetMarginPreferences(quote, li, true, appObject, lim.BrandID);
            }
            // is this a return line item?
            if ((quote.CanContainReturns(appObject.AppConfig.AllowReturnsOnServiceOrders)) && (li.Quantity < 0))
            {
               // A single negative-quantity line is enough to mark the whole LineItemMaster as a
               // return; the flag is never cleared here if quantities become positive again.
               lim.ReturnLIM = ReturnLIMTypes.ReturnLimSubtotalsReversed;
            }
         }

         // Because we may have changed the price after the pricing was determined, and the pricing system is
         // only aware of what it figures it needs to be (bug 100129)...
         BeforeUpdateMarginParameters pl = new BeforeUpdateMarginParameters(
            BeforeUpdateMarginParametersTypes.LineItemMaster, quote, lim, null, appObject, true);
         // The before and after programming points bracket the margin update, so extensions see
         // the state both before and after it runs.
         programmingPoints.BeforeUpdateMargin(pl);
         // Runs after UpdatePricing above, so the margin is based on the price as it was changed
         // by the edit and not only on what the pricing system originally worked out.
         appObject.UpdateMarginFromQuote(lim, quote, true, useCustomerListPriceCodes);
         AfterUpdateMarginParameters pn = new AfterUpdateMarginParameters(
            AfterUpdateMarginParametersTypes.LineItemMaster, quote, lim, null, appObject);
         programmingPoints.AfterUpdateMargin(pn);
      }

      /// <summary>Called by dialogs after editing an item, and after the the no change check</summary>
      /// <remarks>This is only called in the internal/manufacturers portal dialogs for cab/non-spec Item Entry, 
      /// Edit Item, Show All and Selected dialogs</remarks>
      /// <param name="quote">The Quote the item was edited in</param>
      /// <param name="lim">The LineItemMaster that was edited</param>
      /// <param name="originalLineItemMasterNumber">The original LIM number, to set back if needed</param>
      /// <param name="appObject">The ApplicationObject</param>
      /// <param name="programmingPoints">Allows changes to be made to the flow for the group</param>
      /// <param name="useCustomerListPriceCodes">If Customer List Price codes should be used, which can have their own pricing levels</param>
      /// <param name="results">Holds the data between usages referring to the results of the changes that were made. Updated in here.</param>
      /// <param name="keepOverriddenDealerPrice">Indicates you want to keep the overriden dealer price</param>
      /// <param name="keepOverriddenCustomerPrice">Indicates you want to keep the overriden customer price</param>
      /// <returns>True if the edit was completed, false if it was canceled by a programming point</returns>
      public static bool AfterEditItemAfterNoChangeCheck(clsQuotation quote, clsLineItemMaster lim,
         int originalLineItemMasterNumber, bool useCustomerListPriceCodes,
         clsApplicationObject appObject, AProgrammingPoints programmingPoints,
         EditItemSharedResults results, bool keepOverriddenDealerPrice, bool keepOverriddenCustomerPrice)
      {
         // Do AfterEditLineItem() programming point
         if (!programmingPoints.AfterEditLineItem(new AfterEditLineItemParameters(appObject, quote, lim,                                                                
            keepOverriddenDealerPrice, keepOverriddenCustomerPrice)))
            return false;

         // the edited line item master may already be part of the quote, but it needs
         // to be "readded" so some other stuff gets recalculated as well
         quote.EditLineItemMaster(lim);

         // refresh any lines that are part of a tiered promotion set
         LineItemMasterList limList = quote.GetLineItemMastersToReprice(lim.BrandID, true);
         //bug 106407 - don't be double adding setting/saved off margins and retax the lines, because the following call does
         if (limList.Contains(lim))
         {
            // The edited line is taken out of the extra list so the tiered promotion update does
            // not set margins and retax it a second time.
            limList.Remove(lim);
         }
         // The first list passed here still includes the edited line; only the extra list has it
         // removed.
         PricingHelper.UpdateMarginWithTieredPromotion(programmingPoints, quote, appObject, useCustomerListPriceCodes, 
            quote.GetLineItemMastersToReprice(lim.BrandID), lim.BrandID, true, limList);

         //update the taxes on the edited line item master
         PricingShared.SetDefaultTaxes(appObject, quote, lim.LineItemMasterID);

         // update the status bar here
         results.EditedLine = lim.LineItemMasterID;

         // Save quote changes
         results.QuoteSetDirty = true; // Bug 114334 - recalc on the prefinished qty

         // Get custom color info from the user if needed
         UpdateCustomColorInfo custColInfo = new UpdateCustomColorInfo(appObject, quote);
         // Returning false here leaves the earlier changes in place, including EditedLine and
         // QuoteSetDirty on the results, but DisplayQuote is not set.
         if (!programmingPoints.UpdateCustomColor(custColInfo))
            return false;

         // Fix the LIM number
         if (quote.Status == QuoteStatus.None)
         {
            // we are in quote mode
            if (appObject.AppConfig.ResetNumberAfterDelete || (quote.FirstOrderDate == DateTime.MinValue && quote.Status != QuoteStatus.O45WASDelayed))
               quote.ResetLineItemMasterNumber();
            else
               lim.Number = originalLineItemMasterNumber;
         }
         else
         {
            // we are in normal order mode

            // is this a brand new order?
            if (quote.FirstOrderDate == DateTime.MinValue && quote.Status != QuoteStatus.O45WASDelayed)
               quote.ResetLineItemMasterNumber();
            else
               lim.Number = originalLineItemMasterNumber;
         }
         // Only reached when every programming point allowed the edit to continue.
         results.DisplayQuote = true;
         return true;
      }

      /// <summary>
      /// Signature of the Purchase Order change-quantity routine that AfterNewItems calls once its
      /// lines are on the quote.
      /// </summary>
      public delegate void RunChangeQuantityDelegate(clsLineItemMaster lineItemMaster, 
         clsQuotation quote, Dictionary<Guid, float> oldQuantities,
         float newQuantity, bool newLine, bool forceRun, float customerDiscount, bool cancelLineEnabled, 
         bool calledFromPurchaseView, EditItemSharedResults results, 
         clsApplicationObject appObject, AProgrammingPoints programmingPoints);

      /// <summary>
      /// Returns true only when there is a free number below the selected line. Example: previous
      /// line 3 and selected line 6 gives insertNumber 4; previous 3 and selected 4 leaves no gap,
      /// so it returns false and insertNumber stays -1.
      /// </summary>
      public static bool CanInsertIncrementalLine(clsQuotation quote, int selectedIndex, out int insertNumber)
      {
         bool canInsert = false;
         // selectedIndex must be a valid index into LineItemMasters; this is not checked.
         int currentNumber = quote.LineItemMasters[selectedIndex].Number;
         // At the top of the list the previous number counts as 0, so a first line numbered 3
         // allows inserting number 1.
         int previousNumber = 0;
         int previousIndex = selectedIndex - 1;
         insertNumber = -1;
         if (previousIndex >= 0)
         {
            previousNumber = quote.LineItemMasters[previousIndex].Number;
         }

         if (currentNumber > 1 && currentNumber - previousNumber > 1)
         {
            canInsert = true;
            insertNumber = previousNumber + 1;
         }

         return canInsert;
      }

      /// <summary>Called by the shared dialogs after saving NEW items, if they didn't get canceled at some point by the dialog</summary>
      /// <remarks>This is only called in the internal/manufacturers portal dialogs for cab/non-spec Item Entry, 
      /// Edit Item, Show All and Selected dialogs</remarks>
      /// <param name="quote">The Quote to add the line to</param>
      /// <param name="newItems">The new LineItemMasters to add</param>
      /// <param name="insert">True if incremental ordering happens to be on and we need to insert the LineItemMaster after the selected LineItemMaster</param>
      /// <param name="dealerVendorID">The dealer vendor id to use. (service centers can order lines for other dealers!!)</param>
      /// <param name="selectedLineItemMaster">The index of the selected LineItemMaster. Ignored when insert is false.</param>
      /// <param name="calledFromPurchaseView">True when called from Purchase View</param>
      /// <param name="customerDiscount">The customer discount to apply to the pricing</param>
      /// <param name="results">Holds the data between usages referring to the results of the changes that were made. Updated in here.</param>
      /// <param name="appObject">The ApplicationObject</param>
      /// <param name="programmingPoints">Allows changes to be made to the flow for the group</param>
      /// <param name="onMoreLinesThanCanBeInserted">Called when there were more lines added than incremental ordering could approve</param>
      /// <param name="runChangeQuantity">Function that gets used by the Purchase Order change Quantity functionality.</param>
      /// <returns>True if any new items were able to be added, false if something occurred that didn't allow the lines to be added.
      /// NOTE: the lines don't actually get added into the Quote unless this is true.</returns>
      public static bool AfterNewItems(clsQuotation quote, LineItemMasterList newItems, bool insert,
         int dealerVendorID, int selectedLineItemMaster, bool calledFromPurchaseView, float customerDiscount,
         EditItemSharedResults results, clsApplicationObject appObject, AProgrammingPoints programmingPoints,
         Action onMoreLinesThanCanBeInserted, RunChangeQuantityDelegate runChangeQuantity)
      {
         // Several PO quantity rules below depend on whether the call came from the Quote View, so
         // the negated flag is kept for readability.
         bool calledFromQuoteView = !calledFromPurchaseView;

         bool addedAnyNewLines = false;
         bool insertedAtLeastOneLine = false;
         int mostRecentInsertedLine = 0;
         clsLineItemMaster limNew = null;
         // are we getting the price-based mark up from a customer List?
         // Note: We could change this to try to only run as we need for each new line. Price Adjustment could
         // change between running this new group of lines though.
         bool bUseCustomerListPriceCodes = quote.ClientID != System.Guid.Empty && appObject.UseCustomerListPriceCodes(quote.ClientID);

         // Like we edited a line, we need to keep track of the lines we want to change quantity on (and not in the loop)
         // so the AddLine can save off the quantities, and we get the updated ones after the line is added.
         List<Tuple<Guid, bool>> changeQuantityLines = new List<Tuple<Guid, bool>>();
         // The above list will now need iterated at the end to ensure each LIM with a changeQuantity happens.

         // Implement programming point AddALine
         for (int i = 0; i < newItems.Count; ++i)
         {
            // limNew is left pointing at the last item processed; after the loop it is reused and
            // then gives LineToSelect.
            limNew = newItems[i];

            // if this is a copy, we won't need to add the line, because it already exists
            bool bAlreadyOnQuote = false;
            foreach (clsLineItemMaster li in quote.LineItemMasters)
            {
               if (li.LineItemMasterID == limNew.LineItemMasterID)
               {
                  bAlreadyOnQuote = true;
                  break;
               }
            }
            // Lines already on the quote, such as copies, are skipped completely: they are not
            // repriced, numbered or reported as added.
            if (bAlreadyOnQuote)
               continue;

            // If we are dealing directly with manufacturers, the service center isn't a dealer, but we need to be able to
            // let the service center create a line as if it was actually from a dealer. So we need to set the dealer back to
            // what it should be.
            if (dealerVendorID > 0)
            {
               // Only a positive id replaces the dealer; zero or a negative value keeps whatever
               // dealer the line already has.
               limNew.DealerVendor.VendorID = dealerVendorID;
            }

            limNew.CreatedByInternalUser = appObject.User.Manufacturer;

            // Indicates whether or not this LineItemMaster deals with POLineItems, and thus
            // needs to be refigured for their percentages.
            bool changeQuantityLine = false;

            foreach (clsLineItem li in limNew.LineItems)
            {
               // is this a return line item?
               if ((quote.CanContainReturns(appObject.AppConfig.AllowReturnsOnServiceOrders)) && (li.Quantity < 0))
               {
                  limNew.ReturnLIM = ReturnLIMTypes.ReturnLimSubtotalsReversed;
               }
               ConfiguratorTypes confType = li.ConfiguratorType;
               // This is where we need to set the price adjustment factor loaded by the quote on the new line

               li.PriceAdjustmentFactor = quote.PriceAdjustmentFactor;
               if (confType == ConfiguratorTypes.WindowAndDoor)
               {
                  li.SetWindowAndDoorConfiguratorUnitOfMeasure();
               }

               // Ensure it's set correctly (can't add when created)
               limNew.SetCreatedByInternalUser(li, appObject.User.Manufacturer);

               // Uses the non-short-circuit &, so the status checks are evaluated even when PO
               // functionality is off; the result is the same as with &&.
               if (appObject.AppConfig.EnablePOFunctionality
                  & (quote.Status == QuoteStatus.O45WASDelayed || quote.Status == QuoteStatus.O5WASEntered
                  || quote.StartedAsPO))
               {
                  if (confType == ConfiguratorTypes.Cabinetry
                     || confType == ConfiguratorTypes.Hardware)
                  {
                     // manufacturer wants to change the Qty in the Purchase View and this will save it from being overwritten later
                     if (li.POLineItem != null)
                     {
                        // A zero or negative quantity falls back to a PO order quantity of 1.
                        float newPoQty = (li.Quantity > 0.0F) ? li.Quantity : 1.0F;
                        li.POLineItem.OrderQty = newPoQty;
                     }

                     if (calledFromQuoteView)
                     {
                        // Don't clear the PO Qty when called from the Quote View.
                     }
                     else
                     {
                        // The quantity is cleared so the new line shows no order yet.
                        // changeQuantityLine records this so the quantity can be reapplied through
                        // runChangeQuantity after the line is on the quote.
                        li.Quantity = 0.0F;//manuf doesn't want to see Orders on the Purchase Orders right away.....
                        changeQuantityLine = true;
                     }
                  }
                  else if (confType == ConfiguratorTypes.ManualInvoiceLine)
                  {
                     if (calledFromQuoteView && !appObject.User.Manufacturer)
                     {
                        // Don't clear the PO Qty when called from the Quote View by a non-manufacturer.
                     }
                     else
                     {
                        if (li.POLineItem != null && li.Quantity != 0.0)
                        {
                           // Keeps the quantity the user entered on the PO line before the line
                           // quantity is set to zero.
                           li.POLineItem.OrderQty = li.Quantity; //sets the quantity to what the user told it to be...
                        }
                        // Unlike the other branches, changeQuantityLine is not set here, so the
                        // later quantity pass treats this line as one that was not cleared.
                        li.Quantity = 0.0F;
                     }
                  }
                  else
                  {
                     if (!calledFromQuoteView)
                     {
                        if (li.POLineItem != null)
                        {
                           // Other configurator types always get a PO order quantity of 1,
                           // whatever quantity was entered.
                           li.POLineItem.OrderQty = 1.0F;
                        }
                        li.Quantity = 0.0F;//manuf doesn't want to see Orders on the Purchase Orders right away.....
                        changeQuantityLine = true;
                     }
                  }
               }

               if (quote.PrefinishDefaulted)
               {
                  li.PreFinished = true;
               }
               if (appObject.AppConfig.DisallowCustomerMarkupForManualLines && li.ConfiguratorType == ConfiguratorTypes.ManualInvoiceLine)
               {
                  li.Discountable = false;
               }
            }

            // Every line that gets this far is recorded, even if a programming point later stops
            // it from being added. The quantity pass after the loop only finds lines that actually
            // made it onto the quote.
            changeQuantityLines.Add(new Tuple<Guid, bool>(limNew.LineItemMasterID, changeQuantityLine));

            // many bad things will happen to Discounts in customer lists (hence price codes) if you don't set the discount
            // in the LIMs before seting all of the margins below. Win 100028.
            if (PricingHelper.CanUpdateQuoteDiscount(customerDiscount, quote, appObject))
            {
               // The discount has to be on the LineItemMaster before the margin preferences and
               // margins below are set, or customer list price codes work from the wrong discount.
               Pricing.UpdatePricing(limNew, customerDiscount, appObject.AppConfig.DiscountUserEnteredParts);
            }

            // this is coming in as an AddALine.
            foreach (clsLineItem li in limNew.LineItems)
            {
               // Unlike editing an existing line, a new line always has its preferences set, even
               // if they were already set.
               PricingShared.SetMarginPreferences(quote, li, true, appObject, limNew.BrandID);
            }

            // do not refresh the pricing if tiered discounts apply, since this is done WAY down below in this same function.
            DoesTieredPricingExistForBrandParameters tpParameters = new DoesTieredPricingExistForBrandParameters(quote, limNew.BrandID);
            // When tiered pricing exists for the brand, margins are not set here; they are set
            // once the line is on the quote, in the tiered promotion step below.
            if (!programmingPoints.DoesTieredPricingExistForBrand(tpParameters))
            {
               BeforeUpdateMarginParameters pl = new BeforeUpdateMarginParameters(
                  BeforeUpdateMarginParametersTypes.LineItemMaster, quote, limNew, null, appObject);
               programmingPoints.BeforeUpdateMargin(pl);
               appObject.UpdateMarginFromQuote(limNew, quote, true, bUseCustomerListPriceCodes);
               AfterUpdateMarginParameters pn = new AfterUpdateMarginParameters(
                  AfterUpdateMarginParametersTypes.LineItemMaster, quote, limNew, null, appObject);
               programmingPoints.AfterUpdateMargin(pn);
            }

            // has incremental order mode been turned on and we are in quote mode?
            if (appObject.AppConfig.AllowIncrementalInsert && insert && quote.Status == QuoteStatus.None)
            {
               // Only the first failure changes anything. Once insert is false, the remaining
               // items in the batch are appended instead of inserted.
               bool success = CanInsertIncrementalLine(quote, selectedLineItemMaster, out int number);
               if (!success)
               {
                  // can't insert because the space doesn't exist -- just add it
                  insert = false;
                  // Set when the insert fails and the line is appended instead, even though the
                  // name suggests an insert. This makes later lines take NextLineItemMasterNumber
                  // and forces the quote to be redisplayed.
                  insertedAtLeastOneLine = true;

                  // notify the user?
                  if (onMoreLinesThanCanBeInserted != null)
                  {
                     onMoreLinesThanCanBeInserted();
                  }
               }
               else
               {
                  limNew.Number = number;
                  // Locking the number keeps the gap number just claimed, since
                  // ResetLineItemMasterNumber runs right after the insert.
                  limNew.NumberLocked = true;
               }
            }

            // insert the LineItemMaster
            if (insert)
            {
               // An index out of range gives a null selected line to the programming point, but
               // the same index is still used as the insert position.
               clsLineItemMaster limSelected = (selectedLineItemMaster < 0 || selectedLineItemMaster >= quote.LineItemMasters.Count)
                  ? null : quote.LineItemMasters[selectedLineItemMaster];
               mostRecentInsertedLine = selectedLineItemMaster;
               // Advancing the index puts the next new line after this one, so the batch keeps its
               // order.
               selectedLineItemMaster++;
               appObject.GetQuoteDirtyData(quote);
               // Implement AddALine programming point call
               if (!programmingPoints.AfterInsertLineItem(quote, limSelected, limNew, appObject))
               {
                  // A rejected line is skipped and the insert index is moved back, so the next
                  // line takes its place.
                  selectedLineItemMaster--;
                  continue;
               }

               quote.InsertLineItemMaster(limNew, mostRecentInsertedLine);

               // Need to reset the LIM numbers not so they continue to increment with the new lines.
               quote.ResetLineItemMasterNumber();
            }
            else
            {
               // implement AddALine programming point call
               if (!programmingPoints.AfterNewLineItem(quote, limNew, appObject))
               {
                  continue;
               }
               if (appObject.AppConfig.AllowIncrementalInsert && insertedAtLeastOneLine)
               {
                  // After a failed insert the new line is numbered from the quote's next number
                  // rather than keeping any number it was given.
                  limNew.Number = quote.NextLineItemMasterNumber;
               }
               quote.AddLineItemMaster(limNew);
            }

            addedAnyNewLines = true;

            // refresh any lines that are part of a tiered promotion set
            if (programmingPoints.DoesTieredPricingExistForBrand(tpParameters))
            {
               // Runs after the line is on the quote, so every line of the brand, including the
               // new one, is repriced together.
               LineItemMasterList limList = quote.GetLineItemMastersToReprice(limNew.BrandID);
               PricingHelper.UpdateMarginWithTieredPromotion(programmingPoints, quote, appObject, 
                  bUseCustomerListPriceCodes, limList, limNew.BrandID, true);
               results.RefreshAllLines = true;
            }

            programmingPoints.AfterNewLineItemForReal(new NewLineItemInfo(appObject, quote));

            // used for = CopyLastLine AddLine functionality. You only get one shot, so add it now.
            CopyLineHelper.OnLineItemAdd(quote, limNew.LineItemMasterID, appObject);
            results.AddedLines.Add(limNew.LineItemMasterID);

            // we want the quantity of the line item to be returned after a new line is inserted
            if (limNew.LineItemCount() == 1
               && ((clsLineItem)limNew.LineItems[0]).ConfiguratorType != ConfiguratorTypes.ManualInvoiceLine)
            {
               // Only a single non-manual line copies its quantity up to the LineItemMaster; with
               // several lines the LineItemMaster quantity is left as it was.
               limNew.Quantity = ((clsLineItem)limNew.LineItems[0]).Quantity;
            }
         }


         // Now quantity changes should actually be happening since they are saved in the Quote not just the calling dialog.
         foreach (var tuple in changeQuantityLines)
         {
            // Lines that were skipped or rejected by a programming point are not found here, so
            // they are left out of the quantity pass.
            clsLineItemMaster limFound = quote.LineItemMasters.GetLineItemMaster(tuple.Item1);
            if (limFound != null)
            {
               limNew = limFound;
               bool changeQuantityLine = tuple.Item2;
               // A quantity of exactly 1 needs no change, since the saved-off old quantities are
               // all set to 1 below.
               if (limNew.Quantity != 1.0f)
               //make sure we change the quantity back to the view is consistent with the window shown
               {
                  // A cleared line whose first line item has no POLineItem is treated as having no
                  // order quantity. Because || stops early, that PO line is only read for lines that were
                  // cleared.
                  if (!changeQuantityLine || ((clsLineItem)limNew.LineItems[0]).POLineItem == null
                     || ((clsLineItem)limNew.LineItems[0]).POLineItem.OrderQty < 1)
                  {
                     //Create the dictionary for the Lines.
                     Dictionary<Guid, float> oldQuantities = limNew.SaveOffQuantities();
                     // The keys are copied first because changing dictionary values while going
                     // through its Keys collection throws in .NET Framework.
                     List<Guid> keys = new List<Guid>();
                     foreach (Guid key in oldQuantities.Keys)
                     {
                        keys.Add(key);
                     }
                     foreach (Guid key in keys)
                     {
                        // Every old quantity is given as 1 so runChangeQuantity sees a real change
                        // to the new quantity instead of reporting no change.
                        oldQuantities[key] = 1.0F;
                     }

                     // Was getting a no-change then the line changing because it wasn't being saved off.
                     runChangeQuantity(limNew, quote, oldQuantities,
                        limNew.Quantity, true, false, customerDiscount, false, calledFromPurchaseView, results,
                        appObject, programmingPoints);
                  }
               }
            }
         }

         // was the add canceled?
         if (addedAnyNewLines)
         {
            // clear the quote when we add our first line to a brand new quote.
            if (quote.FirstOrderDate == DateTime.MinValue && quote.Status != QuoteStatus.O45WASDelayed)
            {
               // Only on a brand new order; existing orders keep the numbers assigned above.
               quote.ResetLineItemMasterNumber();
            }

            // the insert or the addition of a return line or whatever item we think we are adding
            // we need to REDISPLAY THE QUOTE!!!! 
            if (insert || insertedAtLeastOneLine || appObject.AppConfig.InstallationLinesEnabled || 
               programmingPoints.RefreshQuote || appObject.AppConfig.DisplayCommentOnMaster)
            {
               // The programming point's refresh request is used up here, so it has to be set
               // again to force a later redisplay.
               programmingPoints.RefreshQuote = false;
               results.DisplayQuote = true;
            }
            // limNew is the last LineItemMaster found in the quantity pass, or the last item in
            // the batch if none were found there. Lines found in that pass are lines that were
            // added.
            results.LineToSelect = limNew.LineItemMasterID;

            results.QuoteSetDirty = true;
         }
         // False means nothing was added: the batch was empty, every item was already on the
         // quote, or programming points rejected them all. In that case none of the result flags
         // above are set.
         return addedAnyNewLines;
      }
   }
}
