/*
 * Converts between product configuration objects and quote line items, in both directions.
 * ProcessExtraLines takes a set's additional common lines and, for each one, draws, describes and
 * prices it, then builds a line item from its attributes, modifiers, discounts and promotions,
 * numbering lines through the caller's ref counters. Going the other way, LoadChildren and
 * ConvertLIToCommon rebuild common objects from stored PK-generated child lines. SetChildLineItems
 * pushes saved line-item state back onto the matching window groupings and narrows each child's
 * date window to the grouping's. The verify helpers throw on duplicate report-value names and on
 * missing or repeated PKGeneratedLineIDs, and they share instance state such as m_oConfigApp,
 * m_lLineRoomEdited and m_cAssignMeANumber with the rest of Convertor.
 */
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.PerformanceData;
using ZALDETIA.CommonLibrary.ProductGroups;
using ZALDETIA.CommonLibrary.Quotation;
using DorroTo.RenderControl.Primes;
using WeltaRia.Data;
using ZALDETIA.PKError;
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;

namespace WeltaRia.BusinessLogic
{
  public partial class Convertor
  {
  #region Product-To-Line
    // Builds one line item for each additional common line of a set, with its drawing,
    // descriptions, prices, discounts and promotions.
    private LineItemList ProcessExtraLines(
      CommonList customLines,
      ref int LineNumber,
      Guid ConfiguratorID,
      clsLineItemMaster oOldLIM,
      bool KeepOverRidePricing,
      ref int iOrder,
      Boolean respectLockSetting,
      int iLineLevel,
      bool KeepOverriddenCustomerPricing,
      BackgroundWorker worker,
      bool forConfiguratorPricing,
      bool setMinorLineNumber,
      AWindowGroup windowGroup)
    {

      // this is the collection that will be returned
      LineItemList li = new LineItemList();
      // These price accumulators are declared once, outside the loop, and are not reset per line;
      // whatever CalculatePrice leaves in unitExtraShipping and netOverrideBasePrice for one line
      // is the starting value for the next.
      float unitExtraShipping = 0,
            tempDealerStorePrice = 0;
      double netOverrideBasePrice = 0.0;
      PrimeContainer primeContainer = null;
      float extraLineBasePrice = 0, extraLineBaseAddOn = 0;
      float baseTotalPrice = 0;
      ArrayList drawingPrimes;
      clsLineItem lineItem;
      // Never assigned in this method, so FillLineItemPrice always receives 0 for the lock
      // override.
      float iLockOverride = 0;
      LineItemList result;
      // Result lines keep the order of customLines, one line item per common, unless cancellation
      // stops the loop early.
      foreach (MIREVELCommon vsa in customLines)
      {
        // A fresh list for each common, so each line's serialized drawing holds only its own prime
        // container.
        drawingPrimes = new ArrayList();
        // DrawMe fills vsa.oPC; the container is kept only when it has at least one prime or
        // layer, otherwise the drawing list stays empty and serializes as such.
        vsa.DrawMe();
        if (vsa.oPC.oPrimes.Count > 0 || vsa.oPC.oLayers.Count > 0)
        {
          primeContainer = vsa.oPC;
          // The drawing takes the whole window group's rotation, not a per-line angle.
          primeContainer.RotationAngle = windowGroup.RotationAngle;
          drawingPrimes.Add(primeContainer);
        }

        // Descriptions are skipped only when both conditions hold: this is background configurator
        // pricing and the app config asks to skip them; any ordinary conversion always generates
        // them.
        if (!forConfiguratorPricing || !windowGroup.ParadigmPlusAppConfig.SkipDescriptionsForBackgroundPricing)
        {
          // If HandleError accepts the exception, processing goes on with whatever descriptions
          // the common already has; if it returns false the original exception is rethrown and the
          // whole call fails.
          try
          {
            vsa.GenerateDescriptions();
          }
          catch (Exception ex)
          {
            // special handling required to swallow this error. Newer code is aware of the exception.
            if (!clsPKError.HandleError(ex))
            {
              throw;
            }
          }
        }

        // First of three cancellation checks; each returns the lines finished so far, and the line
        // being built is dropped, not added half-filled.
        if (worker != null && worker.CancellationPending)
        {
          result = li;
          return result;
        }

        try
        {
          // The timing record is written only when pricing returns without throwing and when the
          // config app, its RecordPerformanceData flag and the static recorder are all present.
          DateTime pricingStartTime = DateTime.Now;
          vsa.Pricing();
          if (m_oConfigApp != null && m_oConfigApp.RecordPerformanceData && AddPerformanceDataStatic.AddPerformanceDataObject != null)
            AddPerformanceDataStatic.AddPerformanceDataObject.InsertConfiguratorPerformanceRecordTimed(
                pricingStartTime,
                DateTime.Now,
                TimedInfoOperation.ConfiguratorProductPricingFromLineItemMaster,
                true,
                ConfiguratorTypes.Product,
                Windowset.GetIdentifierForWindowSetList(vsa.WindowSets),
                m_oConfigApp.ConfiguratorSessionID,
                m_bForCombinedProductSelectionAndDEC,
                windowGroup.DataAccess.CurrentBrandID
            );
        }
        catch (Exception ex)
        {
          if (!clsPKError.HandleError(ex))
          {
            throw;
          }
        }
        if (worker != null && worker.CancellationPending)
        {
          result = li;
          return result;
        }

        // Each common gets a new line item; PricingComplete is copied first so a failure handled
        // above is still visible on the line.
        lineItem = new clsLineItem();
        lineItem.PricingComplete = vsa.PricingComplete;

        // Same skip rule as the descriptions: the drawing and its hash are left unset only for
        // background pricing with the skip flag on.
        if (!forConfiguratorPricing || !windowGroup.ParadigmPlusAppConfig.SkipSaveDrawingsForBackgroundPricing)
        {
          String strDrawingPrimes = PrimeConverter.ConvertPrimeToString(drawingPrimes);
          lineItem.SerializedDrawingPrimes =
                PrimeConverter.ConvertStringToMemoryStream(
                    strDrawingPrimes);

          // The hash and its check digit come from the same serialized string that is stored, so
          // both always describe the saved drawing.
          int checkdigit;
          lineItem.UnitDrawingHashCode =
                DrawingHashing.GetHashCodeForDrawing(
                    strDrawingPrimes,
                    out checkdigit,
                    GetDrawingHashType(this.m_oConfigApp.AppConfig),
                    clsQuotation.GetQuoteHashTypeVersion(windowGroup.Quote)
                );

          lineItem.UnitDrawingHashCheckDigit = checkdigit;
        }

        if (vsa.ShortDescription != null)
          lineItem.Description = vsa.ShortDescription;

        // Broken-out descriptions are stored as XML; ConvertLIToCommon reads them back through
        // LoadSerialization.
        lineItem.DescriptionXML = clsBrokenOutDescriptionHelper.GetSerialization(vsa.BrokenOutDescriptions, true);

        // we currently have no way of dealing with these:
        lineItem.LeadTime = -1;
        // Both lead times are set to -1 on every generated line.
        lineItem.PurchasingLeadTime = -1;
        lineItem.Quantity = vsa.ExtraLineQuantity;

        lineItem.ProductCode = vsa.ProductCode;
        lineItem.PKGeneratedLineID = vsa.PKGeneratedLineID;
        lineItem.Series = vsa.Series;
        lineItem.UnitType = vsa.UnitType;
        lineItem.Family = vsa.Family;
        lineItem.EDIString = vsa.EDIString;
        // Categories are cut to 75 characters for Category1 and 50 for the others; an 80-character
        // Category1 keeps its first 75, and a null category leaves the line's default untouched.
        if (vsa.Category1 != null) lineItem.Category1 = vsa.Category1.Substring(0, Math.Min(vsa.Category1.Length, 75));
        if (vsa.Category2 != null) lineItem.Category2 = vsa.Category2.Substring(0, Math.Min(vsa.Category2.Length, 50));
        if (vsa.Category3 != null) lineItem.Category3 = vsa.Category3.Substring(0, Math.Min(vsa.Category3.Length, 50));
        if (vsa.Category4 != null) lineItem.Category4 = vsa.Category4.Substring(0, Math.Min(vsa.Category4.Length, 50));
        if (vsa.Category5 != null) lineItem.Category5 = vsa.Category5.Substring(0, Math.Min(vsa.Category5.Length, 50));
        lineItem.IsPKGenerated = true;
        lineItem.ShippingVolume = vsa.ShippingVolume;
        lineItem.Warehouse = vsa.WarehouseLocation;
        lineItem.SendToManufacturing = vsa.SendToManufacturing;
        lineItem.Weight = vsa.Weight;
        lineItem.POLineItem.Shippable = vsa.Shippable;
        lineItem.POLineItem.RapidResponseAllowed = vsa.RapidResponseAllowed;
        lineItem.POLineItem.RapidResponseReasonID = vsa.RapidResponseReasonId;
        lineItem.MaximumQty = vsa.MaximumQty;
        lineItem.POLineItem.RapidResponse = vsa.RapidResponse;
        lineItem.CategoryCode = vsa.CategoryCode;
        lineItem.LineColors = this.CopyToStringList(vsa.LineColors);
        lineItem.PackingCharge = vsa.PackingCharge;

        // Each dealer charge is copied only when the app config says PK sets it; otherwise the new
        // line item keeps its own default for that charge.
        if (windowGroup.ParadigmPlusAppConfig.PKSetsDealerShippingCharge)
          lineItem.DealerFreight = vsa.DealerShippingCharge;
        if (windowGroup.ParadigmPlusAppConfig.PKSetsDealerHandlingCharge)
          lineItem.DealerHandling = vsa.DealerHandlingCharge;
        if (windowGroup.ParadigmPlusAppConfig.PKSetsDealerMiscCharge)
          lineItem.DealerMisc = vsa.DealerMiscCharge;
        lineItem.SpecialOrderUnit = vsa.CustomProcess;
        // The special-order changes text is kept only when the web context shows the notes
        // question and the unit is special order; both must be true.
        if (BusinessLogicQandA.ContextShowsSpecialOrderNotesQuestion(windowGroup.WebContext))
        {
          if (lineItem.SpecialOrderUnit == true)
          {
            lineItem.SpecialOrderChangesDocument = vsa.CustomProcessComment;
          }
        }
        lineItem.SpecialOrderStatusID = vsa.SpecialOrderStatusID;
        // The original status records the value at build time so later edits to
        // SpecialOrderStatusID can be compared against it.
        lineItem.SpecialOrderStatusIDOriginal = lineItem.SpecialOrderStatusID;
        lineItem.PKNotes = vsa.PKNotes;
        lineItem.Installable = vsa.Installable;
        lineItem.OSMCount = vsa.OSMCount;
        lineItem.CustomerIsTaxable = vsa.CustomerTaxable;
        lineItem.DealerIsTaxable = vsa.DealerTaxable;
        lineItem.CustomerTaxableLocked = vsa.CustomerTaxableLocked;
        lineItem.DealerTaxableLocked = vsa.DealerTaxableLocked;
        lineItem.Commissionable = vsa.Commissionable;
        // Both branch IDs are looked up by name through GetShippingBranchID, manufacturing
        // included; SetChildLineItems maps them back with GetShippingBranchName.
        lineItem.ShippingBranchID = windowGroup.DataAccess.GetShippingBranchID(vsa.ShippingBranchName);
        lineItem.ManufacturingBranchID = windowGroup.DataAccess.GetShippingBranchID(vsa.ManufacturingBranchName);
        lineItem.InstallationCharge = vsa.InstallationCharge;
        lineItem.IsScreen = vsa.IsScreen;
        lineItem.IsDoor = vsa.IsDoor;
        lineItem.IsRemake = vsa.IsRemake;
        lineItem.OriginalOrderNumber = vsa.OriginalOrderNumber;
        lineItem.HasPKCustomSetupCharge = vsa.HasPKCustomSetupCharge;
        lineItem.BOMXML = vsa.BOMXML;
        // The special-order BOM is carried over only for special-order units; others keep the
        // line's default.
        if (lineItem.SpecialOrderUnit == true)
        {
          lineItem.SpecialOrderBOM = vsa.SpecialOrderBOM;
        }
        lineItem.Canceled = vsa.Cancelled;
        lineItem.CanHaveServiceCharge = vsa.CanHaveServiceCharge;
        lineItem.ServiceCharge = vsa.ServiceCharge;

        //setting up managed accessory information
        lineItem.IsManagedAccessory = vsa.IsManagedAccessory;
        lineItem.ManagedAccessoryCodeList = vsa.ManagedAccessoryCodeList;
        // A new list is built around the common's information list instead of assigning it
        // directly.
        lineItem.ManagedAccessoryInformationList = new LineItemManagedAccessoryInformationList(vsa.ManagedAccessoryInformationList);
        // Warranties are cloned, not shared; when the common has none, the line's default is kept.
        if (vsa.WarrantiesAssigned != null)
          lineItem.Warranties = vsa.WarrantiesAssigned.Clone();
        // ExtraFields slots 3 and 4 carry the common's extra fields and are read back by
        // SetChildLineItems; slots 8 and 9 hold the window count and glass count as text.
        lineItem.ExtraFields[3] = vsa.LineItemExtraField3;
        lineItem.ExtraFields[4] = vsa.LineItemExtraField4;

        lineItem.NeedsCustomColor = vsa.NeedsCustomColor; //we'll take what they gave us
        lineItem.CustomColorType = vsa.CustomColorType; //we'll take what they gave us
        lineItem.ExtraFields[9] = vsa.GlassCount.ToString();
        lineItem.ExtraFields[8] = vsa.Windows.Count.ToString();

        // The add-on is reset for each line and the base and dealer quote prices are converted to
        // float before CalculatePrice adjusts them.
        extraLineBaseAddOn = 0;
        extraLineBasePrice = Convert.ToSingle(vsa.BasePrice);
        tempDealerStorePrice = Convert.ToSingle(vsa.DealerQuotePrice);

        // dispatch further calculations to the common code
        CalculatePrice(ref extraLineBasePrice, ref extraLineBaseAddOn, ref unitExtraShipping, ref netOverrideBasePrice, vsa);

        // copy modifiers
        foreach (clsNameValueVisible modifier in vsa.PricingModifiers)
        {
          // Each modifier is cloned and its Custom and Override flags cleared on the copy only, so
          // the common's own modifiers are not changed.
          clsNameValueVisible item = (clsNameValueVisible)modifier.Clone();
          item.Custom = false;
          item.Override = false;
          lineItem.PricingModifiers.Add(item);
        }

        // copy discounts
        foreach (clsNameValueVisible modifier in vsa.Discounts)
        {
          clsNameValueVisible item = (clsNameValueVisible)modifier.Clone();
          item.Custom = false;
          item.Override = false;
          lineItem.Discounts.Add(item);
        }

        // copy discount codes
        foreach (DiscountCode dc in vsa.DiscountCodes)
        {
          DiscountCode copy = new DiscountCode();
          copy.ID = dc.ID;
          copy.Name = dc.Name;
          copy.AutoGenerated = dc.AutoGenerated;
          // the key is that we get the IDs
          foreach (string id in dc.GetPricingModifiers())
          {
            copy.AddPricingModifier(id);
          }
          lineItem.DiscountCodes.Add(copy);
        }

        // customer modifiers
        foreach (clsNameValueVisible modifier in vsa.CustomerPricingModifiers)
        {
          clsNameValueVisible item = (clsNameValueVisible)modifier.Clone();
          item.Custom = false;
          item.Override = false;
          lineItem.PricingModifiersCustomer.Add(item);
        }

        // When the room comment was edited on the common, its ID is recorded in m_lLineRoomEdited
        // for use elsewhere in Convertor.
        lineItem.Room = vsa.CommentRoomField;
        if (vsa.CommentRoomFieldEdited)
          m_lLineRoomEdited.Add(vsa.ID);

        // iOrder is a ref counter and advances for every line, whether or not the line gets a
        // number.
        lineItem.LineItemOrder = iOrder;
        iOrder++;
        // Numbering has three cases: a common that does not generate a number gets -1; with
        // setMinorLineNumber the line takes LineNumber and bumps it, so starting at 5 two lines
        // get 5 and 6 and the caller sees 7; otherwise the line gets the m_cAssignMeANumber
        // placeholder.
        if (!vsa.GenerateLineNumber)
          lineItem.Number = -1;
        else if (setMinorLineNumber)
        {
          lineItem.Number = LineNumber;
          LineNumber++;
        }
        else
          lineItem.Number = m_cAssignMeANumber;

        lineItem.LineLevel = iLineLevel;
        lineItem.LineItemID = vsa.ID;
        lineItem.ConfiguratorID = ConfiguratorID;
        lineItem.ConfiguratorType = ConfiguratorTypes.Product;
        // FillLineItemPrice combines the prices from CalculatePrice with the old line item master
        // and the keep, lock and override flags to set the line's final prices.
        FillLineItemPrice(lineItem,
                          extraLineBasePrice, extraLineBaseAddOn, unitExtraShipping,
                          oOldLIM, iLockOverride, KeepOverRidePricing, respectLockSetting,
                          tempDealerStorePrice, KeepOverriddenCustomerPricing, netOverrideBasePrice);

        baseTotalPrice = baseTotalPrice + extraLineBasePrice;

        //
        // tax on accessory
        //
        lineItem.Tax3 = vsa.Tax3;
        lineItem.Tax4 = vsa.Tax4;

        lineItem.ManufacturerFreight = vsa.ManufacturerFreight;

        if (worker != null && worker.CancellationPending)
        {
          result = li;
          return result;
        }

        // Read after numbering, so a line is treated as empty-numbered only when Number is exactly
        // 0, never for -1 or the placeholder.
        bool isEmptyNumber = lineItem.Number == 0;

        if (!forConfiguratorPricing || !windowGroup.ParadigmPlusAppConfig.SkipExtraDataXMLForBackgroundPricing)
        {
          // Generate the extra data after the line numbers are set because of entrapment pricing.
          String strSerializedXML = GenerateLineItemExtraData(vsa, isEmptyNumber, windowGroup.ParadigmPlusAppConfig);
          // Background configurator pricing stores the parsed ExtraData object; every other path
          // stores the raw XML string.
          if (forConfiguratorPricing)
            lineItem.ExtraDataClass = new ExtraData(strSerializedXML);
          else
            lineItem.ExtraData = strSerializedXML;
        }

        // Promotions are cloned so the line does not share promotion objects with the common.
        foreach (AppliedPromotion appliedPromotion in vsa.AppliedPromotions)
        {
          lineItem.AppliedPromotions.Add(appliedPromotion.Clone());
        }

        // A line is added only after every step succeeded and no cancellation was seen.
        li.Add(lineItem);
      }

      result = li;
      return result;
    }

