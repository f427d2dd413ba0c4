using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Timers;
using System.Windows.Forms;
using System.Configuration;
using System.Web;
using System.Xml.XPath;
using System.Xml.Schema;
using WallLib.IWLib;
using ZALDETIA.Interface.ValidationInterface;
using ZALDETIA.ClassLibrary;
using ZALDETIA.CommonLibrary;
using DorroTo.RenderControl;
using DorroTo.RenderControl.Primes;
using ZALDETIA.CommonLibrary.Reports;
using ZALDETIA.CommonLibrary.ACost;
using ZALDETIA.CommonLibrary.ACost.Core;
using ZALDETIA.CommonLibrary.CommonDataEntrySearch;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.PricingData;
using ZALDETIA.CommonLibrary.PriceList;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.User;
using ZALDETIA.WindowClassLibrary;
using ZALDETIA.WindowClassLibrary.DataContainers;
using ZALDETIA.WindowClassLibrary.Factories;
using ZALDETIA.WindowClassLibrary.PriceListServices;
using ZALDETIA.DBMagCommonPC;
using System.Text.RegularExpressions;
using ZALDETIA.CommonLibrary.Utilities;
using System.ServiceProcess;
using System.ServiceModel;
using ZALDETIA.WebServicesCommon;
using ZALDETIA.WindowClassLibrary.Validation.ErrorObjects;
using ZALDETIA.Common.ExceptionLogging.PKLog;
using ZALDETIA.CommonLibrary.SSASDataAccessObjects;

namespace WeltaRia
{
	public partial class Convertor : IDisposable
	{
        #region Private Methods, Validations, Post Pricing, and Price Calculations

        /// <summary>
        /// This looks at the lines drawings and ensures that we have a primary drawing. The old application might create an empty drawing section for a primary
        /// drawing, but the new application will provide none. If none exist we need to create one flagged as primary.
        /// This is the method that will create that drawing section if it doesn't exist.
        /// </summary>
        /// <param name="lDrawingSections">A list of drawings to check. This can be null.</param>
        /// <returns>A new list of drawing sections to save to, or null.</returns>
        private DrawingSectionList GetAndValidateAdditionalDrawingsToSave(DrawingSectionList lDrawingSections)
        {
            if (lDrawingSections == null)
                return null;

            // Both lookups run on the full list before it is narrowed to the drawings being saved.
            // This lets a primary drawing that is not flagged to save still be found, so the
            // SaveToLineItem check below can reject it.
            DrawingSection defaultDrawing = lDrawingSections.FindByDrawMeNumber(0); //Prior versions made this the one that is primary
            DrawingSection primaryDrawing = lDrawingSections.FindPrimaryOnLine();
            lDrawingSections = lDrawingSections.GetDrawingsToSave();
            // Nothing flagged to save means there is nothing to store, so the caller gets null
            // rather than an empty list.
            if (lDrawingSections.Count == 0)
                return null;

            else if (lDrawingSections.Count == 1 && lDrawingSections[0].PrimaryOnLineItem && lDrawingSections[0].DrawMeNumber == 0) // If there is only the default drawing which is set as the primary, there is no need to save additional drawings
                return null;

            //Check each to see if we have a default with the right numbering and that if we have no primary drawings that we create one.
            else if (primaryDrawing == null) //uh oh, this one should be flagged as primary.
            {
                // A drawing numbered 0 with no primary flag on any drawing is treated as a broken
                // setup. A default drawing is created only when drawing 0 is absent too.
                if (defaultDrawing == null)
                {
                    // The created default becomes the primary and is added after filtering, so it
                    // always goes through the number checks below. If its number matches a saved
                    // drawing's number, the loop throws.
                    primaryDrawing = defaultDrawing = DrawingSection.GetApplicationDefault();
                    lDrawingSections.Add(defaultDrawing);
                }
                else
                    throw new ApplicationException("The configuration has multiple drawings but none of them are flagged as the primary drawing for the line. At least one must be primary.");
            }
            else if (!primaryDrawing.SaveToLineItem)
                throw new ApplicationException("The primary drawing " + primaryDrawing.DisplayName + " is set up incorrectly. It must be flagged to save to the line item.");

            //Check the numbers
            List<int> lDrawMeNumbersFound = new List<int>(lDrawingSections.Count);
            // Rules enforced here: each DrawMeNumber appears once, and only the drawing whose
            // number matches the primary's may be flagged primary. The first breach of either rule
            // throws.
            foreach (DrawingSection ds in lDrawingSections)
            {
                if (lDrawMeNumbersFound.Contains(ds.DrawMeNumber))
                    throw new ApplicationException("The configuration has two drawings that use the same drawing number " + ds.DrawMeNumber.ToString()
                        + ", including " + ds.DisplayName + ". The numbers must be unique.");

                // Primary drawings are compared by DrawMeNumber rather than by reference. This is
                // only sound because the duplicate-number check above has already passed for every
                // earlier drawing.
                if (ds.PrimaryOnLineItem && ds.DrawMeNumber != primaryDrawing.DrawMeNumber)
                    throw new ApplicationException("The configuration has two drawings that are marked as the line's primary drawing. This is not allowed. Drawing " +
                        ds.DisplayName + " " + ds.DrawMeNumber.ToString() + " and drawing " + primaryDrawing.DisplayName + " " + primaryDrawing.DrawMeNumber.ToString() + " are both primary.");

                lDrawMeNumbersFound.Add(ds.DrawMeNumber);
            }

            // The returned list is the filtered one, plus the default drawing when one was
            // created.
            return lDrawingSections;
        }

