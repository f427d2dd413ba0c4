/*
 * Converts configured window groups into quotation line items and their saved drawings.
 * ProcessWindowGroup builds one clsLineItem from a window group by summing prices and copying
 * modifiers, dates and settings from each mull group's CommonDLL, then adds it to the master.
 * GenerateAdditionalDrawings asks GetAndValidateAdditionalDrawingsToSave for the drawing sections
 * to keep, serializes and hashes each one, and attaches them to the master and to the mull groups'
 * lines, then copies the primary one up as the line's main drawing. GetPricingForParent recomputes
 * a parent line's price from its mull groups, FillSpecialUnitDrawing copies stored special-order
 * drawings back onto the window group, and FindLineByID searches nested lines by ID.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using DorroTo.RenderControl;
using DorroTo.RenderControl.Primes;
using WeltaRia;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.PerformanceData;
using ZALDETIA.PKError;

namespace WeltaRia.BusinessLogic
{
    /// <summary>
    /// Takes build results from a configurator and converts to business objects
    /// </summary>
	public partial class Convertor
	{
        /// <summary>
        /// For each drawing section, adds one drawing to oLIM and to the first child line whose ID
        /// equals the group ID, plus one to each mull group's line found anywhere in oLIM. The
        /// final primary lookup uses the drawing's index in drawingsToSave to reach the matching
        /// entry in every AdditionalDrawings list. It relies on each list having gained its entries
        /// in drawingsToSave order.
        /// </summary>
        private void GenerateAdditionalDrawings(AWindowGroup oWG, clsLineItemMaster oLIM)
        {
            // No room is passed here, so the available drawings come from the window group alone.
            var drawingsToSave = GetAndValidateAdditionalDrawingsToSave(oWG, null);
            // Null also covers the case where the only drawing is the primary number 0, which the
            // line's normal drawing already holds.
            if (drawingsToSave == null || drawingsToSave.Count == 0)
                return;

            int hashCheckDigit;
            String serializedDrawing;
            ArrayList primes;
            LineItemDrawing lineDrawing;

            // Holds each line that received drawings in the first pass, so the primary step can
            // flag its entry without searching again.
            List<clsLineItem> itemsWithDrawings = new List<clsLineItem>(oWG.mullWindowGroups.Count);
            // True only while the first drawing section is processed, so each line is added to
            // itemsWithDrawings once rather than once per section.
            bool primaryMullGroup = true;

            foreach (DrawingSection drawing in drawingsToSave)
            {
                lineDrawing = new LineItemDrawing();
                lineDrawing.Name = drawing.DisplayName;
                lineDrawing.DrawingSection = drawing.DrawMeNumber;
                lineDrawing.Windows = drawing.WindowDisplayString;

                // Drawing number 0 is the unit's normal drawing, which oLIM already stores
                // serialized and hashed, so it is copied rather than rebuilt.
                if (drawing.DrawMeNumber == 0)
                {
                    lineDrawing.SerializedDrawingPrimes = oLIM.SerializedDrawingPrimes;
                    lineDrawing.UnitDrawingHashCode = oLIM.UnitDrawingHashCode;
                    lineDrawing.UnitDrawingHashCheckDigit = oLIM.UnitDrawingHashCheckDigit;
                }
                else
                {
                    // Other numbers are rendered from the group's prime containers for that
                    // section, serialized to a string, stored as a stream and hashed. The hash
                    // type comes from the app config and the version from the quote.
                    primes = oWG.GetPrimeContainers(drawing);
                    serializedDrawing = PrimeConverter.ConvertPrimeToString(primes);
                    lineDrawing.SerializedDrawingPrimes = PrimeConverter.ConvertStringToMemoryStream(serializedDrawing);
                    lineDrawing.UnitDrawingHashCode = DrawingHashing.GetHashCodeForDrawing(serializedDrawing, out hashCheckDigit, this.GetDrawingHashType(oWG.ParadigmPlusAppConfig), clsQuotation.GetQuoteHashTypeVersion(oWG.Quote));
                    lineDrawing.UnitDrawingHashCheckDigit = hashCheckDigit;
                }

                //Ok, we've created the additional drawing object so add it to the corresponding line
                oLIM.AdditionalDrawings.Add(lineDrawing);

                //Look for a matching clsLineItem to apply this additional drawing. clsLineItem would be the security/pricing group
                foreach (clsLineItem line in oLIM.LineItems)
                {
                    // The child line with the group's own ID gets a drawing constructed from the
                    // master's one rather than the same object.
                    if (line.LineItemID == oWG.ID)
                    {
                        line.AdditionalDrawings.Add(new LineItemDrawing(lineDrawing));

                        //We only want one additional drawing object but we need the list needs to end up with all the line items
                        if (primaryMullGroup == false)
                            break;
                        else
                        {
                            itemsWithDrawings.Add(line);
                            break;
                        }
                    }
                }

                // FindLineByID searches recursively, so a mull group's line is found even when it
                // is nested under the group line.
                foreach (AMullWindowGroup mull in oWG.mullWindowGroups)
                {
                    clsLineItem itemWithDrawing = this.FindLineByID(new LineItemList(oLIM.LineItems), mull.ID);
                    if (itemWithDrawing != null)
                    {
                        // Also need a drawing for the configured units by themselves (if drawing is not zero).
                        lineDrawing = new LineItemDrawing();
                        lineDrawing.Name = drawing.DisplayName;
                        lineDrawing.DrawingSection = drawing.DrawMeNumber;
                        lineDrawing.Windows = drawing.WindowDisplayString;

                        // For section 0, the mull line's own stored drawing and hash are reused,
                        // just as the master's are above.
                        if (drawing.DrawMeNumber == 0)
                        {
                            lineDrawing.SerializedDrawingPrimes = itemWithDrawing.SerializedDrawingPrimes;
                            lineDrawing.UnitDrawingHashCheckDigit = itemWithDrawing.UnitDrawingHashCheckDigit;
                            lineDrawing.UnitDrawingHashCode = itemWithDrawing.UnitDrawingHashCode;
                        }
                        else
                        {
                            // The group's rotation is set on every container before serializing,
                            // so the unit drawing and its hash reflect the group's orientation.
                            primes = mull.GetPrimeContainers(drawing);
                            foreach (PrimeContainer primeContainer in primes)
                            {
                                primeContainer.RotationAngle = oWG.RotationAngle;
                            }
                            serializedDrawing = PrimeConverter.ConvertPrimeToString(primes);
                            lineDrawing.SerializedDrawingPrimes = PrimeConverter.ConvertStringToMemoryStream(serializedDrawing);
                            lineDrawing.UnitDrawingHashCode = DrawingHashing.GetHashCodeForDrawing(serializedDrawing, out hashCheckDigit, this.GetDrawingHashType(oWG.ParadigmPlusAppConfig), clsQuotation.GetQuoteHashTypeVersion(oWG.Quote));
                            lineDrawing.UnitDrawingHashCheckDigit = hashCheckDigit;
                        }

                        itemWithDrawing.AdditionalDrawings.Add(lineDrawing);

                        // The same first-pass rule applies: mull lines are recorded once, during
                        // the first section.
                        if (primaryMullGroup)
                            itemsWithDrawings.Add(itemWithDrawing);
                    }
                }
                // Cleared after the first section, so later sections still add drawings but no
                // longer record lines.
                primaryMullGroup = false;
            }

            // An explicit primary drawing wins. Otherwise drawing 0 is treated as primary, and if
            // neither exists no drawing is flagged.
            DrawingSection primeDrawingSection = drawingsToSave.FindPrimaryOnLine();
            if (primeDrawingSection == null)
                primeDrawingSection = drawingsToSave.FindZero();

            if (primeDrawingSection != null)
            {
                // Example: drawings numbered 0, 2 and 5 with 2 primary give primeIndex 1, so entry
                // 1 of oLIM's list and of each recorded line's list is drawing 2.
                int primeIndex = drawingsToSave.IndexOf(primeDrawingSection);
                lineDrawing = oLIM.AdditionalDrawings[primeIndex];
                lineDrawing.Primary = true;

                // When the primary is drawing 0 the lines already hold it as their main drawing,
                // so only the flag is set.
                if (primeDrawingSection.DrawMeNumber != 0)
                {
                    oLIM.SerializedDrawingPrimes = lineDrawing.SerializedDrawingPrimes;
                    oLIM.UnitDrawingHashCheckDigit = lineDrawing.UnitDrawingHashCheckDigit;
                    oLIM.UnitDrawingHashCode = lineDrawing.UnitDrawingHashCode;
                }

                foreach (clsLineItem lineItem in itemsWithDrawings)
                {
                    // The same index is valid on each recorded line, since every drawing pass
                    // appended to it in order.
                    lineDrawing = lineItem.AdditionalDrawings[primeIndex];
                    lineDrawing.Primary = true;

                    if (primeDrawingSection.DrawMeNumber != 0)
                    {
                        lineItem.SerializedDrawingPrimes = lineDrawing.SerializedDrawingPrimes;
                        lineItem.UnitDrawingHashCheckDigit = lineDrawing.UnitDrawingHashCheckDigit;
                        lineItem.UnitDrawingHashCode = lineDrawing.UnitDrawingHashCode;
                    }
                }
            }
        }

        /// <summary>
        /// Fetches the available drawings, narrows them to those to save, and rejects inconsistent
        /// setups with ApplicationException. The failures are: no primary drawing, a primary not
        /// flagged to save, a repeated drawing number, or a second primary. It returns null when
        /// there is nothing beyond the normal drawing to save.
        /// </summary>
        private DrawingSectionList GetAndValidateAdditionalDrawingsToSave(AWindowGroup windowGroup, ARoom room)
        {
            DrawingSectionList drawings = BusinessLogicDEC.GetAvailableDrawings(windowGroup, room, true);
            if (drawings == null || drawings.Count == 0)
                return null;

            // The primary is looked up in the full list before filtering. A primary that is not
            // marked for saving is therefore still found and reported by the SaveToLineItem check.
            DrawingSection primaryDrawingSection = drawings.FindPrimaryOnLine();
            drawings = drawings.GetDrawingsToSave();

            if (drawings == null || drawings.Count == 0)
                return null;

            //If we've only got a single drawing we still want to save ZERO as it's the additional drawing portion of the normal drawing
            if (drawings.Count == 1 && drawings[0].PrimaryOnLineItem == true && drawings[0].DrawMeNumber == 0)
                return null;

            if (primaryDrawingSection == null)
                throw new ApplicationException("The configuration has multiple drawings but none of them are flagged as the primary drawing for the line. At least one must be primary.");

            if (primaryDrawingSection.SaveToLineItem == false)
                throw new ApplicationException("The primary drawing " + primaryDrawingSection.DisplayName + " is set up incorrectly. It must be flagged to save to the line item.");

            // Numbers seen so far. A second section with the same number throws on reaching it.
            List<int> drawMeNumbers = new List<int>(drawings.Count);
            foreach (DrawingSection drawing in drawings)
            {
                if (drawMeNumbers.Contains(drawing.DrawMeNumber))
                    throw new ApplicationException("The configuration has two drawings that use the same drawing number " + drawing.DrawMeNumber + ", including " + drawing.DisplayName + ". The numbers must be unique.");

                // Any other drawing flagged primary fails when its number differs from the one
                // found first.
                if (drawing.PrimaryOnLineItem && drawing.DrawMeNumber != primaryDrawingSection.DrawMeNumber)
                    throw new ApplicationException("The configuration has two drawings that are marked as the line's primary drawing. This is not allowed. Drawing " + drawing.DisplayName + " " + drawing.DrawMeNumber + " and drawing " + primaryDrawingSection.DisplayName + " " + primaryDrawingSection.DrawMeNumber + " are both primary.");

                drawMeNumbers.Add(drawing.DrawMeNumber);
            }

            return drawings;
        }

        /// <summary>
        /// Chooses the drawing hash algorithm from the app config: MD5 when
        /// UtilizeMD5DrawingHashCodes is set, otherwise the Old type.
        /// </summary>
        private WeltaRia.WebCommon.QuoteHashCodeType GetDrawingHashType(ParadigmPlusAppConfig appConfig)
        {
            if (!appConfig.UtilizeMD5DrawingHashCodes)
                return WeltaRia.WebCommon.QuoteHashCodeType.Old;
            else
                return WeltaRia.WebCommon.QuoteHashCodeType.MD5;
        }

        /// <summary>
        /// Builds a line item from the window group and adds it to oLIM
        /// </summary>
        /// <returns>The line added to the group</returns>
        private clsLineItem ProcessWindowGroup(AWindowGroup oWG, clsLineItemMaster oLIM, ref int LineNumber, System.Guid ConfiguratorID, clsLineItemMaster oOldLIM, bool KeepOverRidePricing, bool bAnyUnitsHaveCustomProcess, MullWindowGroupList oMGL, bool respectLockSetting, bool KeepOverriddenCustomerPricing, bool minimalStepsForBOMGeneration, bool CalculatePKLimitations, System.ComponentModel.BackgroundWorker worker, bool forConfiguratorPricing)
        {
            // The running price totals start at zero and are accumulated across all mull groups
            // through CalculatePrice before FillLineItemPrice uses them. In minimal BOM mode the
            // loop is skipped and they stay zero.
            float fBasePrice = 0;
            float fPriceMod = 0;
            float fMultiplier = 0;
            float fDealerQuotePrice = 0;
            double QuoteExchangeRate = 0;

            // The new line starts with the master's drawing and hash. When
            // minimalStepsForBOMGeneration is true, description, limitations, mull-group data and
            // pricing are all left out.
            clsLineItem oLI = new clsLineItem();

            if (!minimalStepsForBOMGeneration)
            {
                oLI.SerializedDrawingPrimes = oLIM.SerializedDrawingPrimes;
                oLI.UnitDrawingHashCode = oLIM.UnitDrawingHashCode;
                oLI.UnitDrawingHashCheckDigit = oLIM.UnitDrawingHashCheckDigit;
                if (oWG.Description != null)
                    oLI.Description = oWG.Description;
                oLI.DescriptionXML = clsBrokenOutDescriptionHelper.GetSerialization(oWG.BrokenOutDescriptions, true);

                oLI.SpecialOrderUnit = bAnyUnitsHaveCustomProcess;

                // Limitations are skipped only for configurator pricing when the config also
                // allows skipping them.
                if (!forConfiguratorPricing || !oWG.ParadigmPlusAppConfig.SkipLimitationsForBackgroundPricing) //this can be expensive, so we might not need it.
                    oLI.Limitations = Limitations.GetSerialization(oWG.CalcAllLimitations(true, false, false, CalculatePKLimitations));
            }
            // Stays true unless some mull group reports incomplete pricing; in minimal mode it is
            // never cleared.
            oLI.PricingComplete = true; //start optimistic
            if (!minimalStepsForBOMGeneration)
            {
            
                // List-type data such as modifiers, discounts and promotions is appended from
                // every group. Most scalar fields (room, sizes, EDI string, warranties, colors)
                // are overwritten, so the last group in oMGL decides them.
                foreach ( AMullWindowGroup mullWindowGroup in oMGL )
                {
                    if (!forConfiguratorPricing || !oWG.ParadigmPlusAppConfig.SkipDescriptionsForBackgroundPricing)
                    {
                        // Description generation is timed and any error goes to
                        // clsPKError.HandleError. The error is rethrown only when the handler
                        // returns false; otherwise the loop continues with this group's price.
                        try
                        {
                            var currentTime = DateTime.Now;
                            mullWindowGroup.CommonDLL.GenerateDescriptions();
                            // A performance record is written only when a config app exists,
                            // recording is on and a recorder object has been set.
                            if (m_oConfigApp != null && m_oConfigApp.RecordPerformanceData && AddPerformanceDataStatic.AddPerformanceDataObject != null)
                                AddPerformanceDataStatic.AddPerformanceDataObject.InsertConfiguratorPerformanceRecordTimed(currentTime, DateTime.Now, TimedInfoOperation.GenerateDescriptions, true, ZALDETIA.CommonLibrary.ConfiguratorTypes.WindowAndDoor, Windowset.GetIdentifierForWindowSetList(oWG.WindowSets), m_oConfigApp.ConfiguratorSessionID, this.m_bForCombinedProductSelectionAndDEC, mullWindowGroup.DataAccess.CurrentBrandID);

                        }
                        catch (Exception ex)
                        {
                            if (!ZALDETIA.PKError.clsPKError.HandleError(ex))
                            {
                                throw;
                            }
                        }
                    }
                    // Add up the prices of each unit.
                    fBasePrice += Convert.ToSingle(mullWindowGroup.CommonDLL.BasePrice);
                    fDealerQuotePrice += Convert.ToSingle(mullWindowGroup.CommonDLL.DealerQuotePrice);
                    // fBasePrice already includes this unit's base price when passed by reference,
                    // so CalculatePrice works on the running totals.
                    CalculatePrice(ref fBasePrice, ref fPriceMod, ref fMultiplier, ref QuoteExchangeRate, mullWindowGroup.CommonDLL);


                    // Add price and cost modifiers
                    foreach (clsNameValueVisible modifier in mullWindowGroup.CommonDLL.PricingModifiers)
                    {
                        // Each group's modifiers are appended, so two groups with one modifier
                        // each leave two on the line, both marked neither custom nor overridden.
                        clsNameValueVisible newModifier = (clsNameValueVisible)modifier.Clone();

                        newModifier.Custom = false;   // All modifiers from CommonDLL are not custom or overridden.
                        newModifier.Override = false;
                        oLI.PricingModifiers.Add(newModifier);
                    }

                    foreach (clsNameValueVisible modifier in mullWindowGroup.CommonDLL.CustomerPricingModifiers)
                    {
                        clsNameValueVisible newModifier = (clsNameValueVisible)modifier.Clone();

                        newModifier.Custom = false;   // All modifiers from CommonDLL are not custom or overridden.
                        newModifier.Override = false;
                        oLI.PricingModifiersCustomer.Add(newModifier);
                    }

                    foreach (clsNameValueVisible modifier in mullWindowGroup.CommonDLL.Discounts)
                    {
                        clsNameValueVisible newModifier = (clsNameValueVisible)modifier.Clone();

                        newModifier.Custom = false;   // All modifiers from CommonDLL are not custom or overridden.
                        newModifier.Override = false;
                        oLI.Discounts.Add(newModifier);
                    }

                    foreach (DiscountCode mullDiscount in mullWindowGroup.CommonDLL.DiscountCodes)
                    {
                        DiscountCode DiscountToSave = new DiscountCode();

                        DiscountToSave.ID = mullDiscount.ID;
                        DiscountToSave.Name = mullDiscount.Name;
                        DiscountToSave.AutoGenerated = mullDiscount.AutoGenerated;

                        foreach (String priceell in mullDiscount.GetPricingModifiers())
                        {
                            DiscountToSave.AddPricingModifier(priceell);
                        }


                        oLI.DiscountCodes.Add(DiscountToSave);
                    }

                    foreach (clsNameValueVisible modifier in mullWindowGroup.CommonDLL.CostModifiers)
                    {
                        clsNameValueVisible newModifier = (clsNameValueVisible)modifier.Clone();

                        newModifier.Custom = false;   // All modifiers from CommonDLL are not custom or overridden.
                        newModifier.Override = false;
                        oLI.CostMods.Add(newModifier);
                    }
                    
                    // With product group dates on, the line ends with the latest start dates and
                    // earliest stop dates across its units. With them off, all six are reset to
                    // MinValue on every pass.
                    if(oWG.ParadigmPlusAppConfig.UseProductGroupDates)
                    {
                        DateTime startQuoteDate = mullWindowGroup.StartQuoteDate;
                        DateTime startOrderDate = mullWindowGroup.StartOrderDate;
                        DateTime startShipDate = mullWindowGroup.StartShipDate;

                        DateTime stopQuoteDate = mullWindowGroup.StopQuoteDate;
                        DateTime stopOrderDate = mullWindowGroup.StopOrderDate;
                        DateTime stopShipDate = mullWindowGroup.StopShipDate;

                        // && binds tighter than ||, so this reads: the unit has a start and the
                        // line has none, or the line's start is earlier than the unit's. A unit
                        // with no date (MinValue) never replaces a set line date.
                        if (startQuoteDate != DateTime.MinValue && oLI.StartQuoteDate == DateTime.MinValue || oLI.StartQuoteDate < startQuoteDate)
                        {
                            oLI.StartQuoteDate = startQuoteDate;
                        }

                        if (startOrderDate != DateTime.MinValue && oLI.StartOrderDate == DateTime.MinValue || oLI.StartOrderDate < startOrderDate)
                        {
                            oLI.StartOrderDate = startOrderDate;
                        }

                        if (startShipDate != DateTime.MinValue && oLI.StartShipDate == DateTime.MinValue || oLI.StartShipDate < startShipDate)
                        {
                            oLI.StartShipDate = startShipDate;
                        }

                        // A stop date is copied when the line has none or a later one, so the
                        // line ends with the earliest stop date among its units.
                        if (stopQuoteDate != DateTime.MinValue && oLI.StopQuoteDate > stopQuoteDate || oLI.StopQuoteDate == DateTime.MinValue && stopQuoteDate != DateTime.MinValue)
                        {
                            oLI.StopQuoteDate = stopQuoteDate;
                        }

                        if (stopOrderDate != DateTime.MinValue && oLI.StopOrderDate > stopOrderDate || oLI.StopOrderDate == DateTime.MinValue && stopOrderDate != DateTime.MinValue)
                        {
                            oLI.StopOrderDate = stopOrderDate;
                        }

                        if (stopShipDate != DateTime.MinValue && oLI.StopShipDate > stopShipDate || oLI.StopShipDate == DateTime.MinValue && stopShipDate != DateTime.MinValue)
                        {
                            oLI.StopShipDate = stopShipDate;
                        }
                    }
                    else
                    {
                        oLI.StartQuoteDate = DateTime.MinValue;
                        oLI.StartOrderDate = DateTime.MinValue;
                        oLI.StartShipDate = DateTime.MinValue;
                        oLI.StopQuoteDate = DateTime.MinValue;
                        oLI.StopOrderDate = DateTime.MinValue;
                        oLI.StopShipDate = DateTime.MinValue;
                    }

                    // These are replaced on each pass, so the last mull group's accessory data
                    // remains.
                    oLI.ManagedAccessoryInformationList = new LineItemManagedAccessoryInformationList(mullWindowGroup.CommonDLL.ManagedAccessoryInformationList);
                    oLI.ManagedAccessoryCodeList = mullWindowGroup.CommonDLL.ManagedAccessoryCodeList;
                    oLI.IsManagedAccessory = mullWindowGroup.CommonDLL.IsManagedAccessory || mullWindowGroup.IsManagedAccessory;
                    //try to compensate for data issues, see if we can resolve by adding the single managed accessory value if the value for some reason exists but the list is empty
                    if (oLI.ManagedAccessoryCodeList.Count == 0 && mullWindowGroup.ManagedAccessoryCode.Length > 0)
                    {
                        oLI.ManagedAccessoryCodeList.Add(mullWindowGroup.ManagedAccessoryCode);
                    }

                    // Warranties are replaced only when the group has some, so a later group
                    // without warranties keeps the earlier group's list.
                    if (mullWindowGroup.CommonDLL.WarrantiesAssigned != null)
                    {
                        oLI.Warranties = mullWindowGroup.CommonDLL.WarrantiesAssigned.Clone() as LineItemWarrantyList;
                    }
                    oLI.ExtraFields[3] = mullWindowGroup.CommonDLL.LineItemExtraField3;
                    oLI.ExtraFields[4] = mullWindowGroup.CommonDLL.LineItemExtraField4;

                    oLI.NeedsCustomColor = mullWindowGroup.CommonDLL.NeedsCustomColor;
                    oLI.CustomColorType = mullWindowGroup.CommonDLL.CustomColorType;

                    // Only save custom process notes if the context wanted to ask the question originally.
                    if (BusinessLogicQandA.ContextShowsSpecialOrderNotesQuestion(oWG.WebContext) && oLI.SpecialOrderUnit)
                        oLI.SpecialOrderChangesDocument = mullWindowGroup.CommonDLL.CustomProcessComment;

                    // The rough opening sizes are written back onto the window group. After the
                    // loop they are read into the line's RoughOpening fields, so the last mull
                    // group's values are used.
                    oWG.ROHeight = mullWindowGroup.CommonDLL.ROHeight;
                    oWG.ROWidth = mullWindowGroup.CommonDLL.ROWidth;

                    oLI.Room = mullWindowGroup.CommonDLL.CommentRoomField;
                    // Records the group ID when the room comment was edited, in a list shared with
                    // the rest of the converter.
                    if (mullWindowGroup.CommonDLL.CommentRoomFieldEdited)
                        m_lLineRoomEdited.Add(oWG.ID);

                    oLI.CustomerIsTaxable = mullWindowGroup.CommonDLL.CustomerTaxable;

                    // If any line has a Bill of Material entry associated with it, it gets applied to the line item.
                    if (oLI.SpecialOrderUnit == true)
                        oLI.SpecialOrderBOM = mullWindowGroup.CommonDLL.SpecialOrderBOM;


                    // Cancel and prefinish flags come from whichever group is processed last.
                    oLI.Canceled = mullWindowGroup.CommonDLL.Cancelled;

                    oLI.PKPreFinished = mullWindowGroup.CommonDLL.PKPreFinished;

                    foreach (AppliedPromotion PromotionToSave in mullWindowGroup.CommonDLL.AppliedPromotions)
                    {
                        oLI.AppliedPromotions.Add(PromotionToSave.Clone());
                    }


                    // Frame sizes are converted to float and, like the other scalars, reflect the
                    // last group.
                    oLI.FrameHeight = Convert.ToSingle(mullWindowGroup.CommonDLL.GetHeight());
                    oLI.FrameWidth = Convert.ToSingle(mullWindowGroup.CommonDLL.GetWidth());
                    oLI.EDIString = mullWindowGroup.CommonDLL.EDIString;

                    if (mullWindowGroup.CommonDLL.PricingComplete == false)
                        oLI.PricingComplete = false;   // If any one unit has incomplete pricing, then mark it all as incomplete.

                    oLI.PKExtendedInstallWarranty = mullWindowGroup.CommonDLL.PKExtendedInstallWarranty;
                }             
            }
            oLI.Series = oWG.Series;
            oLI.UnitType = oWG.UnitType;
            oLI.Family = oWG.Family;
            // Categories are cut to length: Category1 to 75 characters, the others to 50. Math.Min
            // keeps Substring within range, so an 80-character Category1 becomes 75 characters and
            // a 20-character one is kept whole.
            if (oWG.Category1 != null)
                oLI.Category1 = oWG.Category1.Substring(0, Math.Min(oWG.Category1.Length, 75));
            if (oWG.Category2 != null)
                oLI.Category2 = oWG.Category2.Substring(0, Math.Min(oWG.Category2.Length, 50));
            if (oWG.Category3 != null)
                oLI.Category3 = oWG.Category3.Substring(0, Math.Min(oWG.Category3.Length, 50));
            if (oWG.Category4 != null)
                oLI.Category4 = oWG.Category4.Substring(0, Math.Min(oWG.Category4.Length, 50));
            if (oWG.Category5 != null)
                oLI.Category5 = oWG.Category5.Substring(0, Math.Min(oWG.Category5.Length, 50));

            clsLineItem firstOldLineItem = null;

            //NOTE - firstOldLineItem is only looked up if the window has a mullgroup - otherwise it stays null
            if (oOldLIM != null && oOldLIM.LineItems.Count > 0 && oMGL.Count > 0)
                firstOldLineItem = this.FindLineByID(new LineItemList(oOldLIM.LineItems), oMGL[0].ID);

            // Shipping, warehouse, weight and assembly data are taken from the window group
            // itself, not from mull groups.
            oLI.ShippingVolume = oWG.ShippingVolume;
            oLI.Warehouse = oWG.WarehouseLocation;
            oLI.Weight = oWG.Weight;
            oLI.AssemblyType = oWG.AssemblyType;
            oLI.LeadTime = -1; // Lead Time calculated later.
            
            oLI.PurchasingLeadTime = -1;
            oLI.Quantity = oWG.Quantity;

            // A quantity of zero on the matching old line is kept, overriding the window group's
            // quantity.
            if (firstOldLineItem != null && firstOldLineItem.Quantity == 0)
            {
                oLI.Quantity = 0;
            }
            oLI.ProductCode = oWG.ProductCode;


            oLI.SendToManufacturing = false; // When quote is converted to Order, this will be set to true if Line Item is complete.            

            // Category Code
            oLI.CategoryCode = oWG.CategoryCode;

            // Colors are copied into a new string list through CopyToStringList.
            oLI.LineColors = CopyToStringList(oWG.LineColors);
            oLI.OnceSpecialOrderApproved = oWG.OnceSpecialOrderApproved;

            // Extra fields 9 and 8 hold the glass and window counts as text; fields 3 and 4 were
            // set from the mull groups above.
            oLI.ExtraFields[9] = oWG.GlassCount().ToString();
            oLI.ExtraFields[8] = oWG.WindowCount().ToString();

            // Order, number and level start at zero. Number is read again after FillLineItemPrice
            // to decide whether this is a zero-number group for the extra data.
            oLI.LineItemOrder = 0;
            oLI.Number = 0;
            oLI.LineLevel = 0;
            oLI.LineItemID = oWG.ID;
            oLI.ConfiguratorID = ConfiguratorID;
            oLI.ConfiguratorType = ZALDETIA.CommonLibrary.ConfiguratorTypes.WindowAndDoor;
            if (!minimalStepsForBOMGeneration)
            {
                oLI.RoughOpeningHeight = (Single)oWG.ROHeight; // Unit measures as inches so this is okay.
                oLI.RoughOpeningWidth = (Single)oWG.ROWidth;    // Unit measures as inches so this is okay.
            
                // POLineItem is checked for null on the new line before the rapid response flag is
                // copied.
                if (oLI.POLineItem != null)
                {
                    oLI.POLineItem.RapidResponse = oWG.RapidResponse;
                }

                // Prices, the old master and the override and lock flags go to FillLineItemPrice,
                // with 0 as the fifth argument.
                FillLineItemPrice(oLI, fBasePrice, fPriceMod, fMultiplier, oOldLIM, 0, KeepOverRidePricing, respectLockSetting, fDealerQuotePrice, KeepOverriddenCustomerPricing, QuoteExchangeRate);
                bool isZeroNumberSecurityGroup = (oLI.Number == 0);
                // Extra data is skipped only for configurator pricing when the config allows it.
                if (!forConfiguratorPricing || !oWG.ParadigmPlusAppConfig.SkipExtraDataXMLForBackgroundPricing) //This can be expensive to generate XML, and we only need it if we're saving something, which we don't when pricing in the background.
                {
                    string extraData = GenerateLineItemExtraData(oWG, isZeroNumberSecurityGroup);
                    // For configurator pricing the extra data is kept as an ExtraData object;
                    // otherwise it is stored as the raw string.
                    if (forConfiguratorPricing)
                        oLI.ExtraDataClass = new ZALDETIA.CommonLibrary.ExtraData(extraData);
                    else
                        oLI.ExtraData = extraData;                    
                }
            }

            // The line is added to the master before return, so the caller receives an item
            // already in oLIM.
            oLIM.AddLineItem(oLI);

            return oLI;
        }

        /// <summary>
        /// Groups the window group together and adds the total to the line
        /// </summary>
        private void GetPricingForParent(MullWindowGroupList oMGL, clsLineItem oLI, clsLineItemMaster oOldLIM, bool KeepOverRidePricing, bool respectLockSetting, bool KeepOverriddenCustomerPricing)
        {
            // Rebuilds the parent line's price from every mull group in oMGL using the same
            // accumulation as ProcessWindowGroup. Unlike that method, it does not copy discount
            // codes, dates or any non-price fields.
            float fBasePrice = 0;
            float fPriceMod = 0;
            float fMultiplier = 0;
            float fDealerQuotePrice = 0;
            double QuoteExchangeRate = 0;

            // Make sure we only put the pricing modifiers on once.
            oLI.PricingModifiers.Clear();
            // Clearing first means repeated calls replace the lists rather than adding the same
            // modifiers again.
            oLI.PricingModifiersCustomer.Clear();
            oLI.Discounts.Clear();
            oLI.CostMods.Clear();
            oLI.AppliedPromotions.Clear();


            // Every group is summed, so two units priced 100 and 150 give a base total of 250
            // before CalculatePrice adjusts it.
            foreach (AMullWindowGroup mullWindowGroup in oMGL)
            {
               
                // Add up the prices of each unit.
                fBasePrice += Convert.ToSingle(mullWindowGroup.CommonDLL.BasePrice);
                fDealerQuotePrice += Convert.ToSingle(mullWindowGroup.CommonDLL.DealerQuotePrice);
                CalculatePrice(ref fBasePrice, ref fPriceMod, ref fMultiplier, ref QuoteExchangeRate, mullWindowGroup.CommonDLL);


                // Add price and cost modifiers
                foreach (clsNameValueVisible modifier in mullWindowGroup.CommonDLL.PricingModifiers)
                {
                    clsNameValueVisible newModifier = (clsNameValueVisible)modifier.Clone();

                    newModifier.Custom = false;   // All modifiers from CommonDLL are not custom or overridden.
                    newModifier.Override = false;
                    oLI.PricingModifiers.Add(newModifier);
                }

                foreach (clsNameValueVisible modifier in mullWindowGroup.CommonDLL.CustomerPricingModifiers)
                {
                    clsNameValueVisible newModifier = (clsNameValueVisible)modifier.Clone();

                    newModifier.Custom = false;   // All modifiers from CommonDLL are not custom or overridden.
                    newModifier.Override = false;
                    oLI.PricingModifiersCustomer.Add(newModifier);
                }

                foreach (clsNameValueVisible modifier in mullWindowGroup.CommonDLL.Discounts)
                {
                    clsNameValueVisible newModifier = (clsNameValueVisible)modifier.Clone();

                    newModifier.Custom = false;   // All modifiers from CommonDLL are not custom or overridden.
                    newModifier.Override = false;
                    oLI.Discounts.Add(newModifier);
                }

                foreach (clsNameValueVisible modifier in mullWindowGroup.CommonDLL.CostModifiers)
                {
                    clsNameValueVisible newModifier = (clsNameValueVisible)modifier.Clone();

                    newModifier.Custom = false;   // All modifiers from CommonDLL are not custom or overridden.
                    newModifier.Override = false;
                    oLI.CostMods.Add(newModifier);
                }

                foreach (AppliedPromotion PromotionToSave in mullWindowGroup.CommonDLL.AppliedPromotions)
                {
                    oLI.AppliedPromotions.Add(PromotionToSave.Clone());
                }
            }


            // The totals go through the same FillLineItemPrice call as a new line, with the same
            // override and lock flags.
            FillLineItemPrice(oLI, fBasePrice, fPriceMod, fMultiplier, oOldLIM, 0, KeepOverRidePricing, respectLockSetting, fDealerQuotePrice, KeepOverriddenCustomerPricing, QuoteExchangeRate);
        }

        /// <summary>
        /// Copies special-order drawings saved on the line items back onto the window group. With
        /// one line, the drawings themselves are loaded. With several lines, only the master's
        /// drawing is loaded; per-line drawings are marked as present with a null drawing.
        /// </summary>
        private void FillSpecialUnitDrawing(clsLineItemMaster oLIM, AWindowGroup oWG)
        {
            // Reset first, so the flag ends true only when some special drawing is found.
            oWG.HaveSpecialOrderDrawing = false;

            // With a single line that has no additional drawings, that line's own special drawing
            // is used. Otherwise each additional drawing is checked.
            if (oLIM.LineItems.Count == 1)
            {
                //We have two additional drawings if a clsMullWindowGroup has mulls - so we have two security groups
                clsLineItem itemToCheck = (clsLineItem)oLIM.LineItems[0];

                if (itemToCheck.AdditionalDrawings.Count == 0)
                {
                    oWG.HaveSpecialOrderDrawing = itemToCheck.SpecialUnitDrawingSet;

                    if (itemToCheck.SpecialUnitDrawingSet)
                        oWG.SpecialOrderDrawing = new PrimeConverter().ConvertStreamToPrimes(itemToCheck.SpecialUnitDrawing);
                }
                else
                {
                    foreach (LineItemDrawing lineItemDrawing in itemToCheck.AdditionalDrawings)
                    {
                        // The primary drawing is first refreshed from its line, so its
                        // special-drawing data matches the line before it is checked.
                        if (lineItemDrawing.Primary)
                            lineItemDrawing.FillFromLineItem(itemToCheck);

                        if (lineItemDrawing.SpecialUnitDrawingSet)
                        {
                            // The section is rebuilt from the stored number, name and primary
                            // flag, and its drawing is set on the group.
                            DrawingSection drawingSection = new DrawingSection(lineItemDrawing.DrawingSection, lineItemDrawing.Name, true, lineItemDrawing.Primary);
                            oWG.SetSpecialOrderDrawing(drawingSection, new PrimeConverter().ConvertStreamToPrimes(lineItemDrawing.SpecialUnitDrawing));
                        }
                    }
                }
            }
            else
            {
                // A special drawing on the master takes precedence; only without one are the
                // individual lines examined.
                if (oLIM.SpecialUnitDrawingSet)
                {
                    oWG.HaveSpecialOrderDrawing = true;
                    oWG.SpecialOrderDrawing = new PrimeConverter().ConvertStreamToPrimes(oLIM.SpecialUnitDrawing);
                }
                else
                {
                    foreach (clsLineItem itemToCheck in oLIM.LineItems)
                    {
                        if (itemToCheck.AdditionalDrawings.Count == 0)
                        {
                            if (itemToCheck.SpecialUnitDrawingSet)
                            {
                                oWG.HaveSpecialOrderDrawing = true;
                                // Only presence is recorded here; the drawing itself is left null.
                                oWG.SpecialOrderDrawing = null;
                            }
                        }
                        else
                        {
                            foreach (LineItemDrawing lineItemDrawing in itemToCheck.AdditionalDrawings)
                            {
                                if (lineItemDrawing.Primary)
                                    lineItemDrawing.FillFromLineItem(itemToCheck);

                                if (lineItemDrawing.SpecialUnitDrawingSet)
                                {
                                    DrawingSection drawingSection = new DrawingSection(lineItemDrawing.DrawingSection, lineItemDrawing.Name, true, lineItemDrawing.Primary);
                                    // Each flagged section is registered with a null drawing,
                                    // marking it as present without loading its primes.
                                    oWG.SetSpecialOrderDrawing(drawingSection, null);
                                }
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Searches depth first in list order, checking each line before its children, and returns
        /// the first line whose ID matches, or null. Example: with top lines A (child B) and C, a
        /// search for B checks A, finds B among A's children and never visits C.
        /// </summary>
        private clsLineItem FindLineByID(LineItemList lLines, Guid LineItemID)
        {
            clsLineItem lMatchedLine = null;
            // The loop also stops once a match is found, so a nested result is not overwritten by
            // later siblings.
            for (int index = 0; lMatchedLine == null && index < lLines.Count; index++)
            {
                clsLineItem line = (clsLineItem)lLines[index];

                if (line.LineItemID == LineItemID)
                    lMatchedLine = line;
                else
                    lMatchedLine = FindLineByID(line.LineItems, LineItemID);
            }

            return lMatchedLine;
        }

    }
}