    /// <summary>
    /// Returns true as soon as any grouping in the list is a custom process; an empty list gives
    /// false.
    /// </summary>
    private bool GetCustomProcessFlag(MullWindowGroupList oMGL)
    {
      bool tempGetCustomProcessFlag = false;
      foreach (AMullWindowGroup oMWG in oMGL)
      {
        if (oMWG.CommonDLL.CustomProcess)
        {
          tempGetCustomProcessFlag = true;
          break;
        }
      }

      return tempGetCustomProcessFlag;
    }

    /// <summary>
    /// Each PK-generated child of oLI is converted back into a common and added to the group's
    /// AdditionalLinesOriginal; every child, generated or not, is then passed to the other
    /// overload, which may match it to its own grouping.
    /// </summary>
    private void LoadChildren(AWindowGroup wg, AMullWindowGroup group, clsLineItem oLI, Boolean forCopy)
    {
      foreach (clsLineItem item in oLI.LineItems)
      {
        if (item.IsPKGenerated == true)
        {
          group.CommonDLL.AdditionalLinesOriginal.Add(ConvertLIToCommon(item, forCopy, wg.DataAccess));
        }
        LoadChildren(wg, item, forCopy);
      }

      // ForCopy is set after all children are loaded.
      group.CommonDLL.ForCopy = forCopy;
    }