        /// <summary>
        /// Depth-first search through nested line items. The loop condition stops at the first
        /// match, and the result is null when no line at any depth has the ID.
        /// </summary>
        private clsLineItem FindLineByID(LineItemList lLines, Guid LineItemID)
        {
            clsLineItem foundLine = null;
            for (int i = 0; (foundLine == null) && (i < lLines.Count); i++)
            {
                clsLineItem li = lLines[i];
                if (li.LineItemID == LineItemID)
                    foundLine = li;
                else
                    foundLine = FindLineByID(li.LineItems, LineItemID);
            }

            return foundLine;
        }

        ///<summary>Fill the special unit drawing from a line item.</summary>
        private void FillSpecialUnitDrawing(clsLineItemMaster oLIM, AWindowGroup oWG)
        {
            // Cleared first so that a flag from earlier data does not survive when no drawing is
            // found below.
            oWG.HaveSpecialOrderDrawing = false;

            //Find a root line to get the drawing off of.
            clsLineItem rootLine;
            // With exactly one root line the drawing comes from that line. With zero or several
            // roots, the master's own serialized drawing is used instead.
            if (oLIM.LineItems.Count == 1) //A line item master with just one root item
            {
                rootLine = (clsLineItem)oLIM.LineItems[0];
                if (rootLine.AdditionalDrawings.Count == 0)
                {
                    oWG.HaveSpecialOrderDrawing = rootLine.SpecialUnitDrawingSet; //Set to true or false.
                    if (rootLine.SpecialUnitDrawingSet)
                        oWG.SpecialOrderDrawing = new PrimeConverter().ConvertStreamToPrimes(rootLine.SpecialUnitDrawing);
                }
                else//We have drawings stored in the database, fill from each
                {
                    foreach (LineItemDrawing oLID in rootLine.AdditionalDrawings)
                    {
                        // The primary drawing is filled from the line item before its
                        // SpecialUnitDrawingSet flag is read, so that flag reflects the line's
                        // data.
                        if (oLID.Primary)
                            oLID.FillFromLineItem(rootLine);
                        if (oLID.SpecialUnitDrawingSet)
                        {
                            // The third argument is always true here, because any drawing read
                            // back from the database was saved to the line item.
                            ZALDETIA.ClassLibrary.DrawingSection ds = new DrawingSection(oLID.DrawingSection, oLID.Name, true, oLID.Primary); //SaveToLineItem always true for a drawing retrieved from DB, IsPrimaryDrawing only true for the a drawing with a sequence number of 0.
                            oWG.SetSpecialOrderDrawing(ds, new PrimeConverter().ConvertStreamToPrimes(oLID.SpecialUnitDrawing));
                        }
                    }
                }
            }
            else //A line item master with more than one root item (or none) which means just the serialized special unit drawing
            {
                // The master's flag takes precedence. The individual root lines are only examined
                // when the master has no drawing set.
                if (oLIM.SpecialUnitDrawingSet)
                {
                    oWG.HaveSpecialOrderDrawing = true;
                    oWG.SpecialOrderDrawing = new PrimeConverter().ConvertStreamToPrimes(oLIM.SpecialUnitDrawing);
                }
                else //if oLIM set false, see if out line items say otherwise
                {
                    foreach (clsLineItem oLI in oLIM.LineItems)
                    {
                        if (oLI.AdditionalDrawings.Count == 0)
                        {
                            if (oLI.SpecialUnitDrawingSet)
                            {
                                oWG.HaveSpecialOrderDrawing = true;
                                // Only the presence of a special-order drawing is recorded here.
                                // The drawing itself is left null rather than converted.
                                oWG.SpecialOrderDrawing = null;
                            }
                        }
                        else
                        {
                            foreach (LineItemDrawing oLID in oLI.AdditionalDrawings)
                            {
                                if (oLID.Primary)
                                    oLID.FillFromLineItem(oLI);
                                if (oLID.SpecialUnitDrawingSet)
                                {
                                    ZALDETIA.ClassLibrary.DrawingSection ds = new DrawingSection(oLID.DrawingSection, oLID.Name, true, oLID.Primary); //SaveToLineItem always true for a drawing retrieved from DB, IsPrimaryDrawing only true for the a drawing with a sequence number of 0.
                                    // As with single-line drawings, the section is registered, but
                                    // no primes are passed for it.
                                    oWG.SetSpecialOrderDrawing(ds, null);
                                }
                            }
                        }
                    }
                }
            }
        }

