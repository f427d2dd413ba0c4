/*
 * Turns a mull window group tree into quote line items. For each group it may draw the group,
 * generate descriptions and run the pricing scripts. It then copies the group's attributes,
 * pricing modifiers, discounts, cost and extra data onto a new line item and attaches that line
 * under a parent line or the line item master. It adds one minor line per discrete product and
 * recurses into child groups before appending extra lines. LineNumber, iOrder and ChangedMWGIDs
 * are passed by ref, so numbering, ordering and the ID-change flag carry across the recursion. The
 * worker's cancellation is checked between the costly stages, and a cancelled run returns early
 * with whatever lines were already attached. SyncCustomUnitType copies custom unit type text from
 * extra-data XML onto windows by position, and GetWindowGroup builds a window group with optional
 * verbose logging.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data.SqlClient;
using System.Security.Cryptography;
using System.Text.RegularExpressions;
using System.Xml;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.PerformanceData;
using ZALDETIA.CommonLibrary.Quotation;
using DorroTo.RenderControl.Primes;
using DorroTo.RenderControl.Primes.EventArguments;
using WeltaRia.Data;
using WeltaRia.Log;
using WeltaRia.WebCommon.Encryption.Hash;
using WeltaRia.WebCommon.BOMGenerationSettings;
using ZALDETIA.PKError;
using ZALDETIA.User;
using ZALDETIA.CommonLibrary.Enumerators;
using ZALDETIA.CommonLibrary.Configurator;
using System.Linq;
using WeltaRia.Data.Configurator;
using DorroTo.RenderControl;
using ZALDETIA.CommonLibrary.PKCore.Enums;
using ZALDETIA.CommonLibrary.ExtraData;
using static ZALDETIA.CommonLibrary.Enumerators.QuoteEnums;
using ZALDETIA.ItemMaster;
using ZALDETIA.CommonLibrary.ErrorHandling;
using ZALDETIA.CommonLibrary.Behavior.Enums;
using WeltaRia.Pricing.Classes;
using WeltaRia.Pricing;
using WeltaRia.Configurator.Data;
using ZALDETIA.Pricing;
using ZALDETIA.CommonLibrary.ParadigmPlus;

namespace WeltaRia
{
    public partial class Convertor
    {
        /// <summary>
        /// Builds the line for oMWG and then, recursively, the lines for its children. oOldLIM is
        /// the previous conversion's master, and it is used only to carry over IDs, PO line IDs and
        /// a zero quantity. ForBOMGeneration skips drawing, descriptions, pricing and most
        /// pricing-related fields. forConfiguratorPricing combines with the Skip* settings on
        /// oWG.ParadigmPlusAppConfig to leave out descriptions, drawings, limitations and extra
        /// data. When oParentLine is null the line goes into oLIM; otherwise it goes into the
        /// parent's LineItems.
        /// </summary>
        private void ProcessWindowGrouping(AWindowGroup oWG, AMullWindowGroup oMWG, clsLineItemMaster oLIM, ref int LineNumber, Guid ConfiguratorID, clsLineItemMaster oOldLIM, clsUser UserObject, ParadigmPlusAppConfig AppConfig, bool KeepOverRidePricing, bool bAnyUnitsHaveCustomProcess, clsLineItem oParentLine, ref int iOrder, bool respectLockSetting, int iLineLevel, bool KeepOverriddenCustomerPricing, bool RunPricingScripts, bool ForBOMGeneration, bool DoDrawingAndDescriptions, bool forceNewID, ref bool ChangedMWGIDs, bool CalculatePKLimitations, BackgroundWorker worker, bool forConfiguratorPricing)
        {

            // This stays an empty list when ForBOMGeneration is true, because GetPrimeContainers
            // is then never called.
            System.Collections.ArrayList oContainers = new System.Collections.ArrayList();
            DateTime Time;
            // These price accumulators are filled by CalculatePrice through ref and handed to
            // FillLineItemPrice. They keep their zero values when ForBOMGeneration is true.
            float fBasePrice = 0;
            float fTotalPrice = 0;
            float fCOGS = 0;
            float fDealerPrice = 0;
            float fCustomerPrice = 0;
            double fCustomerDiscountableAmount = 0;
            float fCost = 0;
            // This is the previous line with the same ID as this group, if one exists. It drives
            // quantity preservation, PO line ID reuse and the unit type comparison below.
            ZALDETIA.CommonLibrary.Quotation.clsLineItem oOldLine = null;

            // The lookup runs only when an old master exists, has lines and a group was supplied,
            // so oOldLine stays null for a first conversion.
            if (((clsLineItemMaster)oOldLIM) != null)
            {
                if (oOldLIM.LineItems.Count > 0)
                {
                    if (((AMullWindowGroup)oMWG) != null)
                    {
                        oOldLine = this.FindLineByID(new LineItemList(oOldLIM.LineItems), oMWG.ID);
                    }
                }
            }

            // This flag is passed to every child as its forceNewID. If this group gets a new ID,
            // each descendant is therefore given a new ID as well.
            bool doNotSyncMWGsWithMulls = false;
            // A new ID is generated when it is forced, or when the sync setting is on and the old
            // line's unit type differs from the group's current one. For example, if the old line
            // has one unit type and the group now reports another, the group receives a new Guid
            // and ChangedMWGIDs becomes true.
            if (forceNewID || (oOldLine != null && this.oAppConfig != null && oAppConfig.DoNotSyncMWGsWithMullsAndWithoutMulls && oOldLine.UnitType != oMWG.CommonDLL.UnitType))
            {
                // ChangedMWGIDs is only ever set to true here, never reset, so after the whole
                // recursion it reports whether any group in the tree changed ID.
                ChangedMWGIDs = true;
                oMWG.ID = Guid.NewGuid();
                doNotSyncMWGsWithMulls = true;
            }
            else if (oOldLine == null && this.oAppConfig != null && oAppConfig.DoNotSyncMWGsWithMullsAndWithoutMulls)
            {
                // With the setting on and no matching old line, this group keeps its ID, but its
                // children are still forced to new ones.
                doNotSyncMWGsWithMulls = true;
            }

            if (!ForBOMGeneration)
            {
                if (DoDrawingAndDescriptions)
                {
                    if (AppConfig.DrawMullWindowGroupsWhenProcessingWindowGroupings)
                    {
                        // The wrapping part is drawn before the common part, and both are drawn
                        // before the prime containers are collected, so the containers reflect the
                        // fresh drawing.
                        oMWG.WrappingDLL.DrawMe();
                        oMWG.CommonDLL.DrawMe();
                    }
                }
                // The window group's rotation is copied onto every container before they are
                // serialized further down, so the saved drawing carries the group's orientation.
                oContainers = oMWG.GetPrimeContainers();
                foreach (DorroTo.RenderControl.Primes.PrimeContainer Container in oContainers)
                {
                    Container.RotationAngle = oWG.RotationAngle;
                }
                if (DoDrawingAndDescriptions)
                {
                    // Descriptions are skipped only when both conditions hold: this is background
                    // configurator pricing and the settings ask to skip them.
                    if (!forConfiguratorPricing || !oWG.ParadigmPlusAppConfig.SkipDescriptionsForBackgroundPricing)
                    {
                        #region Generate Description
                        try
                        {
                            // The start time is taken before the call so the performance record
                            // covers the description generation alone.
                            Time = DateTime.Now;
                            oMWG.CommonDLL.GenerateDescriptions();

                            // A performance record is written only when recording is enabled and a
                            // static recording object has been registered.
                            if (m_oConfigApp != null && m_oConfigApp.RecordPerformanceData && ZALDETIA.CommonLibrary.PerformanceData.AddPerformanceDataStatic.AddPerformanceDataObject != null)
                            {
                                ZALDETIA.CommonLibrary.PerformanceData.AddPerformanceDataStatic.AddPerformanceDataObject.InsertConfiguratorPerformanceRecordTimed(Time, DateTime.Now, ZALDETIA.CommonLibrary.PerformanceData.TimedInfoOperation.ConfiguratorConvertorGenerateDescriptions, true, ConfiguratorTypes.Paradigm, Windowset.GetIdentifierForWindowSetList(oWG.WindowSets), m_oConfigApp.ConfiguratorSessionID, m_bForCombinedProductSelectionAndDEC, oMWG.DataAccess.CurrentBrandID);
                            }
                        }
                        catch (Exception Ex)
                        {
                            // A failure is shown to the user and the conversion continues, so the
                            // line is still built with whatever descriptions exist.
                            clsPKError Err = new clsPKError();
                            Err.DisplayError(Ex);
                        }
                        // A cancellation here returns before any line has been created, so nothing
                        // is added for this group.
                        if (worker != null)
                        {
                            if (worker.CancellationPending)
                            {
                                return;
                            }
                        }
                        #endregion
                    }
                }

                if (RunPricingScripts)
                {
                    #region Pricing
                    try
                    {
                        Time = DateTime.Now;
                        // The pricing scripts fill BasePrice, the modifiers, the discounts and the
                        // other values that are read into the line further down.
                        oMWG.CommonDLL.Pricing();
                        if (m_oConfigApp != null && m_oConfigApp.RecordPerformanceData && ZALDETIA.CommonLibrary.PerformanceData.AddPerformanceDataStatic.AddPerformanceDataObject != null)
                        {
                            ZALDETIA.CommonLibrary.PerformanceData.AddPerformanceDataStatic.AddPerformanceDataObject.InsertConfiguratorPerformanceRecordTimed(Time, DateTime.Now, ZALDETIA.CommonLibrary.PerformanceData.TimedInfoOperation.ConfiguratorConvertorPricing, true, ConfiguratorTypes.Paradigm, Windowset.GetIdentifierForWindowSetList(oWG.WindowSets), m_oConfigApp.ConfiguratorSessionID, m_bForCombinedProductSelectionAndDEC, oWG.DataAccess.CurrentBrandID);
                        }
                    }
                    catch (Exception Ex)
                    {
                        // As with descriptions, a pricing error is displayed and processing goes
                        // on with whatever pricing state the group is left in.
                        clsPKError Err = new clsPKError();
                        Err.DisplayError(Ex);
                    }
                    if (worker != null)
                    {
                        if (worker.CancellationPending)
                        {
                            return;
                        }
                    }
                    #endregion
                }
            }

            #region Edit Line Items
            // A new line object is built on every conversion; only IDs and the zero quantity are
            // taken from the old line.
            clsLineItem oLine = new clsLineItem();

            // Pricing completion and the shared custom app data are copied even for BOM
            // generation.
            oLine.PricingComplete = oMWG.CommonDLL.PricingComplete;
	    // A new ExtraData object is assigned to ExtraDataClass later on during background pricing,
	    // and a value placed here may not carry over to it.
	    oLine.ExtraDataClass.SharedCustomAppData = oMWG.CommonDLL.SharedCustomAppData;
            if (!ForBOMGeneration)
            {
                // The drawing is saved unless background pricing is running and the settings ask
                // to skip saved drawings.
                if (!forConfiguratorPricing || !oWG.ParadigmPlusAppConfig.SkipSaveDrawingsForBackgroundPricing)
                {
                    //This is the particular window group's drawing
                    string str = DorroTo.RenderControl.Primes.PrimeConverter.ConvertPrimeToString(oContainers);
                    // The same serialized string is both stored and hashed, so the stored hash and
                    // check digit describe exactly the saved drawing.
                    oLine.SerializedDrawingPrimes = DorroTo.RenderControl.Primes.PrimeConverter.ConvertStringToMemoryStream(str);
                    oLine.UnitDrawingHashCode = DorroTo.RenderControl.Primes.DrawingHashing.GetHashCodeForDrawing(str, out int unitDrawingHashCheckDigit, m_eHashProvider);
                    oLine.UnitDrawingHashCheckDigit = unitDrawingHashCheckDigit;
                }
                // A null ShortDescription leaves the new line's default description in place.
                if (oMWG.CommonDLL.ShortDescription != null)
                {
                    oLine.Description = oMWG.CommonDLL.ShortDescription;
                }
                oLine.DescriptionXML = clsBrokenOutDescriptionHelper.GetSerialization(oMWG.CommonDLL.BrokenOutDescriptions, true);

                if (!forConfiguratorPricing || !oWG.ParadigmPlusAppConfig.SkipLimitationsForBackgroundPricing)
                {
                    // Limitations are computed over the whole group, with the PK limitations
                    // included only when CalculatePKLimitations is true.
                    oLine.Limitations = Limitations.GetSerialization(oMWG.CalcAllLimitations(true, CalculatePKLimitations));
                }
            }
            // The line is not yet attached to any master or parent, so a cancellation here leaves
            // no partial line behind.
            if (worker != null)
            {
                if (worker.CancellationPending)
                {
                    return;
                }
            }
            // Both lead times start at -1 on every conversion.
            oLine.LeadTime = -1;
            oLine.PurchasingLeadTime = -1;
            // The quantity comes from the window group, but a previous line with quantity 0 keeps
            // 0. For example, an old quantity of 0 with a group quantity of 3 still gives 0.
            oLine.Quantity = oWG.Quantity;
            if (((clsLineItem)oOldLine) != null)
            {
                if (oOldLine.Quantity == 0)
                {
                    oLine.Quantity = 0;
                }
            }
            oLine.FrameHeight = oMWG.CommonDLL.GetHeight();
            oLine.FrameWidth = oMWG.CommonDLL.GetWidth();
            oLine.EDIString = oMWG.CommonDLL.EDIString;
            oLine.ProductCode = oMWG.CommonDLL.ProductCode;
            oLine.PKGeneratedLineID = oMWG.CommonDLL.PKGeneratedLineID;
            oLine.Series = oMWG.CommonDLL.Series;
            oLine.UnitType = oMWG.CommonDLL.UnitType;
            oLine.Family = oMWG.CommonDLL.Family;
            // Each category is cut to a maximum length: 75 characters for Category1 and 50 for the
            // others. For example, an 80-character Category1 keeps its first 75 characters, while
            // a 30-character one is unchanged. Null categories are left as they are.
            if (oMWG.CommonDLL.Category1 != null)
            {
                oLine.Category1 = oMWG.CommonDLL.Category1.Substring(0, Math.Min(oMWG.CommonDLL.Category1.Length, 75));
            }
            if (oMWG.CommonDLL.Category2 != null)
            {
                oLine.Category2 = oMWG.CommonDLL.Category2.Substring(0, Math.Min(oMWG.CommonDLL.Category2.Length, 50));
            }
            if (oMWG.CommonDLL.Category3 != null)
            {
                oLine.Category3 = oMWG.CommonDLL.Category3.Substring(0, Math.Min(oMWG.CommonDLL.Category3.Length, 50));
            }
            if (oMWG.CommonDLL.Category4 != null)
            {
                oLine.Category4 = oMWG.CommonDLL.Category4.Substring(0, Math.Min(oMWG.CommonDLL.Category4.Length, 50));
            }
            if (oMWG.CommonDLL.Category5 != null)
            {
                oLine.Category5 = oMWG.CommonDLL.Category5.Substring(0, Math.Min(oMWG.CommonDLL.Category5.Length, 50));
            }
            oLine.ShippingVolume = oMWG.CommonDLL.ShippingVolume;
            oLine.Warehouse = oMWG.CommonDLL.WarehouseLocation;
            oLine.SendToManufacturing = oMWG.CommonDLL.SendToManufacturing;
            oLine.Weight = oMWG.CommonDLL.Weight;
            // The PO line item ID is reused from the old line so the new line stays tied to the
            // same PO line record. The new line's POLineItem is written to directly, without a
            // null check.
            if (((clsLineItem)oOldLine) != null)
            {
                if (oOldLine.POLineItem != null)
                {
                    oLine.POLineItem.POLineItemID = oOldLine.POLineItem.POLineItemID;
                }
            }
            oLine.POLineItem.Shippable = oMWG.CommonDLL.Shippable;
            oLine.POLineItem.RapidResponseAllowed = oMWG.CommonDLL.RapidResponseAllowed;
            oLine.POLineItem.RapidResponseReasonID = oMWG.CommonDLL.RapidResponseReasonId;
            oLine.MaximumQty = oMWG.CommonDLL.MaximumQty;
            oLine.PKNotes = oMWG.CommonDLL.PKNotes;
            oLine.Installable = oMWG.CommonDLL.Installable;
            oLine.OSMCount = oMWG.CommonDLL.OSMCount;
            oLine.InstallationCharge = oMWG.CommonDLL.InstallationCharge;
            oLine.IsScreen = oMWG.CommonDLL.IsScreen;
            oLine.IsDoor = oMWG.CommonDLL.IsDoor;
            oLine.IsRemake = oMWG.CommonDLL.IsRemake;
            oLine.OriginalOrderNumber = oMWG.CommonDLL.OriginalOrderNumber;
            oLine.HasPKCustomSetupCharge = oMWG.CommonDLL.HasPKCustomSetupCharge;
            oLine.BOMXML = oMWG.CommonDLL.BOMXML;

            // The fields from here on are copied only when the line is not being built for BOM
            // generation.
            if (!ForBOMGeneration)
            {
                oLine.CanHaveServiceCharge = oMWG.CommonDLL.CanHaveServiceCharge;
                oLine.ServiceCharge = oMWG.CommonDLL.ServiceCharge;
                oLine.POLineItem.RapidResponse = oMWG.CommonDLL.RapidResponse;
                if (AppConfig.CalculateDPRatings)
                {
                    // DP ratings are calculated from the common part onto the line only when the
                    // configuration asks for them.
                    this.CalculateDPRatings(oLine, oMWG.CommonDLL);
                }
                if (worker != null)
                {
                    if (worker.CancellationPending)
                    {
                        return;
                    }
                }
                oLine.CategoryCode = oMWG.CommonDLL.CategoryCode;
                oLine.LineColors = CopyToStringList(oMWG.CommonDLL.LineColors);
                oLine.PackingCharge = oMWG.CommonDLL.PackingCharge;
                // Dealer freight, handling and misc charges are taken from the group only when the
                // matching PKSets* setting is on; otherwise they keep their default values.
                if (AppConfig.PKSetsDealerShippingCharge)
                {
                    oLine.DealerFreight = oMWG.CommonDLL.DealerShippingCharge;
                }
                if (AppConfig.PKSetsDealerHandlingCharge)
                {
                    oLine.DealerHandling = oMWG.CommonDLL.DealerHandlingCharge;
                }
                if (AppConfig.PKSetsDealerMiscCharge)
                {
                    oLine.DealerMisc = oMWG.CommonDLL.DealerMiscCharge;
                }
                // The special-order flag comes from the caller's parameter and applies alike to
                // every line in the tree, not only to this group.
                oLine.SpecialOrderUnit = bAnyUnitsHaveCustomProcess;
                oLine.SpecialOrderStatusID = oMWG.CommonDLL.SpecialOrderStatusID;
                oLine.SpecialOrderStatusIDOriginal = oLine.SpecialOrderStatusID; //so that we can do a diff to see if things were changed
                oLine.PKNotes = oMWG.CommonDLL.PKNotes;
                oLine.Installable = oMWG.CommonDLL.Installable;
                oLine.OSMCount = oMWG.CommonDLL.OSMCount;
                oLine.InstallationCharge = oMWG.CommonDLL.InstallationCharge;
                oLine.IsScreen = oMWG.CommonDLL.IsScreen;
                oLine.IsDoor = oMWG.CommonDLL.IsDoor;
                oLine.HasPKCustomSetupCharge = oMWG.CommonDLL.HasPKCustomSetupCharge;
                oLine.CustomerIsTaxable = oMWG.CommonDLL.CustomerTaxable;
                oLine.DealerIsTaxable = oMWG.CommonDLL.DealerTaxable;
                oLine.CustomerTaxableLocked = oMWG.CommonDLL.CustomerTaxableLocked;
                oLine.DealerTaxableLocked = oMWG.CommonDLL.DealerTaxableLocked;
                oLine.Commissionable = oMWG.CommonDLL.Commissionable;
                // Both branch IDs are resolved by name through the same data access lookup.
                oLine.ShippingBranchID = this.oDA.GetShippingBranchID(oMWG.CommonDLL.ShippingBranchName);
                oLine.ManufacturingBranchID = this.oDA.GetShippingBranchID(oMWG.CommonDLL.ManufacturingBranchName);
                if (oLine.SpecialOrderUnit)
                {
                    // The special-order BOM is copied only for special-order lines.
                    oLine.SpecialOrderBOM = oMWG.CommonDLL.SpecialOrderBOM;
                }
                oLine.Canceled = oMWG.CommonDLL.Cancelled;
                oLine.PKPreFinished = oMWG.CommonDLL.PKPreFinished;
                oLine.RoughOpeningHeight = (float)oMWG.CommonDLL.ROHeight;
                oLine.RoughOpeningWidth = (float)oMWG.CommonDLL.ROWidth;
                oLine.PKExtendedInstallWarranty = oMWG.CommonDLL.PKExtendedInstallWarranty;
            }

            if (!ForBOMGeneration)
            {
                // This block copies the pricing data, which is again limited to conversions that
                // are not for BOM generation.
                oLine.CanHaveServiceCharge = oMWG.CommonDLL.CanHaveServiceCharge;
                oLine.ServiceCharge = oMWG.CommonDLL.ServiceCharge;
                // Extra fields 9 and 8 hold the glass count and the window count as strings.
                oLine.ExtraFields[9] = oMWG.CommonDLL.GlassCount.ToString();
                oLine.ExtraFields[8] = oMWG.CommonDLL.Windows.Count.ToString();
                // BasePrice and DealerQuotePrice are converted to float here. CalculatePrice then
                // fills fTotalPrice, fCOGS and fCustomerDiscountableAmount through ref and may
                // also change fBasePrice.
                fBasePrice = System.Convert.ToSingle(oMWG.CommonDLL.BasePrice);
                fDealerPrice = System.Convert.ToSingle(oMWG.CommonDLL.DealerQuotePrice);
                this.CalculatePrice(ref fBasePrice, ref fTotalPrice, ref fCOGS, ref fCustomerDiscountableAmount, oMWG.CommonDLL);

                // Each modifier is cloned with Custom and Override cleared, so the line holds only
                // script-produced values. The list is cleared first so it holds just this group's
                // entries.
                oLine.PricingModifiers.Clear();
                foreach (clsNameValueVisible oNVPair in oMWG.CommonDLL.PricingModifiers)
                {
                    clsNameValueVisible oNewNV = (clsNameValueVisible)oNVPair.Clone();
                    oNewNV.Custom = false;
                    oNewNV.Override = false;
                    oLine.PricingModifiers.Add(oNewNV);
                }
                oLine.PricingModifiersCustomer.Clear();
                foreach (clsNameValueVisible oNVPair in oMWG.CommonDLL.CustomerPricingModifiers)
                {
                    clsNameValueVisible oNewNV = (clsNameValueVisible)oNVPair.Clone();
                    oNewNV.Custom = false;
                    oNewNV.Override = false;
                    oLine.PricingModifiersCustomer.Add(oNewNV);
                }

                // The discountable amount is the sum of all the mod values. For example, values of
                // 12.5 and 7.5 give 20. Convert.ToSingle throws if a value cannot be parsed as a
                // number.
                oLine.CustomerDiscountableAmount = 0;
                foreach (clsNameValueVisible oNVPair in oMWG.CommonDLL.CustomerDiscountableAmountMods)
                {
                    oLine.CustomerDiscountableAmount += System.Convert.ToSingle(oNVPair.Value);
                }

                // Discounts are cloned onto the line the same way, with the custom and override
                // flags cleared.
                oLine.Discounts.Clear();
                foreach (clsNameValueVisible oNVPair in oMWG.CommonDLL.Discounts)
                {

                    clsNameValueVisible oNewNV = (clsNameValueVisible)oNVPair.Clone();
                    oNewNV.Custom = false;
                    oNewNV.Override = false;
                    oLine.Discounts.Add(oNewNV);
                }
                // Cost modifiers are cloned onto the line the same way, with the custom and
                // override flags cleared.
                oLine.CostMods.Clear();
                foreach (clsNameValueVisible oNVPair in oMWG.CommonDLL.CostModifiers)
                {

                    clsNameValueVisible oNewNV = (clsNameValueVisible)oNVPair.Clone();
                    oNewNV.Custom = false;
                    oNewNV.Override = false;
                    oLine.CostMods.Add(oNewNV);
                }

                // Discount codes are rebuilt field by field, with each pricing modifier name
                // re-added. Unlike the lists above, DiscountCodes is not cleared before this loop.
                foreach (DiscountCode oDiscCode in oMWG.CommonDLL.DiscountCodes)
                {
                    DiscountCode newDiscCode = new DiscountCode();
                    newDiscCode.ID = oDiscCode.ID;
                    newDiscCode.Name = oDiscCode.Name;
                    newDiscCode.AutoGenerated = oDiscCode.AutoGenerated;
                    foreach (String priceMod in oDiscCode.GetPricingModifiers())
                    {
                        newDiscCode.AddPricingModifier(priceMod);
                    }
                    oLine.DiscountCodes.Add(newDiscCode);
                }

                oLine.Room = oMWG.CommonDLL.CommentRoomField;
                // IDs of groups whose room comment was edited are collected in m_lLineRoomEdited,
                // keyed by the group ID and not the line number.
                if (oMWG.CommonDLL.CommentRoomFieldEdited)
                {
                    this.m_lLineRoomEdited.Add(oMWG.ID);
                }
                // Applied promotions are replaced with clones of the group's promotions.
                oLine.AppliedPromotions.Clear();
                foreach (ZALDETIA.CommonLibrary.AppliedPromotion oAppliedPromotion in oMWG.CommonDLL.AppliedPromotions)
                {
                    oLine.AppliedPromotions.Add(oAppliedPromotion.Clone());
                }
            }

            // iOrder is shared across the recursion, and every main and minor line takes the next
            // value. For example, a group with two discrete items uses three order slots.
            oLine.LineItemOrder = iOrder;
            iOrder++;
            // The main line takes LineNumber and advances it only when the group generates a
            // number and m_iNextMinorLineNumber equals 1. For example, LineNumber 5 gives the line
            // number 5 and leaves LineNumber at 6. If the second condition fails, the line gets
            // the m_cAssignMeANumber value, and if the group generates no number it gets -1.
            if (oMWG.CommonDLL.GenerateLineNumber)
            {
                if (m_iNextMinorLineNumber == 1)
                {
                    oLine.Number = LineNumber;
                    LineNumber++;
                }
                else
                {
                    oLine.Number = Convertor.m_cAssignMeANumber;
                }
            }
            else
            {
                oLine.Number = -1;
            }
            // The line's ID is the group's ID, which may be the new one set above. This ID is how
            // FindLineByID matches the line on the next conversion.
            oLine.LineItemID = oMWG.ID;
            oLine.ConfiguratorID = ConfiguratorID;
            oLine.ConfiguratorType = ConfiguratorTypes.Paradigm;
            #endregion

            #region Cost
            // Cost is calculated only for non-BOM conversions, with CalculateCost enabled, and for
            // a user whose SecurityXML grants CalculateCost. In every other case fCost stays 0.
            if (!ForBOMGeneration)
            {
                if (AppConfig.CalculateCost)
                {
                    if (worker != null)
                    {
                        if (worker.CancellationPending)
                        {
                            return;
                        }
                    }
                    if (UserObject != null)
                    {
                        if (UserObject.SecurityXML != null && UserObject.SecurityXML.Length > 0 && ZALDETIA.User.UserSecurityParser.ValidateSecurity(UserObject.SecurityXML, "CalculateCost"))
                        {
                            // The cost calculator is named by assembly and class in the
                            // configuration and reads from the item master connection string.
                            fCost = this.CalculateCost(oMWG, AppConfig.ItemMasterConnectionString, AppConfig.CalculateCostAssembly, AppConfig.CalculateCostClass);
                        }
                    }
                }
            }
            #endregion

            #region Extra Field Values
            if (!ForBOMGeneration)
            {
                if (worker != null)
                {
                    if (worker.CancellationPending)
                    {
                        return;
                    }
                }
                // FillLineItemPrice receives the old master, so the override and lock flags can be
                // applied against the previous pricing.
                this.FillLineItemPrice(oLine, fBasePrice, fTotalPrice, fCOGS, oOldLIM, fCost, KeepOverRidePricing, respectLockSetting, fDealerPrice, KeepOverriddenCustomerPricing, fCustomerDiscountableAmount);
                fTotalPrice += fBasePrice;
                //for taxes on line items 
                oLine.Tax3 = Math.Round((double)oMWG.CommonDLL.Tax3, 6, MidpointRounding.AwayFromZero);
                // Both taxes are rounded to six decimal places, with midpoints rounded away from
                // zero.
                oLine.Tax4 = Math.Round((double)oMWG.CommonDLL.Tax4, 6, MidpointRounding.AwayFromZero);
                oLine.ManufacturerFreight = (double)oMWG.CommonDLL.ManufacturerFreight;

                // This is true only when the number assigned above is 0, not for the -1 value or
                // the m_cAssignMeANumber value.
                bool fromQuoteNumberLine = (oLine.Number == 0);
                if (!forConfiguratorPricing || !oWG.ParadigmPlusAppConfig.SkipExtraDataXMLForBackgroundPricing)
                {
                    string extraDataString = this.GenerateLineItemExtraData(oMWG, fromQuoteNumberLine);
                    // Background configurator pricing stores a parsed ExtraData object, while
                    // other conversions store the raw XML string.
                    if (forConfiguratorPricing)
                    {
                        oLine.ExtraDataClass = new ExtraData(extraDataString);
                    }
                    else
                    {
                        oLine.ExtraData = extraDataString;
                    }
                }
            }
            // The line is attached only after its pricing is complete. Children of a group land
            // inside that group's line, while root groups go into the master.
            oLine.LineLevel = iLineLevel;
            if (oParentLine != null)
            {
                oParentLine.LineItems.Add(oLine);
            }
            else
            {
                oLIM.AddLineItem(oLine);
            }
            // This cancellation check comes after attaching, so a cancelled run leaves this line
            // in the tree without its minor lines or children.
            if (worker != null)
            {
                if (worker.CancellationPending)
                {
                    return;
                }
            }
            #endregion

            #region Minor Line Item MinorLineNumber
            // Minor line numbers continue from the group's own line number. For example, a group
            // numbered 4 with two discrete items gives minor numbers 5 and 6.
            int MinorLineNumber = oMWG.LineNumber + 1;
            int iDiscreteIdx = 0;
            // Each discrete product becomes a Prompt-type line added straight to oLIM at the
            // group's level, and not under the group's line.
            foreach (DiscreteProduct oDiscrete in oMWG.CommonDLL.DiscreteItems)
            {
                clsLineItem oMinorLine = new clsLineItem();
                // An ID from an old Prompt line is reused when one qualifies. Otherwise the minor
                // line keeps the ID it had when it was created.
                if (((ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster)oOldLIM) != null)
                {
                    int iDiscreteCounter = 0;
                    foreach (clsLineItem oOldLineMinor in oOldLIM.LineItems)
                    {
                        if (oOldLineMinor.ConfiguratorType == ZALDETIA.CommonLibrary.ConfiguratorTypes.Prompt)
                        {
                            if (AppConfig.PreserveMinorLineNumbers)
                            {
                                #region PreserveLineItemNumbers
                                // In preserve mode, the minor line takes the first old Prompt line
                                // with the same product code whose ID is not already present among
                                // oLIM's top-level lines. For example, if two old lines share the
                                // code and the first one's ID is already in use, the second one's
                                // ID is taken.
                                if (oOldLineMinor.ProductCode != oDiscrete.ProductCode)
                                {
                                    continue;
                                }
                                bool foundMatch = false;
                                foreach (var curLine in oLIM.LineItems)
                                {
                                    if (curLine.LineItemID == oOldLineMinor.LineItemID)
                                    {
                                        foundMatch = true;
                                        break;
                                    }
                                }
                                if (foundMatch)
                                {
                                    continue;
                                }
                                oMinorLine.LineItemID = oOldLineMinor.LineItemID;
                                break;
                                #endregion
                            }
                            else
                            {
                                #region Standard
                                // In standard mode, IDs are matched by position among old Prompt
                                // lines only. For example, the second discrete item (index 1)
                                // takes the ID of the second old Prompt line, and other line types
                                // are not counted.
                                if (iDiscreteIdx == iDiscreteCounter)
                                {
                                    oMinorLine.LineItemID = oOldLineMinor.LineItemID;
                                    break;
                                }
                                iDiscreteCounter++;
                                #endregion
                            }
                        }
                    }
                }

                // The number comes from MinorLineNumber, but the shared LineNumber is still
                // advanced once per minor line, so later main lines are numbered past them.
                if (m_iNextMinorLineNumber == 1)
                {
                    oMinorLine.Number = MinorLineNumber;
                    LineNumber++;
                }
                else
                {
                    oMinorLine.Number = Convertor.m_cAssignMeANumber;
                }
                oMinorLine.ProductCode = oDiscrete.ProductCode;
                oMinorLine.ConfiguratorID = oDiscrete.ConfiguratorID;
                oMinorLine.LineItemQuantity = oDiscrete.LineItemQTY;
                oMinorLine.ConfiguratorType = ConfiguratorTypes.Prompt;
                oMinorLine.IsPKGenerated = true;
                if (((ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster)oOldLIM) != null)
                {
                    // The quantity is the discrete quantity times the group quantity, for example
                    // 2 per unit times 3 units gives 6. Both branches compute the same value, and
                    // the old line's zero quantity is not applied here.
                    oMinorLine.Quantity = oDiscrete.Qty * oWG.Quantity;
                }
                else
                {
                    oMinorLine.Quantity = oDiscrete.Qty * oWG.Quantity;
                }
                oMinorLine.CalculatePrice = oDiscrete.CalculatePrice;
                // Minor lines are marked as PK-generated and flagged for update.
                oMinorLine.UpdateLine = true;
                oMinorLine.LineLevel = iLineLevel;
                oMinorLine.LineItemOrder = iOrder;
                iOrder++;
                oLIM.AddLineItem(oMinorLine);
                iDiscreteIdx++;
                MinorLineNumber++;
            }

            #endregion

            if (!ForBOMGeneration)
            {
                #region Product Group Dates
                // Start dates are moved later and stop dates earlier, so the line ends up with the
                // narrower window of its own dates and the group's. A date equal to
                // DateTime.MinValue counts as unset.
                if (AppConfig.UseProductGroupDates)
                {
                    DateTime dStartQuoteDate = oMWG.StartQuoteDate;
                    DateTime dStartOrderDate = oMWG.StartOrderDate;
                    DateTime dStartShipDate = oMWG.StartShipDate;
                    DateTime dStopQuoteDate = oMWG.StopQuoteDate;
                    DateTime dStopOrderDate = oMWG.StopOrderDate;
                    DateTime dStopShipDate = oMWG.StopShipDate;
                    // A group start date is copied when the line has none or the line's start is
                    // earlier.
                    if ((dStartQuoteDate != DateTime.MinValue && oLine.StartQuoteDate == DateTime.MinValue) || oLine.StartQuoteDate < dStartQuoteDate)
                    {
                        oLine.StartQuoteDate = dStartQuoteDate;
                    }
                    if ((dStartOrderDate != DateTime.MinValue && oLine.StartOrderDate == DateTime.MinValue) || oLine.StartOrderDate < dStartOrderDate)
                    {
                        oLine.StartOrderDate = dStartOrderDate;
                    }
                    if ((dStartShipDate != DateTime.MinValue && oLine.StartShipDate == DateTime.MinValue) || oLine.StartShipDate < dStartShipDate)
                    {
                        oLine.StartShipDate = dStartShipDate;
                    }
                    // A stop date is copied when the group has one and the line has none or a later one.
                    if ((dStopQuoteDate != DateTime.MinValue && oLine.StopQuoteDate > dStopQuoteDate) || (oLine.StopQuoteDate == DateTime.MinValue && dStopQuoteDate != DateTime.MinValue))
                    {
                        oLine.StopQuoteDate = dStopQuoteDate;
                    }
                    if ((dStopOrderDate != DateTime.MinValue && oLine.StopOrderDate > dStopOrderDate) || (oLine.StopOrderDate == DateTime.MinValue && dStopOrderDate != DateTime.MinValue))
                    {
                        oLine.StopOrderDate = dStopOrderDate;
                    }
                    if ((dStopShipDate != DateTime.MinValue && oLine.StopShipDate > dStopShipDate) || (oLine.StopShipDate == DateTime.MinValue && dStopShipDate != DateTime.MinValue))
                    {
                        oLine.StopShipDate = dStopShipDate;
                    }
                }
                else
                {
                    //This is the case where a quote was previously created using the product group dates, and then
                    //new changes were pushed to the DB causing the product group dates to be removed. We need to explicitly set 
                    //these to be null because they will still overwrite the dates that would be set by the product dates.
                    oLine.StartQuoteDate = DateTime.MinValue;
                    // With group dates turned off, all six dates are reset to DateTime.MinValue,
                    // the value the checks above treat as unset.
                    oLine.StartOrderDate = DateTime.MinValue;
                    oLine.StartShipDate = DateTime.MinValue;
                    oLine.StopQuoteDate = DateTime.MinValue;
                    oLine.StopOrderDate = DateTime.MinValue;
                    oLine.StopShipDate = DateTime.MinValue;
                }
                #endregion

                oLine.ManagedAccessoryInformationList = new LineItemManagedAccessoryInformationList(oMWG.CommonDLL.ManagedAccessoryInformationList);
                oLine.ManagedAccessoryCodeList = oMWG.CommonDLL.ManagedAccessoryCodeList;
                // The line counts as a managed accessory if either the common part or the group
                // says so.
                oLine.IsManagedAccessory = oMWG.CommonDLL.IsManagedAccessory || oMWG.IsManagedAccessory;
                //if no accessory codes/information was copied from the child object, but it has children,
                //it was probably created in a config as a dum and does not have codes/information,
                //so they should be added here base on it's has children property
                if (oLine.ManagedAccessoryCodeList.Count == 0
                    && oMWG.ManagedAccessoryCode.Length > 0)
                {
                    // The group's own code is added only when no codes came from the common part
                    // and the group's code is non-empty.
                    oLine.ManagedAccessoryCodeList.Add(oMWG.ManagedAccessoryCode);
                }

                if (oMWG.CommonDLL.WarrantiesAssigned != null)
                {
                    // Warranties are cloned only when assigned; otherwise the line keeps its
                    // default value.
                    oLine.Warranties = (ZALDETIA.CommonLibrary.Quotation.clsWarranty)oMWG.CommonDLL.WarrantiesAssigned.Clone();
                }
                // Extra fields 3 and 4 take the common part's line item extra field values.
                oLine.ExtraFields[3] = oMWG.CommonDLL.LineItemExtraField3;
                oLine.ExtraFields[4] = oMWG.CommonDLL.LineItemExtraField4;
                oLine.NeedsCustomColor = oMWG.CommonDLL.NeedsCustomColor;
                oLine.CustomColorType = oMWG.CommonDLL.CustomColorType;
            }
            // Incrementing this local value puts the children and extra lines one level deeper,
            // without changing the caller's level.
            iLineLevel++;

            #region Child Window Groupings
            //Children
            foreach (AMullWindowGroup oChild in oMWG.Children)
            {
                // Each child is processed with this line as its parent, with the shared counters
                // passed by ref and with this group's doNotSyncMWGsWithMulls as its forceNewID.
                // Its minor lines still go to oLIM. The extra lines that follow are added to this
                // line after all the children.
                ProcessWindowGrouping(oWG, oChild, oLIM, ref LineNumber, ConfiguratorID, oOldLIM, UserObject, AppConfig, KeepOverRidePricing, bAnyUnitsHaveCustomProcess, oLine, ref iOrder, respectLockSetting, iLineLevel, KeepOverriddenCustomerPricing, RunPricingScripts, ForBOMGeneration, DoDrawingAndDescriptions, doNotSyncMWGsWithMulls, ref ChangedMWGIDs, CalculatePKLimitations, worker, forConfiguratorPricing);
                // Cancellation is checked after every child, so the remaining children and this
                // group's extra lines are skipped.
                if (worker != null)
                {
                    if (worker.CancellationPending)
                    {
                        return;
                    }
                }
            }
            #endregion

            #region Extra Line Items
            //Extra Lines
            oLine.LineItems.AddRange(ProcessExtraLines(oMWG.CommonDLL.AdditionalLines, ref LineNumber, ConfiguratorID, oOldLIM, oWG.RotationAngle, KeepOverRidePricing, ref iOrder, respectLockSetting, iLineLevel, KeepOverriddenCustomerPricing, AppConfig, worker, forConfiguratorPricing, oWG.DataAccess));
            #endregion
        }

        /// <summary>
        /// Copies custom unit type text from extra-data XML onto the group's windows by position.
        /// The i-th child of the root's windows element sets Windows[i]. Nodes without a
        /// customunittype element still advance i, and nodes beyond the window count are ignored.
        /// For example, with three nodes, the second lacking the element, and two windows, only
        /// Windows[0] changes. A null or empty string does nothing, and malformed XML makes LoadXml
        /// throw.
        /// </summary>
        private void SyncCustomUnitType(AMullWindowGroup w, string ExtraData)
        {
            // This method pushes down the custom unittype setting
            if (ExtraData != null &&
                ExtraData.Length > 0)
            {
                // Retrieve the window unit's info
                System.Xml.XmlDocument doc = new System.Xml.XmlDocument();
                // Setting the resolver to null stops the document from loading external DTDs or
                // entities while parsing.
                doc.XmlResolver = null;
                doc.LoadXml(ExtraData);
                System.Xml.XmlNode root = doc.DocumentElement;
                // The windows element is looked up as a direct child of the root element.
                System.Xml.XmlNode windows = root.SelectSingleNode("windows");
                if (windows != null)
                {
                    // Sync up the units
                    int i = 0;
                    foreach (System.Xml.XmlNode node in windows.ChildNodes)
                    {
                        System.Xml.XmlNode child = node.SelectSingleNode("customunittype");
                        if (child != null)
                        {
                            string customUnitType = child.InnerText;
                            // The index check protects against XML that lists more window nodes
                            // than the group has windows.
                            if (i < w.Windows.Count)
                            {
                                w.Windows[i].CustomUnitType = customUnitType;
                            }
                        }
                        i++;
                    }
                }
            }
        }


        private void WriteVerboseDebugMessage(string message)
        {
            // A message is posted only when a caller log is set, verbose debugging is on and the
            // message is not empty.
            if (this.CallerVerboseDebugLog != null && this.VerboseDebugging && !string.IsNullOrEmpty(message))
            {
                this.CallerVerboseDebugLog.PostMessage(message);
            }
        }

        private System.Object GetWindowGroup()
        {
            // Data access supplies the object, and it is returned as a plain object.
            object tempWindowGroup = oDA.GetWindowGroupStandardObject();

            // With verbose debugging on, the object is cast to AWindowGroup and given this
            // convertor's logger, so it must be an AWindowGroup or the cast throws.
            if (VerboseDebugging)
            {
                ((AWindowGroup)tempWindowGroup).WriteVerboseDebugMessage = new AWindowGroup.OnWriteVerboseDebugMessageHandler(WriteVerboseDebugMessage);
                ((AWindowGroup)tempWindowGroup).VerboseDebugging = true;
            }
            return tempWindowGroup;
        }
    }
}