    /// <summary>
    /// Searches the line-item tree for the first line that matches a window grouping by its ID or
    /// original ID.
    /// </summary>
    private void LoadChildren(AWindowGroup wg, clsLineItem oLI, Boolean forCopy)
    {
      AMullWindowGroup group = wg.FindWindowGrouping(oLI.LineItemID, oLI.OriginalLineItemID);
      // On a match, the group overload handles that line's children itself, so the search stops on
      // this branch; setting ForCopy again repeats what that overload already did.
      if (group != null)
      {
        LoadChildren(wg, group, oLI, forCopy);
        group.CommonDLL.ForCopy = forCopy;
        return;
      }

      // With no match, the children are searched, so groupings below an unmatched line are still
      // found.
      foreach (clsLineItem item in oLI.LineItems)
        LoadChildren(wg, item, forCopy);
    }

    /// <summary>
    /// Walks the whole child tree, copying saved line state onto each matching grouping's common
    /// object; recursion continues below every child, matched or not.
    /// </summary>
    private void SetChildLineItems(AWindowGroup wg, clsLineItem oLI, bool forCopy)
    {
      foreach (clsLineItem item in oLI.LineItems)
      {
        AMullWindowGroup oMWG = wg.FindWindowGrouping(item.LineItemID, item.OriginalLineItemID);
        if (oMWG != null)
        {
          oMWG.CommonDLL.SpecialOrderStatusID = item.SpecialOrderStatusID;
          oMWG.CommonDLL.PKNotes = item.PKNotes;
          // Some values come from the child item, while approval, completion, tax, commission,
          // install, door, screen, remake and room values come from the parent line oLI.
          oMWG.CommonDLL.CustomProcessComplete = oLI.SpecialOrderProcessComplete;
          oMWG.CommonDLL.CustomProcessApproved = oLI.SpecialOrderApproval;
          oMWG.CommonDLL.CustomProcess = item.SpecialOrderUnit;
          oMWG.CommonDLL.CustomProcessComment = item.SpecialOrderChangesDocument;
          oMWG.CommonDLL.CurrentCPDealerPrice = item.DealerPrice;
          oMWG.CommonDLL.CurrentCPDealerPriceOverride = item.OverrideDealerPrice;
          oMWG.CommonDLL.ManufacturingBranchName = wg.DataAccess.GetShippingBranchName(item.ManufacturingBranchID);
          oMWG.CommonDLL.ShippingBranchName = wg.DataAccess.GetShippingBranchName(item.ShippingBranchID);
          oMWG.CommonDLL.CustomerTaxable = oLI.CustomerIsTaxable;
          oMWG.CommonDLL.DealerTaxable = oLI.DealerIsTaxable;
          oMWG.CommonDLL.CustomerTaxableLocked = oLI.CustomerTaxableLocked;
          oMWG.CommonDLL.DealerTaxableLocked = oLI.DealerTaxableLocked;
          oMWG.CommonDLL.Commissionable = oLI.Commissionable;

          oMWG.CommonDLL.PKGeneratedLineID = item.PKGeneratedLineID;
          oMWG.CommonDLL.ForCopy = forCopy;

          // line item start and stop dates when adding special order
          if (oMWG.StartQuoteDate != DateTime.MinValue)
          {
            DateTime qtStartDate = oMWG.StartQuoteDate;
            DateTime ordStartDate = oMWG.StartOrderDate;
            DateTime shpstartDate = oMWG.StartShipDate;
            DateTime qtStopDate = oMWG.StopQuoteDate;
            DateTime ordStopDate = oMWG.StopOrderDate;
            DateTime shpStopDate = oMWG.StopShipDate;

            // Start dates can only move later: if the grouping starts on day 10 and the item on
            // day 5 or unset, the item becomes day 10; an item on day 12 stays. A grouping date of
            // MinValue leaves the item unchanged.
            if ((qtStartDate != DateTime.MinValue && (item.StartQuoteDate == DateTime.MinValue
                  || item.StartQuoteDate < qtStartDate)))
            {
              item.StartQuoteDate = qtStartDate;
            }

            if ((ordStartDate != DateTime.MinValue && (item.StartOrderDate == DateTime.MinValue
                  || item.StartOrderDate < ordStartDate)))
            {
              item.StartOrderDate = ordStartDate;
            }

            if ((shpstartDate != DateTime.MinValue && (item.StartShipDate == DateTime.MinValue
                  || item.StartShipDate < shpstartDate)))
            {
              item.StartShipDate = shpstartDate;
            }

            // Stop dates can only move earlier: an item stopping after the grouping, or with no
            // stop date, takes the grouping's stop; a grouping stop of MinValue leaves the item
            // unchanged.
            if (((qtStopDate != DateTime.MinValue && item.StopQuoteDate > qtStopDate)
                  || (item.StopQuoteDate == DateTime.MinValue && qtStopDate != DateTime.MinValue)))
            {
              item.StopQuoteDate = qtStopDate;
            }

            if (((ordStopDate != DateTime.MinValue && item.StopOrderDate > ordStopDate)
                  || (item.StopOrderDate == DateTime.MinValue && ordStopDate != DateTime.MinValue)))
            {
              item.StopOrderDate = ordStopDate;
            }

            if (((shpStopDate != DateTime.MinValue && item.StopShipDate > shpStopDate)
                  || (item.StopShipDate == DateTime.MinValue && shpStopDate != DateTime.MinValue)))
            {
              item.StopShipDate = shpStopDate;
            }
          }
          else {
            item.StartQuoteDate = DateTime.MinValue;
            item.StartOrderDate = DateTime.MinValue;
            item.StartShipDate = DateTime.MinValue;
            item.StopQuoteDate = DateTime.MinValue;
            item.StopOrderDate = DateTime.MinValue;
            item.StopShipDate = DateTime.MinValue;
          }

          oMWG.IsManagedAccessory = item.IsManagedAccessory;
          oMWG.ManagedAccessoryCode = item.ManagedAccessoryCode;
          oMWG.CommonDLL.ManagedAccessoryCodeList = item.ManagedAccessoryCodeList;
          oMWG.CommonDLL.IsManagedAccessory = item.IsManagedAccessory;
          oMWG.CommonDLL.ManagedAccessoryInformationList = item.ManagedAccessoryInformationList;
          oMWG.CommonDLL.LineItemExtraField3 = (String)item.ExtraFields[3];
          oMWG.CommonDLL.LineItemExtraField4 = (String)item.ExtraFields[4];
          oMWG.NeedsCustomColor = item.NeedsCustomColor;
          oMWG.CustomColorType = item.CustomColorType;
          oMWG.CommonDLL.NeedsCustomColor = item.NeedsCustomColor;
          oMWG.CommonDLL.CustomColorType = item.CustomColorType;

          oMWG.CommonDLL.Tax3 = Convert.ToSingle(item.Tax3);
          oMWG.CommonDLL.Tax4 = Convert.ToSingle(item.Tax4);

          // Rapid response values are copied only when the item has a PO line item.
          if (item.POLineItem != null)
          {
            oMWG.CommonDLL.RapidResponse = item.POLineItem.RapidResponse;
            oMWG.CommonDLL.RapidResponseReasonId = item.POLineItem.RapidResponseReasonID;
          }

          oMWG.CommonDLL.Installable = oLI.Installable;
          oMWG.CommonDLL.InstallationCharge = oLI.InstallationCharge;
          oMWG.CommonDLL.IsDoor = oLI.IsDoor;
          oMWG.CommonDLL.IsScreen = oLI.IsScreen;
          oMWG.CommonDLL.IsRemake = oLI.IsRemake;
          oMWG.CommonDLL.OriginalOrderNumber = oLI.OriginalOrderNumber;

          //Order Field Editor - New Fields Page
          oMWG.CommonDLL.CommentRoomField = oLI.Room;
          // A room value loaded from a saved line starts out as not edited.
          oMWG.CommonDLL.CommentRoomFieldEdited = false;

          oMWG.CommonDLL.HasPKCustomSetupCharge = oLI.HasPKCustomSetupCharge;
          oMWG.CommonDLL.PKCustomSetupChargeName = wg.ParadigmPlusAppConfig.PKCustomSetupChargeName;
          // Warranties are cloned, or set to null when the item has none.
          oMWG.CommonDLL.WarrantiesAssigned = (item.Warranties == null) ? null : item.Warranties.Clone();
          if (item.SpecialOrderUnit == true)
          {
            oMWG.CommonDLL.SpecialOrderBOM = item.SpecialOrderBOM;
          }
          oMWG.CommonDLL.Cancelled = oLI.Canceled;
          oMWG.CommonDLL.PKPreFinished = oLI.PKPreFinished;

          oMWG.CommonDLL.PricingComplete = item.PricingComplete;

          //Extended warranty
          oMWG.CommonDLL.PKExtendedInstallWarranty = oLI.PKExtendedInstallWarranty;
          oMWG.CommonDLL.SentToBackendSystem = oLI.SentToBackendSystem;
          oMWG.OnceSpecialOrderApproved = item.OnceSpecialOrderApproved;

        }

        SetChildLineItems(wg, item, forCopy);
      }
    }