        private void GetPricingForParent(MullWindowGroupList oMGL, clsLineItem oLI, clsLineItemMaster oOldLIM, bool KeepOverRidePricing, bool respectLockSetting, bool KeepOverriddenCustomerPricing)
        {
            // These totals add up over every mull group in the list. CalculatePrice updates them
            // by ref, so the order of the adds matters.
            float fTotalPricing = 0, fCostModTotalPricing = 0, cumulativeHiddenPriceMod = 0, fDealerQuotePrice = 0;
            double overridePricingDollars = 0;
            // Cleared before the loop so a repeat call does not add the same modifiers, discounts,
            // cost mods and promotions twice.
            oLI.PricingModifiers.Clear();
            oLI.PricingModifiersCustomer.Clear();
            oLI.Discounts.Clear();
            oLI.CostMods.Clear();
            oLI.AppliedPromotions.Clear();
            foreach (AMullWindowGroup oMulLI in oMGL)
            {
                // Each base price is added to the running total before CalculatePrice sees it, so
                // modifiers work on a total that already includes this unit.
                fTotalPricing += Convert.ToSingle(oMulLI.CommonDLL.BasePrice);
                fDealerQuotePrice += Convert.ToSingle(oMulLI.CommonDLL.DealerQuotePrice);
                CalculatePrice(ref fTotalPricing, ref fCostModTotalPricing, ref cumulativeHiddenPriceMod, ref overridePricingDollars, oMulLI.CommonDLL);
                foreach (clsNameValueVisible n in oMulLI.CommonDLL.PricingModifiers)
                {
                    // Cloned so the line item does not share entries with the unit. Custom and
                    // Override are forced off, so copied entries always read as generated rather
                    // than user-entered.
                    clsNameValueVisible temp = (clsNameValueVisible)n.Clone();
                    temp.Custom = false;                    //Never should be the case
                    temp.Override = false;					//Never should be the case
                    oLI.PricingModifiers.Add(temp);
                }
                foreach (clsNameValueVisible n in oMulLI.CommonDLL.CustomerPricingModifiers)
                {
                    clsNameValueVisible temp = (clsNameValueVisible)n.Clone();
                    temp.Custom = false;                    //Never should be the case
                    temp.Override = false;					//Never should be the case
                    oLI.PricingModifiersCustomer.Add(temp);
                }
                foreach (clsNameValueVisible n in oMulLI.CommonDLL.Discounts)
                {
                    clsNameValueVisible temp = (clsNameValueVisible)n.Clone();
                    temp.Custom = false;                    //Never should be the case
                    temp.Override = false;					//Never should be the case
                    oLI.Discounts.Add(temp);
                }
                foreach (clsNameValueVisible n in oMulLI.CommonDLL.CostModifiers)
                {
                    clsNameValueVisible temp = (clsNameValueVisible)n.Clone();
                    temp.Custom = false;                    //Never should be the case
                    temp.Override = false;					//Never should be the case
                    oLI.CostMods.Add(temp);
                }
                foreach (AppliedPromotion appliedPromo in oMulLI.CommonDLL.AppliedPromotions)
                    oLI.AppliedPromotions.Add(appliedPromo.Clone());
            }
            // Prices the parent line from the totals of all its child groups.
            FillLineItemPrice(oLI, fTotalPricing, fCostModTotalPricing, cumulativeHiddenPriceMod, oOldLIM, 0, KeepOverRidePricing, respectLockSetting, fDealerQuotePrice, KeepOverriddenCustomerPricing, overridePricingDollars);
        }

