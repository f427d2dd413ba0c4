/*
 * Turns one window grouping and its tree of mull window groups into line items on a line item
 * master. Each group gets one line; its discrete products become extra lines, its child groups are
 * processed recursively under it, and its additional lines are attached last. When an older line
 * item master is passed in, line IDs, the PO line item ID and zero quantities are carried over
 * from it. The ref counters for line number and item order are shared by the whole recursion, so
 * numbering runs across every level in the order groups are visited. A background worker can
 * cancel at several checkpoints, and the method then simply returns, leaving any lines already
 * added in place.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using System.Xml;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.PerformanceData;
using ZALDETIA.CommonLibrary.Quotation;
using DorroTo.RenderControl.Primes;
using WeltaRia.Data;
using WeltaRia.Log;
using ZALDETIA.PKError;
using ZALDETIA.User;
using System.Configuration;

using ItemType = System.Int32;

namespace WeltaRia.BusinessLogic
{
    public partial class Convertor
    {
        /// <summary>
        /// Builds the line for oMWG, adds it under oParentLine or to oLIM, then adds discrete
        /// product lines, child groups and additional lines. LineNumber and iOrder advance for
        /// every line made here and in the recursion. minimalStepsForBOMGeneration skips drawing,
        /// descriptions, pricing, cost and most field copying. forceNewID gives the group a fresh
        /// GUID and sets ChangedMWGIDs.
        /// </summary>
        private void ProcessWindowGrouping(AWindowGroup oWG, AMullWindowGroup oMWG, clsLineItemMaster oLIM, ref int LineNumber, 
            System.Guid ConfiguratorID, clsLineItemMaster oOldLIM, bool KeepOverRidePricing,
            bool bAnyUnitsHaveCustomProcess, clsLineItem oParentLine, ref int iOrder, 
            bool respectLockSetting, int iLineLevel, bool KeepOverriddenCustomerPricing, bool RunPricingScripts,
            bool minimalStepsForBOMGeneration, bool DoDrawingAndDescriptions,
            bool forceNewID, ref bool ChangedMWGIDs, bool CalculatePKLimitations,
            BackgroundWorker worker, bool forConfiguratorPricing, bool setMinorLineNumber, bool includeLeadTimes)
        {
            // Stays empty in minimal mode; it is only filled and serialized inside the non-minimal
            // branches.
            ArrayList Primes = new ArrayList();
            DateTime startTime;

            // All pricing values start at zero and stay zero in minimal mode, where CalculatePrice
            // and FillLineItemPrice are never called.
            float price, priceModifier, cost, dealerMarkup, overridenExtraPrice, customerBasePrice;
            double customerMarkup;
            price = 0;
            priceModifier = 0;
            cost = 0;
            dealerMarkup = 0;
            overridenExtraPrice = 0;
            customerBasePrice = 0;
            customerMarkup = 0;
            clsLineItem oLineOld = null;

            bool changedMWGID = false;
            // Finds the earlier line with this group's ID, but only when an older master with at
            // least one line exists.
            if (oOldLIM != null && oOldLIM.LineItems.Count > 0 && oMWG != null)
                oLineOld = FindLineByID(new LineItemList(oOldLIM.LineItems), oMWG.ID);

            // The group gets a new GUID when forced, or when the config keeps mulled and unmulled
            // groups apart and the matched old line has a different unit type. Either way,
            // children are also forced to new IDs through changedMWGID.
            if (forceNewID || (oLineOld != null && oWG.ParadigmPlusAppConfig != null &&
                oWG.ParadigmPlusAppConfig.DoNotSyncMWGsWithMullsAndWithoutMulls &&
                oLineOld.UnitType != oMWG.CommonDLL.UnitType))
            {
                ChangedMWGIDs = true;
                oMWG.ID = Guid.NewGuid();
                changedMWGID = true;
            }
            else if (oLineOld == null && oWG.ParadigmPlusAppConfig != null &&
                oWG.ParadigmPlusAppConfig.DoNotSyncMWGsWithMullsAndWithoutMulls)
            {
                // No old line matched under that config flag. This group keeps its ID, but its
                // children are still forced to new IDs.
                changedMWGID = true;
            }

            // Drawing, descriptions and pricing scripts are skipped when only BOM data is needed.
            if (!minimalStepsForBOMGeneration)
            {
                // Draws the wrapping and common units only when drawings are wanted and the app
                // config asks for it during grouping.
                if (DoDrawingAndDescriptions && oWG.ParadigmPlusAppConfig.DrawMullWindowGroupsWhenProcessingWindowGroupings)
                {
                    oMWG.WrappingDLL.DrawMe();
                    oMWG.CommonDLL.DrawMe();
                }

                // The prime containers are collected after drawing so they reflect it. They are
                // serialized into the line further down.
                Primes = oMWG.GetPrimeContainers();

                // Every container takes the window grouping's rotation, so child groups share the
                // top grouping's angle.
                foreach (PrimeContainer pc in Primes)
                {
                    pc.RotationAngle = oWG.RotationAngle;
                }

                if (DoDrawingAndDescriptions)
                {
                    // During background configurator pricing, descriptions are skipped if the
                    // config says so. Otherwise they are generated.
                    if (!forConfiguratorPricing || !oWG.ParadigmPlusAppConfig.SkipDescriptionsForBackgroundPricing)
                    {
                        try
                        {
                            // The elapsed time is only recorded when performance recording is on
                            // and a recorder object exists.
                            startTime = DateTime.Now;
                            oMWG.CommonDLL.GenerateDescriptions();
                            if (m_oConfigApp != null && m_oConfigApp.RecordPerformanceData && AddPerformanceDataStatic.AddPerformanceDataObject != null)
                                AddPerformanceDataStatic.AddPerformanceDataObject.InsertConfiguratorPerformanceRecordTimed(startTime, 
                                    System.DateTime.Now, TimedInfoOperation.MultiUnitConfiguratorLineGrab_GenerateDescriptions, 
                                    true, ConfiguratorTypes.MultiUnitConfigurator, 
                                    Windowset.GetIdentifierForWindowSetList(oWG.WindowSets), m_oConfigApp.ConfiguratorSessionID,
                                    m_bForCombinedProductSelectionAndDEC,
                                    oMWG.DataAccess.CurrentBrandID);

                        }
                        catch (Exception oError)
                        {
                            // HandleError decides whether the error is absorbed. When it returns
                            // false the exception propagates out of this method.
                            if (!clsPKError.HandleError(oError))
                                throw;
                        }

                        // A cancel here returns before a line is created, so nothing is added for
                        // this group or its children.
                        if (worker != null && worker.CancellationPending)
                        {
                            return;
                        }
                    }
                }

                // Pricing scripts run before the line is built, so the prices, modifiers and
                // PricingComplete read below come from this run.
                if (RunPricingScripts)
                {
                    try
                    {
                        startTime = DateTime.Now;
                        // Exceptions go through the same HandleError rule used for descriptions.
                        oMWG.CommonDLL.Pricing();
                        if (m_oConfigApp != null && m_oConfigApp.RecordPerformanceData && AddPerformanceDataStatic.AddPerformanceDataObject != null)
                            AddPerformanceDataStatic.AddPerformanceDataObject.InsertConfiguratorPerformanceRecordTimed(startTime, 
                                System.DateTime.Now, TimedInfoOperation.MultiUnitConfiguratorLineGrab_RunPricingScripts, 
                                true, ConfiguratorTypes.MultiUnitConfigurator,
                                Windowset.GetIdentifierForWindowSetList(oWG.WindowSets), m_oConfigApp.ConfiguratorSessionID,
                                m_bForCombinedProductSelectionAndDEC, oWG.DataAccess.CurrentBrandID);
                    }
                    catch (Exception oError)
                    {
                        if (!clsPKError.HandleError(oError))
                            throw;
                    }

                    if (worker != null && worker.CancellationPending)
                    {
                        return;
                    }
                }
            }

            // The new line is built here and only attached to the master or parent further down,
            // after its fields and prices are filled.
            clsLineItem newLine = new clsLineItem();
            // PricingComplete and the shared custom app data are copied even in minimal mode.
            newLine.PricingComplete = oMWG.CommonDLL.PricingComplete;
            newLine.ExtraDataClass.SharedCustomAppData = oMWG.CommonDLL.SharedCustomAppData;

            if (!minimalStepsForBOMGeneration)
            {
                // Drawing data is saved unless background pricing is set to skip it.
                if (!forConfiguratorPricing || !oWG.ParadigmPlusAppConfig.SkipSaveDrawingsForBackgroundPricing)
                {
                    int CheckDigit;
                    // The primes are serialized to a string once. The same string feeds the stored
                    // stream and the hash, so the hash matches the saved drawing.
                    string DrawingData = PrimeConverter.ConvertPrimeToString(Primes);
                    newLine.SerializedDrawingPrimes = PrimeConverter.ConvertStringToMemoryStream(DrawingData);
                    // The hash type comes from the app config and the hash version from the quote.
                    // The check digit is returned through the out parameter.
                    newLine.UnitDrawingHashCode = DrawingHashing.GetHashCodeForDrawing(DrawingData, out CheckDigit,
                        GetDrawingHashType(oWG.ParadigmPlusAppConfig),
                        clsQuotation.GetQuoteHashTypeVersion(oWG.Quote));
                    newLine.UnitDrawingHashCheckDigit = CheckDigit;
                }

                // A null short description leaves the line's default description untouched.
                if (oMWG.CommonDLL.ShortDescription != null)
                    newLine.Description = oMWG.CommonDLL.ShortDescription;

                newLine.DescriptionXML = clsBrokenOutDescriptionHelper.GetSerialization(oMWG.CommonDLL.BrokenOutDescriptions, true);

                // Limitations are computed and serialized unless background pricing skips them.
                // CalculatePKLimitations is passed through.
                if (!forConfiguratorPricing || !oWG.ParadigmPlusAppConfig.SkipLimitationsForBackgroundPricing)
                {
                    newLine.Limitations = Limitations.GetSerialization(oMWG.CalcAllLimitations(true, CalculatePKLimitations));
                }
            }

            // A cancel here also returns before the line is attached.
            if (worker != null && worker.CancellationPending)
            {
                return;
            }

            // Quantity comes from the window grouping, so every group in the tree gets the
            // grouping's quantity.
            newLine.Quantity = oWG.Quantity;

            if (oLineOld != null)
            {
                // A line that previously had quantity zero stays at zero even if the grouping's
                // quantity is higher.
                if (oLineOld.Quantity == 0.0f)
                {
                    newLine.Quantity = 0.0f;
                }
            }

            newLine.FrameHeight = oMWG.CommonDLL.GetHeight();
            newLine.FrameWidth = oMWG.CommonDLL.GetWidth();
            newLine.EDIString = oMWG.CommonDLL.EDIString;

            newLine.ProductCode = oMWG.CommonDLL.ProductCode;
            newLine.PKGeneratedLineID = oMWG.CommonDLL.PKGeneratedLineID;

            newLine.Series = oMWG.CommonDLL.Series;
            newLine.UnitType = oMWG.CommonDLL.UnitType;
            newLine.Family = oMWG.CommonDLL.Family;

            // Categories are cut to the first 75 characters for Category1 and 50 for the others.
            // For example, a 60-character Category2 keeps its first 50 characters. Null categories
            // are left unset.
            if (oMWG.CommonDLL.Category1 != null)
                newLine.Category1 = oMWG.CommonDLL.Category1.Substring(0, Math.Min(oMWG.CommonDLL.Category1.Length, 75));
            if (oMWG.CommonDLL.Category2 != null)
                newLine.Category2 = oMWG.CommonDLL.Category2.Substring(0, Math.Min(oMWG.CommonDLL.Category2.Length, 50));
            if (oMWG.CommonDLL.Category3 != null)
                newLine.Category3 = oMWG.CommonDLL.Category3.Substring(0, Math.Min(oMWG.CommonDLL.Category3.Length, 50));
            if (oMWG.CommonDLL.Category4 != null)
                newLine.Category4 = oMWG.CommonDLL.Category4.Substring(0, Math.Min(oMWG.CommonDLL.Category4.Length, 50));
            if (oMWG.CommonDLL.Category5 != null)
                newLine.Category5 = oMWG.CommonDLL.Category5.Substring(0, Math.Min(oMWG.CommonDLL.Category5.Length, 50));

            newLine.ShippingVolume = oMWG.CommonDLL.ShippingVolume;
            newLine.Warehouse = oMWG.CommonDLL.WarehouseLocation;
            newLine.SendToManufacturing = oMWG.CommonDLL.SendToManufacturing;
            newLine.Weight = oMWG.CommonDLL.Weight;

            if (oLineOld != null)
            {
                // Preserve the POLineItemID if it exists
                if (oLineOld.POLineItem != null)
                {
                    // Carries the old PO line item ID over so the rebuilt line stays linked to the
                    // same PO line.
                    newLine.POLineItem.POLineItemID = oLineOld.POLineItem.POLineItemID;
                }
            }
            newLine.POLineItem.Shippable = oMWG.CommonDLL.Shippable;
            newLine.POLineItem.RapidResponseAllowed = oMWG.CommonDLL.RapidResponseAllowed;
            newLine.POLineItem.RapidResponseReasonID = oMWG.CommonDLL.RapidResponseReasonId;
            newLine.MaximumQty = oMWG.CommonDLL.MaximumQty;
            newLine.PKNotes = oMWG.CommonDLL.PKNotes;
            newLine.Installable = oMWG.CommonDLL.Installable;

            newLine.OSMCount = oMWG.CommonDLL.OSMCount;
            newLine.InstallationCharge = oMWG.CommonDLL.InstallationCharge;
            newLine.IsScreen = oMWG.CommonDLL.IsScreen;
            newLine.IsDoor = oMWG.CommonDLL.IsDoor;
            newLine.IsRemake = oMWG.CommonDLL.IsRemake;

            newLine.OriginalOrderNumber = oMWG.CommonDLL.OriginalOrderNumber;
            newLine.HasPKCustomSetupCharge = oMWG.CommonDLL.HasPKCustomSetupCharge;
            newLine.BOMXML = oMWG.CommonDLL.BOMXML;

            // Charges, ratings, taxability, branches and special order data are filled only
            // outside minimal mode.
            if (!minimalStepsForBOMGeneration)
            {
                newLine.CanHaveServiceCharge = oMWG.CommonDLL.CanHaveServiceCharge;
                newLine.ServiceCharge = oMWG.CommonDLL.ServiceCharge;
                newLine.POLineItem.RapidResponse = oMWG.CommonDLL.RapidResponse;
                // DP ratings are written onto the line from the common unit only when the config
                // enables them.
                if (oWG.ParadigmPlusAppConfig.CalculateDPRatings)
                {
                    CalculateDPRatings(newLine, oMWG.CommonDLL);
                }

                // This cancel point also comes before the line is attached.
                if (worker != null && worker.CancellationPending)
                {
                    return;
                }

                newLine.CategoryCode = oMWG.CommonDLL.CategoryCode;

                newLine.LineColors = CopyToStringList(oMWG.CommonDLL.LineColors);

                newLine.PackingCharge = oMWG.CommonDLL.PackingCharge;

                // Setting dealer costs only if the PK app says to do so.
                // For general case of using the modifier, withh to configurator
                // none will be set, but will get set with the individual PK apps that
                // need dealer costs
                if (oWG.ParadigmPlusAppConfig.PKSetsDealerShippingCharge)
                    newLine.DealerFreight = oMWG.CommonDLL.DealerShippingCharge;
                if (oWG.ParadigmPlusAppConfig.PKSetsDealerHandlingCharge)
                    newLine.DealerHandling = oMWG.CommonDLL.DealerHandlingCharge;
                if (oWG.ParadigmPlusAppConfig.PKSetsDealerMiscCharge)
                    newLine.DealerMisc = oMWG.CommonDLL.DealerMiscCharge;

                // The special order flag comes from the caller for the whole grouping, not from
                // this group's own unit data.
                newLine.SpecialOrderUnit = bAnyUnitsHaveCustomProcess;

                // The custom process comment is stored only for special order lines, and only when
                // the web context shows the special order notes question.
                if (BusinessLogicQandA.ContextShowsSpecialOrderNotesQuestion(oWG.WebContext) && newLine.SpecialOrderUnit)
                   {
                    newLine.SpecialOrderChangesDocument = oMWG.CommonDLL.CustomProcessComment;
                   }

                newLine.SpecialOrderStatusID = oMWG.CommonDLL.SpecialOrderStatusID;
                // Keeps a copy of the starting status so later changes can be compared against it.
                newLine.SpecialOrderStatusIDOriginal = newLine.SpecialOrderStatusID;

                newLine.PKNotes = oMWG.CommonDLL.PKNotes;
                newLine.Installable = oMWG.CommonDLL.Installable;
                newLine.OSMCount = oMWG.CommonDLL.OSMCount;
                newLine.InstallationCharge = oMWG.CommonDLL.InstallationCharge;
                newLine.IsScreen = oMWG.CommonDLL.IsScreen;
                newLine.IsDoor = oMWG.CommonDLL.IsDoor;
                newLine.HasPKCustomSetupCharge = oMWG.CommonDLL.HasPKCustomSetupCharge;

                newLine.CustomerIsTaxable = oMWG.CommonDLL.CustomerTaxable;
                newLine.DealerIsTaxable = oMWG.CommonDLL.DealerTaxable;
                newLine.CustomerTaxableLocked = oMWG.CommonDLL.CustomerTaxableLocked;
                newLine.DealerTaxableLocked = oMWG.CommonDLL.DealerTaxableLocked;
                newLine.Commissionable = oMWG.CommonDLL.Commissionable;

                // Both branch IDs are resolved by name through the same GetShippingBranchID
                // lookup.
                newLine.ShippingBranchID = oWG.DataAccess.GetShippingBranchID(oMWG.CommonDLL.ShippingBranchName);
                newLine.ManufacturingBranchID = oWG.DataAccess.GetShippingBranchID(oMWG.CommonDLL.ManufacturingBranchName);
                // The special order BOM is copied only for special order lines.
                if (newLine.SpecialOrderUnit)
                {
                    newLine.SpecialOrderBOM = oMWG.CommonDLL.SpecialOrderBOM;
                }

                newLine.Canceled = oMWG.CommonDLL.Cancelled;

                newLine.PKPreFinished = oMWG.CommonDLL.PKPreFinished;

                newLine.RoughOpeningHeight = oMWG.CommonDLL.ROHeight;
                newLine.RoughOpeningWidth = oMWG.CommonDLL.ROWidth;
                newLine.PKExtendedInstallWarranty = oMWG.CommonDLL.PKExtendedInstallWarranty;
            }

            if (!minimalStepsForBOMGeneration)
            {
                newLine.CanHaveServiceCharge = oMWG.CommonDLL.CanHaveServiceCharge;
                newLine.ServiceCharge = oMWG.CommonDLL.ServiceCharge;

                // ExtraFields slot 9 holds the glass count and slot 8 the number of windows, both
                // as strings.
                newLine.ExtraFields[9] = oMWG.CommonDLL.GlassCount.ToString();

                newLine.ExtraFields[8] = oMWG.CommonDLL.Windows.Count.ToString();

                // get component pricing information
                price = System.Convert.ToSingle(oMWG.CommonDLL.BasePrice);
                // The base price and dealer quote price are converted to float. CalculatePrice
                // then adjusts price, the modifier, the overridden extra price and the customer
                // markup by ref.
                dealerMarkup = System.Convert.ToSingle(oMWG.CommonDLL.DealerQuotePrice);
                CalculatePrice(ref price, ref priceModifier, ref overridenExtraPrice, ref customerMarkup, oMWG.CommonDLL);

                // Each list on the line is cleared and refilled from clones. The Custom and
                // Override flags are cleared on every clone before it is added.
                newLine.PricingModifiers.Clear();
                foreach (clsNameValueVisible item in oMWG.CommonDLL.PricingModifiers)
                {
                    clsNameValueVisible CurrentItem = (clsNameValueVisible)item.Clone();

                    CurrentItem.Custom = false;
                    CurrentItem.Override = false;
                    newLine.PricingModifiers.Add(CurrentItem);
                }
                newLine.PricingModifiersCustomer.Clear();
                foreach (clsNameValueVisible item in oMWG.CommonDLL.CustomerPricingModifiers)
                {
                    clsNameValueVisible CurrentItem = (clsNameValueVisible)item.Clone();

                    CurrentItem.Custom = false;
                    CurrentItem.Override = false;
                    newLine.PricingModifiersCustomer.Add(CurrentItem);
                }

                // The discountable amount is the sum of all mod values. For example, mods of 10
                // and 5.5 give 15.5. With no mods it stays 0.
                newLine.CustomerDiscountableAmount = 0;
                foreach (clsNameValueVisible oNV in oMWG.CommonDLL.CustomerDiscountableAmountMods)
                {
                    newLine.CustomerDiscountableAmount += System.Convert.ToSingle(oNV.Value);
                }
                
                newLine.Discounts.Clear();
                // Items are enumerated as object and cast. Any item that is not a
                // clsNameValueVisible throws an InvalidCastException here.
                foreach (object item in oMWG.CommonDLL.Discounts)
                {
                    clsNameValueVisible CurrentItem = (clsNameValueVisible)((clsNameValueVisible) item).Clone();

                    CurrentItem.Custom = false;
                    CurrentItem.Override = false;
                    newLine.Discounts.Add(CurrentItem);
                }

                newLine.CostMods.Clear();
                foreach (clsNameValueVisible item in oMWG.CommonDLL.CostModifiers)
                {
                    clsNameValueVisible CurrentItem = (clsNameValueVisible)item.Clone();

                    CurrentItem.Custom = false;
                    CurrentItem.Override = false;
                    newLine.CostMods.Add(CurrentItem);
                }

                foreach (DiscountCode item in oMWG.CommonDLL.DiscountCodes)
                {
                    DiscountCode OneDisCode = new DiscountCode();
                    OneDisCode.ID = item.ID;
                    OneDisCode.Name = item.Name;
                    OneDisCode.AutoGenerated = item.AutoGenerated;
                    // The modifiers are put into a list first, and the new code is filled from
                    // that list.
                    System.Collections.Generic.List<string> mods = System.Linq.Enumerable.ToList(item.GetPricingModifiers());
                    foreach (string mod in mods)
                    {
                        OneDisCode.AddPricingModifier(mod);
                    }
                    newLine.DiscountCodes.Add(OneDisCode);
                }

                newLine.Room = oMWG.CommonDLL.CommentRoomField;

                // Records the group ID when the room text was edited.
                if (oMWG.CommonDLL.CommentRoomFieldEdited)
                    m_lLineRoomEdited.Add(oMWG.ID);

                newLine.AppliedPromotions.Clear();
                foreach (AppliedPromotion ap in oMWG.CommonDLL.AppliedPromotions)
                {
                    newLine.AppliedPromotions.Add(ap.Clone());
                }
            }

            // Item order is taken from the shared counter and then advanced. Discrete lines and
            // child groups continue from the next value.
            newLine.LineItemOrder = iOrder;
            iOrder++;


            // With setMinorLineNumber the shared LineNumber is used and advanced. Otherwise the
            // line gets the m_cAssignMeANumber marker. Groups that do not generate a number get
            // -1.
            if (oMWG.CommonDLL.GenerateLineNumber)
            {
                if (setMinorLineNumber)
                {
                    newLine.Number = LineNumber;
                    LineNumber++;
                }
                else
                {
                    newLine.Number = m_cAssignMeANumber;
                }
            }
            else
            {
                newLine.Number = -1;
            }
            // The line ID is the group's ID, which may have just been replaced with a new GUID
            // above.
            newLine.LineItemID = oMWG.ID;
            newLine.ConfiguratorID = ConfiguratorID;

            newLine.ConfiguratorType = ConfiguratorTypes.MultiUnitConfigurator;

            if (!minimalStepsForBOMGeneration)
            {
                // Cost is computed only when the config enables it and the user's security XML is
                // non-empty and grants "CalculateCost". Otherwise cost stays 0.
                if (oWG.ParadigmPlusAppConfig.CalculateCost)
                {
                    if (worker != null && worker.CancellationPending)
                    {
                        return;
                    }

                    if ((oWG.DataAccess.UserObject != null) &&
                        (oWG.DataAccess.UserObject.SecurityXML != null) &&
                        (oWG.DataAccess.UserObject.SecurityXML.Length > 0)
                    )
                    {
                        if (UserSecurityParser.ValidateSecurity(oWG.DataAccess.UserObject.SecurityXML, "CalculateCost"))
                        {
                            cost = CalculateCost(oMWG, oWG.ParadigmPlusAppConfig.CenterpointConnectionString, oWG.ParadigmPlusAppConfig.CalculateCostAssembly, oWG.ParadigmPlusAppConfig.CalculateCostClass);
                        }
                    }
                }

                if (worker != null && worker.CancellationPending)
                {
                    return;
                }

                // FillLineItemPrice uses the old master and the keep-override and lock flags to
                // decide how the computed prices land on the line.
                FillLineItemPrice(newLine, price, priceModifier, overridenExtraPrice,
                    oOldLIM, cost, KeepOverRidePricing, respectLockSetting,
                    dealerMarkup, KeepOverriddenCustomerPricing, customerMarkup);

                customerBasePrice += price;

                // sum all of the extra tax's
                newLine.Tax3 = System.Math.Round(oMWG.CommonDLL.Tax3, 6, MidpointRounding.AwayFromZero);
                // Both taxes are rounded to 6 decimals, and midpoints round away from zero rather
                // than to even.
                newLine.Tax4 = System.Math.Round(oMWG.CommonDLL.Tax4, 6, MidpointRounding.AwayFromZero);

                newLine.ManufacturerFreight = oMWG.CommonDLL.ManufacturerFreight;

                // Only a line whose assigned number is exactly 0 counts as system generated. The
                // marker and -1 do not.
                bool systemGeneratedLine = newLine.Number == 0;
                // In background pricing the extra data is parsed into a new ExtraDataClass.
                // Otherwise it is stored as a raw string. Either way it is skipped when the config
                // says so.
                if (!forConfiguratorPricing || !oWG.ParadigmPlusAppConfig.SkipExtraDataXMLForBackgroundPricing)
                {
                    string extraData = GenerateLineItemExtraData(oMWG, systemGeneratedLine);
                    if (forConfiguratorPricing)
                    {
                        newLine.ExtraDataClass = new CommonLibrary.ExtraData(extraData);
                    }
                    else
                    {
                        newLine.ExtraData = extraData;
                    }
                }
            }

            newLine.LineLevel = iLineLevel;
            // Lead times are -1 when they are not requested or in minimal mode.
            newLine.LeadTime = (includeLeadTimes && !minimalStepsForBOMGeneration) ? oMWG.LeadTime : -1;
            newLine.PurchasingLeadTime = (includeLeadTimes && !minimalStepsForBOMGeneration) ? oMWG.PurchasingLeadTime : -1;

            // A line with a parent is nested in the parent's LineItems. A top-level line goes to
            // the master.
            if(oParentLine != null)
                oParentLine.LineItems.Add(newLine);
            else
                oLIM.AddLineItem(newLine);
            // From here on a cancel leaves this line attached, but its discrete, child and
            // additional lines are missing.
            if (worker != null && worker.CancellationPending)
            {
                return;
            }
            
            // Products
            int MinorLineNumber = oMWG.LineNumber + 1;   // Start of minor line numbers
            int Count = 0;
            #region Discrete
            // Each discrete product becomes a Configurator-type line, added straight to the master
            // at this group's level.
            foreach (DiscreteProduct oDiscreteProduct in oMWG.CommonDLL.DiscreteItems)
            {
                clsLineItem newExtraLine = new clsLineItem();

                if (oOldLIM != null)
                {
                    // With preserved minor numbers, the line reuses the ID of the first old
                    // Configurator line with the same product code whose ID is not already in the
                    // new master.
                    if (oWG.ParadigmPlusAppConfig.PreserveMinorLineNumbers)
                    {
                        foreach (clsLineItem li in oOldLIM.LineItems)
                        {
                            if (li.ConfiguratorType == ConfiguratorTypes.Configurator)
                            {
                                if (li.ProductCode == oDiscreteProduct.ProductCode)
                                {
                                    bool alreadyPulled = false;
                                    // Scans every line built so far, so one old ID is never handed
                                    // to two discrete lines.
                                    foreach (clsLineItem li2 in oLIM.LineItems)
                                    {
                                        if (li2.LineItemID == li.LineItemID)
                                        {
                                            alreadyPulled = true;
                                            break;
                                        }
                                    }
                                    // Already used, so the search moves on to the next old line.
                                    if (alreadyPulled)
                                        continue;
                                    newExtraLine.LineItemID = li.LineItemID;
                                    break;
                                }
                            }
                        }
                    }
                    else
                    {
                        // Without preservation, IDs are matched by position. The third discrete
                        // item (Count 2) takes the ID of the third Configurator line in the old
                        // master. If there are fewer, it keeps its default ID.
                        int countIndex = 0;
                        foreach (clsLineItem li in oOldLIM.LineItems)
                        {
                            if (li.ConfiguratorType == ConfiguratorTypes.Configurator)
                            {
                                if (Count == countIndex)
                                {
                                    newExtraLine.LineItemID = li.LineItemID;
                                    break;
                                }
                                countIndex++;
                            }
                        }
                    }
                }

                // The number comes from MinorLineNumber, but the shared LineNumber is still
                // advanced once per discrete line.
                if (setMinorLineNumber)
                {
                    newExtraLine.Number = MinorLineNumber;
                    LineNumber++;
                }
                else
                {
                    newExtraLine.Number = m_cAssignMeANumber;
                }
                newExtraLine.ProductCode = oDiscreteProduct.ProductCode;
                newExtraLine.ConfiguratorID = oDiscreteProduct.ConfiguratorID;
                newExtraLine.LineItemQuantity = oDiscreteProduct.LineItemQTY;

                newExtraLine.ConfiguratorType = ConfiguratorTypes.Configurator;

                newExtraLine.IsPKGenerated = true;

                // Both branches compute the same thing: per-unit quantity times the grouping
                // quantity. For example, 2 per unit times 3 groupings gives 6.
                if (oOldLIM != null)
                {
                    newExtraLine.Quantity = oDiscreteProduct.Qty*(float) oWG.Quantity;
                }
                else
                {
                    newExtraLine.Quantity = oDiscreteProduct.Qty*(float) oWG.Quantity;
                }

                newExtraLine.CalculatePrice = oDiscreteProduct.CalculatePrice;
                newExtraLine.UpdateLine = true;
                newExtraLine.LineLevel = iLineLevel;
                newExtraLine.LineItemOrder = iOrder;
                iOrder++;

                // Discrete lines go to the master, not under this group's line.
                oLIM.AddLineItem(newExtraLine);
                Count++;
                MinorLineNumber++;
            }
            #endregion

            if (!minimalStepsForBOMGeneration)
            {
                // Group dates are applied only when product group dates are enabled. Otherwise all
                // six dates are cleared to MinValue.
                if (oWG.ParadigmPlusAppConfig.UseProductGroupDates)
                {
                    //Update the Dates..
                    DateTime startQuoteDate = oMWG.StartQuoteDate;
                    DateTime startOrderDate = oMWG.StartOrderDate;
                    DateTime startShipDate = oMWG.StartShipDate;
                    DateTime stopQuoteDate = oMWG.StopQuoteDate;
                    DateTime stopOrderDate = oMWG.StopOrderDate;
                    DateTime stopShipDate = oMWG.StopShipDate;
                
                    // DateTime.MinValue means "no date". A start date is replaced only when the
                    // group has one and the line's own date is unset or earlier, so the later
                    // start wins. A stop date is taken when the line has none or a later one.
                    if (startQuoteDate != DateTime.MinValue && 
                       (newLine.StartQuoteDate == DateTime.MinValue || newLine.StartQuoteDate < startQuoteDate)) newLine.StartQuoteDate = startQuoteDate;                                      
                    if (startOrderDate != DateTime.MinValue && 
                       (newLine.StartOrderDate == DateTime.MinValue || newLine.StartOrderDate < startOrderDate)) newLine.StartOrderDate = startOrderDate;
                    if (startShipDate != DateTime.MinValue && 
                        (newLine.StartShipDate == DateTime.MinValue || newLine.StartShipDate < startShipDate)) newLine.StartShipDate = startShipDate;                                               
                    // A stop date on the line later than the group's is pulled back to the
                    // group's, so the earlier stop wins.
                    if (stopQuoteDate != DateTime.MinValue && 
                        (newLine.StopQuoteDate > stopQuoteDate || 
                        (newLine.StopQuoteDate == DateTime.MinValue && stopQuoteDate != DateTime.MinValue))) newLine.StopQuoteDate = stopQuoteDate;                                                                   
                    if (stopOrderDate != DateTime.MinValue && 
                        (newLine.StopOrderDate > stopOrderDate || 
                        (newLine.StopOrderDate == DateTime.MinValue && stopOrderDate != DateTime.MinValue))) newLine.StopOrderDate = stopOrderDate;                                                                   
                    if (stopShipDate != DateTime.MinValue && 
                        (newLine.StopShipDate > stopShipDate || 
                        (newLine.StopShipDate == DateTime.MinValue && stopShipDate != DateTime.MinValue))) newLine.StopShipDate = stopShipDate;                                                                   
                }
                else
                {
                    newLine.StartQuoteDate = DateTime.MinValue;
                    newLine.StartOrderDate = DateTime.MinValue;
                    newLine.StartShipDate = DateTime.MinValue;
                    newLine.StopQuoteDate = DateTime.MinValue;
                    newLine.StopOrderDate = DateTime.MinValue;
                    newLine.StopShipDate = DateTime.MinValue;
                }

                // The managed accessory information is wrapped in a new list object for the line.
                newLine.ManagedAccessoryInformationList = new LineItemManagedAccessoryInformationList(oMWG.CommonDLL.ManagedAccessoryInformationList);

                newLine.ManagedAccessoryCodeList = oMWG.CommonDLL.ManagedAccessoryCodeList;
                // The line counts as a managed accessory if either the common unit or the group
                // says so.
                newLine.IsManagedAccessory = oMWG.CommonDLL.IsManagedAccessory || oMWG.IsManagedAccessory;

                // this should only be set if there is no list
                // needed for the AutoEntry unit type
                if (newLine.ManagedAccessoryCodeList.Count == 0 && oMWG.ManagedAccessoryCode.Length > 0)
                {
                    // The group's own code is used only when the copied list is empty and the code
                    // is non-empty.
                    newLine.ManagedAccessoryCodeList.Add(oMWG.ManagedAccessoryCode);
                }

                // CS0612 is suppressed around these members, which are marked obsolete. Warranties
                // are cloned only when assigned.
                if (oMWG.CommonDLL.WarrantiesAssigned != null)
                {
#pragma warning disable CS0612
                    newLine.Warranties = oMWG.CommonDLL.WarrantiesAssigned.Clone();
#pragma warning restore CS0612
                }
#pragma warning disable CS0612
                // ExtraFields slots 3 and 4 come straight from the matching common unit fields.
                newLine.ExtraFields[3] = oMWG.CommonDLL.LineItemExtraField3;
                newLine.ExtraFields[4] = oMWG.CommonDLL.LineItemExtraField4;
#pragma warning restore CS0612
                newLine.NeedsCustomColor = oMWG.CommonDLL.NeedsCustomColor;
                newLine.CustomColorType = oMWG.CommonDLL.CustomColorType;
            }

            // mull/walls
            iLineLevel++;

            // Children are processed one level deeper with this line as their parent. They share
            // the window grouping and the ref counters, and they are forced to new IDs when
            // changedMWGID is set.
            foreach (AMullWindowGroup oChildMWG in oMWG.Children)
            {
                // use global WG for any fields being set during processing
                ProcessWindowGrouping(oWG, oChildMWG, oLIM, ref LineNumber, ConfiguratorID,
                    oOldLIM, KeepOverRidePricing,
                    bAnyUnitsHaveCustomProcess,
                    newLine, ref iOrder, respectLockSetting, iLineLevel, KeepOverriddenCustomerPricing,
                    RunPricingScripts, minimalStepsForBOMGeneration, DoDrawingAndDescriptions,
                    changedMWGID, ref ChangedMWGIDs, CalculatePKLimitations, worker, 
                    forConfiguratorPricing, setMinorLineNumber, includeLeadTimes);
                // A cancel between children leaves the remaining children unprocessed.
                if (worker != null && worker.CancellationPending)
                {
                    return;
                }
            }

                // Additional lines go under this group's line. They are built with the incremented
                // level and continue the shared counters after all children.
                newLine.LineItems.AddRange(ProcessExtraLines(oMWG.CommonDLL.AdditionalLines, ref LineNumber, ConfiguratorID, oOldLIM, KeepOverRidePricing, 
                                                                  ref iOrder, respectLockSetting, iLineLevel, KeepOverriddenCustomerPricing, worker,
                                                                  forConfiguratorPricing, setMinorLineNumber, oWG));
        }

        /// <summary>
        /// Copies each window's custom unit type from the extra data XML onto the group's window at
        /// the same position. Null or empty extra data changes nothing.
        /// </summary>
        private void SyncCustomUnitType(AMullWindowGroup w, string ExtraData)
        {
            if (ExtraData != null && ExtraData.Length > 0)
            {
                XmlDocument extraDoc = new XmlDocument();
                // With no resolver, external DTDs and entities referenced by the XML are not
                // fetched while loading.
                extraDoc.XmlResolver = null;
                extraDoc.LoadXml(ExtraData);
                // Only a "windows" element directly under the root is read. If it is missing,
                // nothing is changed.
                XmlNode topNode = extraDoc.DocumentElement.SelectSingleNode("windows");
                if (topNode != null)
                {
                    int index = 0;
                    // The index advances for every child node, even those without the element, so
                    // the XML position stays aligned with the window list.
                    foreach (XmlNode WindowNode in topNode.ChildNodes)
                    {
                        XmlNode CustomUnitTypeNode = WindowNode.SelectSingleNode("customunittype");
                        if (CustomUnitTypeNode != null)
                        {
                            string value = CustomUnitTypeNode.InnerText;
                            // XML entries beyond the number of windows are ignored.
                            if (index < w.Windows.Count)
                            {
                                w.Windows[index].CustomUnitType = value;
                            }
                        }
                        index++;
                    }

                }
            }
        }
        /// <summary>
        /// Posts only when a log is attached, verbose debugging is on and the message is non-empty.
        /// </summary>
        private void WriteVerboseDebugMessage(string message)
        {
            if (CallerVerboseDebugLog != null && VerboseDebugging && !string.IsNullOrEmpty(message))
            {
                CallerVerboseDebugLog.PostMessage(message);
            }
        }

        /// <summary>
        /// Gets the standard window group object from data access. When verbose debugging is on, it
        /// wires that object's debug output to this class's log.
        /// </summary>
        private object GetWindowGroup(IDataAccess dataAccess)
        {
            object returnValue = dataAccess.GetWindowGroupStandardObject();
            // The cast assumes the object is an AWindowGroup and throws an InvalidCastException if
            // it is not. Without verbose debugging, no cast happens.
            if (VerboseDebugging)
            {
                ((AWindowGroup)returnValue).WriteVerboseDebugMessage = WriteVerboseDebugMessage;
                ((AWindowGroup)returnValue).VerboseDebugging = true;
            }
            return returnValue;
        }
    }
}