    /// <summary>
    /// Rebuilds a common object from a stored PK-generated line, broadly reversing
    /// ProcessExtraLines: Quantity becomes ExtraLineQuantity, Description becomes ShortDescription,
    /// and performance ratings come from ExtraDataClass.
    /// </summary>
    private MIREVELCommon ConvertLIToCommon(clsLineItem li, Boolean forCopy, IDataAccess dataAccess)
    {
      // The data access layer supplies the new common object, which must be a MIREVELCommon or the
      // cast throws.
      MIREVELCommon oVSA = (MIREVELCommon)dataAccess.GetCommonObject();

      oVSA.AirInfiltration1 = li.ExtraDataClass.AirInfiltration1;
      oVSA.AirInfiltration2 = li.ExtraDataClass.AirInfiltration2;
      // Same truncation limits as ProcessExtraLines: 75 characters for Category1, 50 for the rest.
      if (li.Category1 != null) oVSA.Category1 = li.Category1.Substring(0, Math.Min(li.Category1.Length, 75));
      if (li.Category2 != null) oVSA.Category2 = li.Category2.Substring(0, Math.Min(li.Category2.Length, 50));
      if (li.Category3 != null) oVSA.Category3 = li.Category3.Substring(0, Math.Min(li.Category3.Length, 50));
      if (li.Category4 != null) oVSA.Category4 = li.Category4.Substring(0, Math.Min(li.Category4.Length, 50));
      if (li.Category5 != null) oVSA.Category5 = li.Category5.Substring(0, Math.Min(li.Category5.Length, 50));
      oVSA.CategoryCode = li.CategoryCode;
      // Discounts and pricing modifiers are cloned with Custom and Override cleared, the same way
      // ProcessExtraLines copies them.
      foreach (clsNameValueVisible modifier in li.Discounts)
      {
        clsNameValueVisible item = (clsNameValueVisible)modifier.Clone();
        item.Custom = false;
        item.Override = false;
        oVSA.Discounts.Add(item);
      }
      oVSA.DPRating = li.ExtraDataClass.DPrating;
      oVSA.ExtraLineQuantity = li.Quantity;
      oVSA.Family = li.Family;
      oVSA.ID = li.LineItemID;
      oVSA.LongConfigDescription = li.ExtraDataClass.LongConfigDesc;
      oVSA.LongDescription = li.ExtraDataClass.LongDescription;
      oVSA.OverallRO = li.ExtraDataClass.OverallRO;
      oVSA.OverAllUnitSize = li.ExtraDataClass.OverAllUnitSize;
      oVSA.PackingCharge = li.PackingCharge;
      oVSA.PKGeneratedLineID = li.PKGeneratedLineID;
      oVSA.CurrentCPDealerPrice = li.DealerPrice;
      oVSA.CurrentCPDealerPriceOverride = li.OverrideDealerPrice;

      //Order Line Editor - New Fields Page
      oVSA.CommentRoomField = li.Room;
      oVSA.CommentRoomFieldEdited = false;

      // The client stock unit is copied only when the m_NoClientStockUnits field is false.
      if (!m_NoClientStockUnits)
        oVSA.ClientStockUnitID = li.ClientSKUID;

      // copy modifiers
      foreach (clsNameValueVisible modifier in li.PricingModifiers)
      {
        clsNameValueVisible item = (clsNameValueVisible)modifier.Clone();
        item.Custom = false;
        item.Override = false;
        oVSA.PricingModifiers.Add(item);
      }

      oVSA.ProductCode = li.ProductCode;
      oVSA.Series = li.Series;
      oVSA.Shippable = li.POLineItem.Shippable;
      oVSA.ShippingVolume = li.ShippingVolume;
      oVSA.ShortConfigDescription = li.ExtraDataClass.ShortConfigDesc;
      oVSA.ShortDescription = li.Description;

      // Broken-out descriptions are loaded only from non-empty XML; otherwise the common keeps
      // whatever it started with.
      if (li.DescriptionXML != null && li.DescriptionXML.Length > 0)
        oVSA.BrokenOutDescriptions = clsBrokenOutDescriptionHelper.LoadSerialization(li.DescriptionXML);
      oVSA.SolarHeatGain = li.ExtraDataClass.SolarHeatGain;
      oVSA.SolarHeatGain2 = li.ExtraDataClass.SolarHeatGain2;
      oVSA.UnitType = li.UnitType;
      oVSA.UValue = li.ExtraDataClass.UValue;
      oVSA.UValue2 = li.ExtraDataClass.UValue2;
      oVSA.VisibleLightTransmittance = li.ExtraDataClass.VisibleLightTransmittance;
      oVSA.VisibleLightTransmittance2 = li.ExtraDataClass.VisibleLightTransmittance2;
      oVSA.WarehouseLocation = li.ExtraDataClass.WareHouseLocation;
      oVSA.MaximumQty = li.MaximumQty;
      oVSA.RapidResponseAllowed = li.POLineItem.RapidResponseAllowed;
      oVSA.RapidResponse = li.POLineItem.RapidResponse;
      oVSA.RapidResponseReasonId = li.POLineItem.RapidResponseReasonID;


      // Promotions are cloned into the common.
      foreach (AppliedPromotion appliedPromotion in li.AppliedPromotions)
      {
        oVSA.AppliedPromotions.Add(appliedPromotion.Clone());
      }

      oVSA.PricingComplete = li.PricingComplete;

      oVSA.SentToBackendSystem = li.SentToBackendSystem;
      oVSA.SharedCustomAppData = li.ExtraDataClass.SharedCustomAppData;
      oVSA.ForCopy = forCopy;

      //
      // include tax on accessory
      //
      oVSA.Tax3 = Convert.ToSingle(li.Tax3);
      oVSA.Tax4 = Convert.ToSingle(li.Tax4);
      return oVSA;
    }