        /// <summary>Processes the given window group and all of it's children.
        /// This processes the window group as it currently is, NOT how it will necessarily appear on the buyer's end if multiple
        /// gliding units or a parent item is being used.
        /// </summary>
        /// <param name="oWG">The window group to process.</param>
        /// <param name="oLIM">The object which the window group is to be saved to.</param>
        /// <param name="LineNumber">The int in which the line number is to be incremented.</param>
        /// <param name="ConfiguratorID">The GUID ID assigned by Configurator to the configurator which is used to run through asmx services.</param>
        /// <param name="oOldLIM">The line item master from which we can extract sequence and display order values.</param>
        /// <param name="UserObject">User object for the user which is running the configurator.</param>
        /// <param name="AppConfig">Application Configuration class.</param>
        /// <param name="KeepOverRidePricing">Inidcates whether or not we are to keep or override the old pricing.</param>
        private clsLineItem ProcessWindowGroup(AWindowGroup oWG, clsLineItemMaster oLIM, ref int LineNumber, Guid ConfiguratorID, clsLineItemMaster oOldLIM, User.clsUser UserObject, ParadigmPlusAppConfig AppConfig, bool KeepOverRidePricing, bool bAnyUnitsHaveCustomProcess, MullWindowGroupList oMGL, bool respectLockSetting, bool KeepOverriddenCustomerPricing, bool ForBOMGeneration, bool CalculatePKLimitations, BackgroundWorker worker, bool forConfiguratorPricing)
        {
			float fTotalPricing = 0, fCostModTotalPricing = 0, cumulativePriceModification = 0, fDealerQuotePrice = 0;
			double overridePricingDollars = 0;
            clsLineItem oLineItem = new clsLineItem();
			
			// Drawing, description, limitation and extra-data fields are filled only outside BOM
			// generation.
			if(!ForBOMGeneration)//We only need this information for the MDN
            {
				oLineItem.SerializedDrawingPrimes = oLIM.SerializedDrawingPrimes;

                oLineItem.UnitDrawingHashCode = oLIM.UnitDrawingHashCode;
                oLineItem.UnitDrawingHashCheckDigit = oLIM.UnitDrawingHashCheckDigit;
                if (oWG.Description != null)
                    oLineItem.Description = oWG.Description;

                oLineItem.DescriptionXML = clsBrokenOutDescriptionHelper.GetSerialization(oWG.BrokenOutDescriptions, true);

                oLineItem.SpecialOrderUnit = bAnyUnitsHaveCustomProcess;

                // Limitations are skipped only when both conditions hold: this is configurator
                // pricing, and the config asks to skip them in background pricing.
                if (!forConfiguratorPricing || !oWG.ParadigmPlusAppConfig.SkipLimitationsForBackgroundPricing)
                    oLineItem.Limitations = Limitations.GetSerialization(oWG.CalcAllLimitations(true, false, false, CalculatePKLimitations));
            }
            // Starts true. Any unit whose pricing is incomplete turns it false below, and nothing
            // turns it back. Under BOM generation it stays true.
            oLineItem.PricingComplete = true;
			if(!ForBOMGeneration)
            {
				// Most fields set in this loop are overwritten on each pass, so the last mull
				// group's values win. Prices, modifiers, discounts and promotions add up across
				// groups, and dates are merged.
				foreach(AMullWindowGroup oMulLI in oMGL)
                {
                    //Assert that descriptions get calculated if we don't do this earlier (in use, during MDN and from the Pricing Service)
                    if (!forConfiguratorPricing || !oWG.ParadigmPlusAppConfig.SkipDescriptionsForBackgroundPricing)
                    {
                        // A failure in description generation is shown to the user but does not
                        // stop this unit from being priced.
                        try
                        {
                            DateTime performanceStartTime = DateTime.Now;
                            oMulLI.CommonDLL.GenerateDescriptions();
                            if (m_oConfigApp != null && m_oConfigApp.RecordPerformanceData && ZALDETIA.CommonLibrary.PerformanceData.AddPerformanceDataStatic.AddPerformanceDataObject != null)
                            {
                                ZALDETIA.CommonLibrary.PerformanceData.AddPerformanceDataStatic.AddPerformanceDataObject.InsertConfiguratorPerformanceRecordTimed(performanceStartTime, DateTime.Now, ZALDETIA.CommonLibrary.PerformanceData.TimedInfoOperation.GenerateDescriptions, true, ConfiguratorTypes.Residential, Windowset.GetIdentifierForWindowSetList(oWG.WindowSets),
                                    m_oConfigApp.ConfiguratorSessionID, m_bForCombinedProductSelectionAndDEC, oMulLI.DataAccess.CurrentBrandID);
                            }
                        }
                        catch (Exception ex)
                        {
                            ZALDETIA.PKError.clsPKError oError = new ZALDETIA.PKError.clsPKError();
                            oError.DisplayError(ex);
                        }
                    }
					// The base price is added before CalculatePrice so its modifiers apply to a
					// total that includes this unit.
					fTotalPricing += Convert.ToSingle(oMulLI.CommonDLL.BasePrice);
					fDealerQuotePrice += Convert.ToSingle(oMulLI.CommonDLL.DealerQuotePrice);
					CalculatePrice(ref fTotalPricing, ref fCostModTotalPricing, ref cumulativePriceModification, ref overridePricingDollars, oMulLI.CommonDLL);
					foreach (clsNameValueVisible n in oMulLI.CommonDLL.PricingModifiers)
                    {
                        clsNameValueVisible temp = (clsNameValueVisible)n.Clone();
						temp.Custom = false;                //Never should be the case
						temp.Override = false;				//Never should be the case
						oLineItem.PricingModifiers.Add(temp);
                    }
					foreach (clsNameValueVisible n in oMulLI.CommonDLL.CustomerPricingModifiers)
                    {
                        clsNameValueVisible temp = (clsNameValueVisible)n.Clone();
						temp.Custom = false;                //Never should be the case
						temp.Override = false;				//Never should be the case
						oLineItem.PricingModifiersCustomer.Add(temp);
                    }
					foreach (clsNameValueVisible n in oMulLI.CommonDLL.Discounts)
                    {
                        clsNameValueVisible temp = (clsNameValueVisible)n.Clone();
						temp.Custom = false;                //Never should be the case
						temp.Override = false;				//Never should be the case
						oLineItem.Discounts.Add(temp);
                    }
                    // A fresh DiscountCode is built field by field, with its pricing modifiers
                    // copied one at a time, rather than added as the same object.
                    foreach (DiscountCode code in oMulLI.CommonDLL.DiscountCodes)
                    {
                        DiscountCode codeToAdd = new DiscountCode();
                        codeToAdd.ID = code.ID;
                        codeToAdd.Name = code.Name;
                        codeToAdd.AutoGenerated = code.AutoGenerated;
                        foreach (string modifier in code.GetPricingModifiers())
                            codeToAdd.AddPricingModifier(modifier);
                        oLineItem.DiscountCodes.Add(codeToAdd);
                    }
					foreach (clsNameValueVisible n in oMulLI.CommonDLL.CostModifiers)
                    {
                        clsNameValueVisible temp = (clsNameValueVisible)n.Clone();
						temp.Custom = false;                //Never should be the case
						temp.Override = false;				//Never should be the case
						oLineItem.CostMods.Add(temp);
                    }
                    if (AppConfig.UseProductGroupDates)
                    {
                        DateTime startQuoteDate = oMulLI.StartQuoteDate, startOrderDate = oMulLI.StartOrderDate, startShipDate = oMulLI.StartShipDate, 
                            stopQuoteDate = oMulLI.StopQuoteDate, stopOrderDate = oMulLI.StopOrderDate, stopShipDate = oMulLI.StopShipDate;

                        //Overall dates for a window group is the latest start date and the earliest end date. But only if one of them is set.
                        if (startQuoteDate != DateTime.MinValue && (oLineItem.StartQuoteDate == DateTime.MinValue || oLineItem.StartQuoteDate < startQuoteDate))
                            oLineItem.StartQuoteDate = startQuoteDate;

                        if (startOrderDate != DateTime.MinValue && (oLineItem.StartOrderDate == DateTime.MinValue || oLineItem.StartOrderDate < startOrderDate))
                            oLineItem.StartOrderDate = startOrderDate;

                        if (startShipDate != DateTime.MinValue && (oLineItem.StartShipDate == DateTime.MinValue || oLineItem.StartShipDate < startShipDate))
                            oLineItem.StartShipDate = startShipDate;


                        // A stop date replaces the line's when it is earlier. The explicit
                        // MinValue test is needed because an unset stop is smaller than any real
                        // date and would never be replaced by the > test. For example, stops on
                        // days 40 and 30 give day 30.
                        if (stopQuoteDate != DateTime.MinValue && (oLineItem.StopQuoteDate > stopQuoteDate || ((oLineItem.StopQuoteDate == DateTime.MinValue) && (stopQuoteDate != DateTime.MinValue))))
                            oLineItem.StopQuoteDate = stopQuoteDate;

                        if (stopOrderDate != DateTime.MinValue && (oLineItem.StopOrderDate > stopOrderDate || ((oLineItem.StopOrderDate == DateTime.MinValue) && (stopOrderDate != DateTime.MinValue))))
                            oLineItem.StopOrderDate = stopOrderDate;

                        if (stopShipDate != DateTime.MinValue && (oLineItem.StopShipDate > stopShipDate || ((oLineItem.StopShipDate == DateTime.MinValue) && (stopShipDate != DateTime.MinValue))))
                            oLineItem.StopShipDate = stopShipDate;
                    }
                    else
                    {
                        // With product group dates off, every date is reset to unset on every
                        // pass.
                        oLineItem.StartQuoteDate = DateTime.MinValue;
                        oLineItem.StartOrderDate = DateTime.MinValue;
                        oLineItem.StartShipDate = DateTime.MinValue;
                        oLineItem.StopQuoteDate = DateTime.MinValue;
                        oLineItem.StopOrderDate = DateTime.MinValue;
                        oLineItem.StopShipDate = DateTime.MinValue;
                    }

                    // TFS #2725 & TFS #2583
                    oLineItem.ManagedAccessoryInformationList = new LineItemManagedAccessoryInformationList(oMulLI.CommonDLL.ManagedAccessoryInformationList);
                    oLineItem.ManagedAccessoryCodeList = oMulLI.CommonDLL.ManagedAccessoryCodeList;
                    oLineItem.IsManagedAccessory = oMulLI.CommonDLL.IsManagedAccessory || oMulLI.IsManagedAccessory; // TFS#4320

                    // The unit's own code is used only when the shared list came back empty, so
                    // the list never holds it twice.
                    if (oLineItem.ManagedAccessoryCodeList.Count == 0 && oMulLI.ManagedAccessoryCode.Length > 0) // Only if a managed accessory wasn't already added to the list
                        oLineItem.ManagedAccessoryCodeList.Add(oMulLI.ManagedAccessoryCode);

                    // Left unchanged when the unit has no assigned warranties, so an earlier
                    // group's warranties remain.
                    if (oMulLI.CommonDLL.WarrantiesAssigned != null) // Only if the warranties were already assigned
                        oLineItem.Warranties = oMulLI.CommonDLL.WarrantiesAssigned.Clone();

                    oLineItem.ExtraFields[3] = oMulLI.CommonDLL.LineItemExtraField3;
                    oLineItem.ExtraFields[4] = oMulLI.CommonDLL.LineItemExtraField4;
                    oLineItem.NeedsCustomColor = oMulLI.CommonDLL.NeedsCustomColor;
                    oLineItem.CustomColorType = oMulLI.CommonDLL.CustomColorType;
                    // These end as the last group's rough opening sizes, which are copied to the
                    // line further down.
                    oWG.ROHeight = oMulLI.CommonDLL.ROHeight;
                    oWG.ROWidth = oMulLI.CommonDLL.ROWidth;

                    // we need this so we can populate the comments field on the save to line item.
                    oLineItem.Room = oMulLI.CommonDLL.CommentRoomField;
                    // Recorded by group ID so the edited room text can be told apart later when
                    // the comments are saved.
                    if (oMulLI.CommonDLL.CommentRoomFieldEdited)
                        m_lLineRoomEdited.Add(oWG.ID);

					oLineItem.CustomerIsTaxable = oMulLI.CommonDLL.CustomerTaxable;

                    if (oLineItem.SpecialOrderUnit)
                        oLineItem.SpecialOrderBOM = oMulLI.CommonDLL.SpecialOrderBOM;

                    oLineItem.Canceled = oMulLI.CommonDLL.Cancelled;
					oLineItem.PKPreFinished = oMulLI.CommonDLL.PKPreFinished;

					foreach (AppliedPromotion appliedPromo in oMulLI.CommonDLL.AppliedPromotions)
						oLineItem.AppliedPromotions.Add(appliedPromo.Clone());

                    //Sets the line frame height and width
                    oLineItem.FrameHeight = oMulLI.CommonDLL.GetHeight();
                    oLineItem.FrameWidth = oMulLI.CommonDLL.GetWidth();

                    //HACK:Use the EDI string to save the project number
                    oLineItem.EDIString = oMulLI.CommonDLL.EDIString;

                    // One unfinished unit marks the whole line as incomplete.
                    if (!oMulLI.CommonDLL.PricingComplete) //Default is true
                        oLineItem.PricingComplete = false;

                    oLineItem.PKExtendedInstallWarranty = oMulLI.CommonDLL.PKExtendedInstallWarranty;
                }
            }
			oLineItem.Series = oWG.Series;
            oLineItem.UnitType = oWG.UnitType;
			oLineItem.Family = oWG.Family;

			//Parent will not know what category1 will be.  Need to trim these field to what Window Configurator states is it's max length.
			if (oWG.Category1 != null) oLineItem.Category1 = oWG.Category1.Substring(0, Math.Min(oWG.Category1.Length, 75));
			if (oWG.Category2 != null) oLineItem.Category2 = oWG.Category2.Substring(0, Math.Min(oWG.Category2.Length, 50));
			if (oWG.Category3 != null) oLineItem.Category3 = oWG.Category3.Substring(0, Math.Min(oWG.Category3.Length, 50));
			if (oWG.Category4 != null) oLineItem.Category4 = oWG.Category4.Substring(0, Math.Min(oWG.Category4.Length, 50));
			if (oWG.Category5 != null) oLineItem.Category5 = oWG.Category5.Substring(0, Math.Min(oWG.Category5.Length, 50));

            clsLineItem oOldLI = null;
            // The previous line is matched by the first mull group's ID, searching nested lines as
            // well. No old master, no old lines, or no groups means there is no match.
            if (oOldLIM != null && oOldLIM.LineItems.Count > 0 && oMGL.Count > 0)
            {
                oOldLI = FindLineByID(new LineItemList(oOldLIM.LineItems), oMGL[0].ID);
            }

            oLineItem.ShippingVolume = oWG.ShippingVolume;
            oLineItem.Warehouse = oWG.WarehouseLocation;
            oLineItem.Weight = oWG.Weight;
            oLineItem.AssemblyType = oWG.AssemblyType;

            // Lead times start at -1. Nothing in this method sets them otherwise.
            oLineItem.LeadTime = -1;
            oLineItem.PurchasingLeadTime = -1;
            oLineItem.Quantity = oWG.Quantity;
            // A quantity of zero on the previous line is kept, overriding the group's quantity.
            if (oOldLI != null && oOldLI.Quantity == 0)
                oLineItem.Quantity = 0;
            oLineItem.ProductCode = oWG.ProductCode;

			oLineItem.SendToManufacturing = false;
            oLineItem.CategoryCode = oWG.CategoryCode;
            oLineItem.LineColors = CopyToStringList(oWG.LineColors);
            oLineItem.OnceSpecialOrderApproved = oWG.OnceSpecialOrderApproved;
            // Extra field 9 holds the glass count and field 8 the window count, both as strings.
            oLineItem.ExtraFields[9] = oWG.GlassCount().ToString();
            oLineItem.ExtraFields[8] = oWG.WindowCount().ToString();
            oLineItem.LineItemOrder = 0;
            oLineItem.Number = 0;
            oLineItem.LineLevel = 0;
            oLineItem.LineItemID = oWG.ID;
            oLineItem.ConfiguratorID = ConfiguratorID;
            oLineItem.ConfiguratorType = ConfiguratorTypes.Residential;

            //Setting PricingComplete for here is done above, oMGL data is used for calculating the price above
            if (!ForBOMGeneration)
            {
                // These read the sizes copied from the last mull group in the loop above.
                oLineItem.RoughOpeningHeight = (float)oWG.ROHeight;
                oLineItem.RoughOpeningWidth = (float)oWG.ROWidth;

                if (oLineItem.POLineItem != null)
                    oLineItem.POLineItem.RapidResponse = oWG.RapidResponse;

                // Runs after every group has been added in, so the totals and copied modifiers are
                // complete.
                FillLineItemPrice(oLineItem, fTotalPricing, fCostModTotalPricing, cumulativePriceModification, oOldLIM, 0, KeepOverRidePricing, respectLockSetting, fDealerQuotePrice, KeepOverriddenCustomerPricing, overridePricingDollars);

                // Read after FillLineItemPrice so any number it assigns is seen. Otherwise it is
                // still the 0 set above.
                bool lineItemNumberIsZero = oLineItem.Number == 0;

                if (!forConfiguratorPricing || !AppConfig.SkipExtraDataXMLForBackgroundPricing)
                {
                    //Generate the extra data XML for this line item
                    String oExtraDataXML = GenerateLineItemExtraData(oWG, lineItemNumberIsZero);
                    // Configurator pricing keeps a parsed ExtraData object. Other callers store
                    // the raw XML string.
                    if (forConfiguratorPricing)
                        oLineItem.ExtraDataClass = new ExtraData(oExtraDataXML);
                    else
                        oLineItem.ExtraData = oExtraDataXML;
                }
            }
            // The line is added to the master even under BOM generation, where most pricing fields
            // stay unset.
            oLIM.AddLineItem(oLineItem);
            return oLineItem;
        }