    /// <summary>
    /// Each element is cast to String as it is copied; a non-string element throws
    /// InvalidCastException, and null elements are added as null.
    /// </summary>
    private List<String> CopyToStringList(ArrayList list)
    {
      List<String> lss = new List<string>();
      foreach (String s in list)
      {
        lss.Add(s);
      }

      return lss;
    }

    /// <summary>
    /// One dynamically filtered window set is enough to mark the master write-protected when it has
    /// no filtered sizes; otherwise UseablePermission is left as it was.
    /// </summary>
    private void VerifyProductGroupFiltering(AWindowGroup wg, clsLineItemMaster lim)
    {
      foreach (AWindowset window in wg.WindowSets)
      {
        if (window.FilterType == FilteringTypes.Dynamic)
        {
          lim.UseablePermission = UseablePermissions.WriteProtectedIfNoFilteredSizes;
          break;
        }
      }
    }

    /// <summary>
    /// Builds a new list with names normalized by removing spaces and lowercasing, keeping the
    /// input order; "Frame Color" and "framecolor" both become "framecolor", so the second one
    /// throws.
    /// </summary>
    private clsNameValueList VerifyNameValueList(clsNameValueList input)
    {
      clsNameValueList rValues = new clsNameValueList();
      Hashtable hash = new Hashtable();

      foreach (clsNameValue value in input)
      {
        String trimmed = value.Name.Replace(" ", "").ToLower();
        if (!hash.ContainsKey(trimmed))
        {
          hash.Add(trimmed, null);
          rValues.Add(new clsNameValue(trimmed, value.Value));
        }
        else
          throw new Exception("ReportValues on the windowgroup contains a duplicate entry of " + trimmed + "; no duplicates are allowed. This line cannot be added.");
      }

      return rValues;
    }

    //
    // PKGeneratedLineIDs (used for tracking details sheet lines via application profile)
    // need to be unique within a line item master.  We'll check them here, and output
    // any errors to make developers aware of the issue.
    //
    private void VerifyPKGeneratedLineID(clsLineItemMaster lim, ParadigmPlusAppConfig appConfig)
    {
      // When the config does not use these IDs nothing is checked; otherwise one dictionary is
      // shared by all top-level lines, so uniqueness covers the whole master.
      if (!appConfig.UsePKGeneratedLineID)
        return;

      Dictionary<String, Object> lPKGeneratedLineIDs = new Dictionary<string, Object>();
      foreach (clsLineItem li in lim.LineItems)
        VerifyPKGeneratedLineID(li, lPKGeneratedLineIDs);
    }

    /// <summary>
    /// Checks one line and then its children against the shared dictionary.
    /// </summary>
    private void VerifyPKGeneratedLineID(
      clsLineItem li,
      Dictionary<String, Object> dup)
    {
      // Only PK-generated lines need an ID, but the children of other lines are still checked.
      if (li.IsPKGenerated)
      {
        // Validate if the PKGeneratedLineID exists or not
        if ((li.PKGeneratedLineID == null) || (li.PKGeneratedLineID.Trim().Length == 0))
        {
          throw new Exception("ERROR - PKGeneratedLineID has not been set for line " + li.Number.ToString() +
            ". An ID is required for every PK generated line.");
        }

        // Validate if the PKGeneratedLineID is a duplicate or not
        if (!dup.ContainsKey(li.PKGeneratedLineID.ToLower()))
        {
          dup.Add(li.PKGeneratedLineID.ToLower(), null);
        }
        else
        {
          throw new Exception("ERROR - " + li.PKGeneratedLineID +
            " is a duplicate value. PKGeneratedLineID cannot be repeated inside the same line item master.");
        }
      }

      foreach (clsLineItem item in li.LineItems)
        VerifyPKGeneratedLineID(item, dup);
    }

    /// <summary>
    /// Calculate the dp ratings for the line Item based on the positive and negative values
    /// </summary>
    /// <param name="oLI"></param>
    /// <param name="common"></param>
    private void CalculateDPRatings(clsLineItem oLI, MIREVELCommon common)
    {
      // Both ratings start at 0 and are filled by the common through ref before being stored on
      // the line.
      float negDpScreen = 0f;
      float posDpScreen = 0f;
      common.CalculateDPRatings(ref negDpScreen, ref posDpScreen);
      oLI.DPNegative = negDpScreen;
      oLI.DPPositive = posDpScreen;
    }

    /// <summary>
    /// Uses the first window set with a positive TokenID; if there is none, 0 is passed to
    /// GetTokenNodeName.
    /// </summary>
    private String TranslateToken(AWindowGroup oWG, IDataAccess oDA)
    {
      int newToken = 0;
      foreach (AWindowset oWS in oWG.WindowSets)
      {
        if (oWS.TokenID > 0)
        {
          newToken = oWS.TokenID;
          break;
        }
      }

      return oDA.GetTokenNodeName(newToken);
    }
    #endregion
  }
}