        /// <summary>
        /// Handles the pricing logic for each window group, calls the configurator's CommonLibraryDLLHook's
        /// pricing logic.
        /// </summary>
        /// <param name="oWG">The base window group in which this logic is being processed.</param>
        /// <param name="oMWG">The mull window group in which we are running pricing on.</param>
        /// <param name="oLIM">The line item line item master that holds our current line item values for this window group.</param>
        /// <param name="ParentLine">Indicates whether or not this window group is a parent window group or not.</param>
        /// <param name="AppConfig">The application configuration class.</param>
        private void ProcessWindowGroupingPricingLogic(AWindowGroup oWG, AMullWindowGroup oMWG, clsLineItemMaster oLIM, bool ParentLine, bool IsTopLevel, ParadigmPlusAppConfig AppConfig, BackgroundWorker worker, bool forConfiguratorPricing)
        {
            // Only non-parent units are redrawn, and only when the config asks for it.
            if (!ParentLine && AppConfig.DrawMullWindowGroupsWhenProcessingWindowGroupings)
            {
                oMWG.WrappingDLL.DrawMe();
                oMWG.CommonDLL.DrawMe();
            }
            // Parent passes and top-level units skip description generation here.
            if (!ParentLine && !IsTopLevel)
            {
                if (!forConfiguratorPricing || !oWG.ParadigmPlusAppConfig.SkipDescriptionsForBackgroundPricing)
                {
                    try
                    {
                        DateTime performanceStartTime = DateTime.Now;
                        oMWG.CommonDLL.GenerateDescriptions();
                        if (m_oConfigApp != null && m_oConfigApp.RecordPerformanceData && ZALDETIA.CommonLibrary.PerformanceData.AddPerformanceDataStatic.AddPerformanceDataObject != null)
                        {
                            ZALDETIA.CommonLibrary.PerformanceData.AddPerformanceDataStatic.AddPerformanceDataObject.InsertConfiguratorPerformanceRecordTimed(performanceStartTime, DateTime.Now, ZALDETIA.CommonLibrary.PerformanceData.TimedInfoOperation.GenerateDescriptions, true, ConfiguratorTypes.Residential, Windowset.GetIdentifierForWindowSetList(oWG.WindowSets),
                                m_oConfigApp.ConfiguratorSessionID, m_bForCombinedProductSelectionAndDEC, oMWG.DataAccess.CurrentBrandID);
                        }
                    }
                    catch (Exception ex)
                    {
                        ZALDETIA.PKError.clsPKError oError = new ZALDETIA.PKError.clsPKError();
                        oError.DisplayError(ex);
                    }
                }
            }
            try
            {
                // Pricing sees the parent flag only for this call, and it is set back to false
                // afterwards.
                oMWG.CommonDLL.RunningTopLevelPricing = ParentLine;
                DateTime performanceStartTime = DateTime.Now;
                oMWG.CommonDLL.Pricing();
                if (m_oConfigApp != null && m_oConfigApp.RecordPerformanceData && ZALDETIA.CommonLibrary.PerformanceData.AddPerformanceDataStatic.AddPerformanceDataObject != null)
                {
                    ZALDETIA.CommonLibrary.PerformanceData.AddPerformanceDataStatic.AddPerformanceDataObject.InsertConfiguratorPerformanceRecordTimed(performanceStartTime, DateTime.Now, ZALDETIA.CommonLibrary.PerformanceData.TimedInfoOperation.DoPricingLogic, true, ConfiguratorTypes.Residential, Windowset.GetIdentifierForWindowSetList(oWG.WindowSets),
                        m_oConfigApp.ConfiguratorSessionID, m_bForCombinedProductSelectionAndDEC, oWG.DataAccess.CurrentBrandID);
                }
                oMWG.CommonDLL.RunningTopLevelPricing = false;
            }
            catch (Exception ex)
            {
                ZALDETIA.PKError.clsPKError oError = new ZALDETIA.PKError.clsPKError();
                oError.DisplayError(ex);
            }
            // Set even when pricing threw above, so it records that pricing was attempted rather
            // than that it succeeded.
            oMWG.PricingRan = true;
        }

        /// <summary>
        /// Handles and assists with the pricing logic being run for each window group.
        /// </summary>
        /// <param name="oMGL">The current MullWindowGroupList being processed.</param>
        /// <param name="oWG">The base window group that we are referring too.</param>
        /// <param name="oLIM">The line item master that contains this window group's current line item.</param>
        /// <param name="ParentLine">Indicates whether or not this is a parent window group.</param>
        /// <param name="AppConfig">Applicaion's configuration class.</param>
        private void ProcessWindowGroupingPricing(MullWindowGroupList oMGL, AWindowGroup oWG, clsLineItemMaster oLIM, bool ParentLine, ParadigmPlusAppConfig AppConfig, BackgroundWorker worker, bool forConfiguratorPricing)
        {
            // Parent lines get only the first pass, which prices every unit. Other lines price
            // non-composites first and composites in a second pass, so a composite is priced after
            // all of its children.
            ProcessFirstPassForPricingLogic(oMGL, ParentLine, true, oWG, oLIM, AppConfig, worker, forConfiguratorPricing);
            // Checked between passes so a cancel does not begin pricing composites.
            if (worker != null && worker.CancellationPending)
                return;
            if (!ParentLine)
            {
                ProcessSecondPassForPricingLogic(oMGL, true, oWG, oLIM, AppConfig, worker, forConfiguratorPricing);
            }
        }

        /// <summary>
        /// Handles calling the pricing logic for the first pass through. Combined with the second pass handles
        /// the running of pricing logic from the base unit's children so we don't have children referring back
        /// to their composite unit parents.
        /// Will recurse itself.
        /// </summary>
        /// <param name="oMGL">The current MullWindowGroupList being processed.</param>
        /// <param name="ParentLine">Boolean to indicate whether or not this is a parent item.</param>
        /// <param name="oWG">Base Window Group that we are referring too.</param>
        /// <param name="oLIM">Line Item Master containing the current base window group's line item.</param>
        /// <param name="AppConfig">Handle to the configurator's application config class, which contains switches for different behaviors.</param>
        private void ProcessFirstPassForPricingLogic(MullWindowGroupList oMGL, bool ParentLine, bool IsTopLevel, AWindowGroup oWG, clsLineItemMaster oLIM, ParadigmPlusAppConfig AppConfig, BackgroundWorker worker, bool forConfiguratorPricing)
        {
            foreach (AMullWindowGroup oMWG in oMGL)
            {
                if (worker != null && worker.CancellationPending)
                    return;
                // A parent line prices every unit here, composites included. Otherwise composites
                // wait for the second pass.
                if (ParentLine || oMWG.CommonDLL.UnitType != "Composite")
                {
                    ProcessWindowGroupingPricingLogic(oWG, oMWG, oLIM, ParentLine, IsTopLevel, AppConfig, worker, forConfiguratorPricing);
                    if (worker != null && worker.CancellationPending)
                        return;
                }
                // Recursion covers children whether or not the current unit was priced. Children
                // are never top level.
                ProcessFirstPassForPricingLogic(oMWG.Children, ParentLine, false, oWG, oLIM, AppConfig, worker, forConfiguratorPricing);
            }
        }
        /// <summary>
        /// Handles calling the pricing logic for the second pass through. Combined with the first pass handles
        /// the running of pricing logic from the base unit's children so we don't have children referring back
        /// to their composite unit parents.
        /// Will recurse itself.
        /// </summary>
        /// <param name="oMGL">The current MullWindowGroupList being processed.</param>
        /// <param name="oWG">Base Window Group that we are referring too.</param>
        /// <param name="oLIM">Line Item Master containing the current base window group's line item.</param>
        /// <param name="AppConfig">Handle to the configurator's application config class, which contains switches for different behaviors.</param>
        private void ProcessSecondPassForPricingLogic(MullWindowGroupList oMGL, bool IsTopLevel, AWindowGroup oWG, clsLineItemMaster oLIM, ParadigmPlusAppConfig AppConfig, BackgroundWorker worker, bool forConfiguratorPricing)
        {
            foreach (AMullWindowGroup oMWG in oMGL)
            {
                if (worker != null && worker.CancellationPending)
                    return;
                // Only composites are priced here. Their children were already handled in the
                // first pass.
                if (oMWG.CommonDLL.UnitType == "Composite")
                {
                    ProcessWindowGroupingPricingLogic(oWG, oMWG, oLIM, false, IsTopLevel, AppConfig, worker, forConfiguratorPricing);
                    if (worker != null && worker.CancellationPending)
                        return;
                }
                // Children are never top level, and the second pass never runs as a parent line.
                ProcessSecondPassForPricingLogic(oMWG.Children, false, oWG, oLIM, AppConfig, worker, forConfiguratorPricing);
            }
        }

    #endregion

	}
}
