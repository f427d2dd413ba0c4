using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.ComponentModel;
using System.Windows.Forms;
using System.Data.SqlTypes;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.StockUnits;
using DorroTo.RenderControl.Primes;
using WeltaRia.BusinessLogic;
using WeltaRia.Data;


namespace WeltaRia.BusinessLogic
{
    /// <summary>
    /// Converts configured units and rooms to line item masters and back.
    /// </summary>
    public partial class Convertor
    {
        /// <summary>
        /// Label text for a discount the user has overridden, kept as one constant so every use
        /// matches the same string.
        /// </summary>
        private const string OVERRIDDEN_DISCOUNT = "Overridden Discount";

        /// <summary>
        /// Sentinel line number used when a line is not the first configuration; any real minor
        /// number is positive, so this value marks a line that still has to be numbered later.
        /// </summary>
        public const int m_cAssignMeANumber = -999999;

        /// <summary>
        /// Line item IDs whose comment room field was edited on this pass; cleared at the start of
        /// each conversion so results from an earlier unit never leak into the next.
        /// </summary>
        private List<Guid> m_lLineRoomEdited;

        /// <summary>
        /// When true, client stock unit IDs are cleared instead of looked up, and no client SKU is
        /// applied to the master.
        /// </summary>
        private bool m_NoClientStockUnits;

        private ConfiguratorAppObject m_oConfigApp;

        private bool m_bForCombinedProductSelectionAndDEC = false;

        /// <summary>
        /// constructor
        /// </summary>
        /// <param name="noClientStockUnits">include client stock units in the conversion or not</param>
        public Convertor(bool noClientStockUnits, ConfiguratorAppObject configAppObj, bool forCombinedProductSelectionAndDEC)
        {
            m_lLineRoomEdited = new List<Guid>();
            m_NoClientStockUnits = noClientStockUnits;
            m_oConfigApp = configAppObj;
            m_bForCombinedProductSelectionAndDEC = forCombinedProductSelectionAndDEC;
        }

        /// <summary>
        /// Converts the specified window group to a LineItemMaster object that can be used by other applications,
        /// merges with an old LineItemMaster, and preserves any edits that the user has made to the old line
        /// should only be called on the top level window group, always
        /// </summary>
        /// <param name="oWG">Window Group to Evaluate for Conversion</param>
        /// <param name="ConfiguratorID">ConfiguratorID of the quote item, can be null guid</param>
        /// <param name="oOldLIM">The Old Line Item this will be going to (may be Null)</param>
        /// <param name="KeepOverRidePricing">Deteremines if the previously price overrides ar enot to be removed.</param>
        /// <param name="respectLockSetting">Should product editor honor the parts lock setting? If false, 'force unlock' to allow server auto-populate.</param>
        /// <param name="GenerateGroupings">When true, generate mull groups, other information, before converting to line item master</param>
        /// <param name="minimalStepsForBOMGeneration">if just Generate BOMs, don't run expensive steps, not needed that are ran for all other runs</param>
        /// <param name="forConfiguratorPricing">true when pricing runs in the background for the configurator</param>
        /// <param name="nextMinorLineNumber">should be 1 if first configuration, if not the next highest minor number in
        ///                 the LI already (+1 should be the first one avail, etc.)</param>
        /// <param name="includeLeadTimes">true to have price new generate logic for lead times</param>
        /// <returns>New LineItemMaster Object</returns>
        private clsLineItemMaster ConvertWGToLIM(AWindowGroup oWG, Guid ConfiguratorID,
                clsLineItemMaster oOldLIM, bool KeepOverRidePricing, bool respectLockSetting,
                bool KeepOverriddenCustomerPricing, bool GenerateGroupings, bool minimalStepsForBOMGeneration,
                BackgroundWorker worker, bool forConfiguratorPricing, int nextMinorLineNumber, bool includeLeadTimes)
        {
            // Running product ID shared by reference across every grouping and extra line, so IDs
            // stay unique within one master; it starts at 1 on each conversion.
            int oRunningProductID = 1;
            // Reset here so GetCommentRoomEditedLines reports only lines from this conversion.
            m_lLineRoomEdited.Clear();

            clsLineItemMaster retLIM = new clsLineItemMaster(oWG.BaseNumber);
            retLIM.BrandID = oWG.DataAccess.CurrentBrandID;
            retLIM.CentralizedProductFilterRuleVersion = ((IAppDataAccess)oWG.DataAccess).GetCentralizedProductFilterRuleVersion();
            // Never changed in this method, so the master price written from it below is always 0.
            float employeePrice = 0;

            if (GenerateGroupings)
            {
                // Mull groups must exist before extra lines and the BOM are generated, because
                // both read from them.
                oWG.CalcMullWindowGroups(true);
                oWG.GenerateExtraLines();

                // Accumulated with +=, so wrap preferences from the unit add to whatever the new
                // master already holds.
                retLIM.WrapPrefsUsed += oWG.WrapPrefsUsed;
                oWG.CalculateBOM();

                // Cancellation is checked between the expensive steps; a null return means the
                // caller cancelled, not that conversion failed.
                if (worker != null && worker.CancellationPending)
                    return null;
            }

            // Read after the optional regeneration above, so the groups reflect it when
            // GenerateGroupings is true.
            MullWindowGroupList mwgGroups = oWG.GetMullWindowGroups(true);

            // Stock unit reverse lookup is skipped entirely for minimal BOM generation.
            if (!minimalStepsForBOMGeneration)
            {
                // Both branches change the window group before the serialization and hash below,
                // so those pick up the cleared or looked-up stock unit IDs.
                if (m_NoClientStockUnits)
                    oWG.ClearClientStockUnitID();
                else
                    oWG.DoStockUnitReverseLookup();
            }

            // For configurator background pricing, only generate the description when the underlying uifields are changed, which is part of GenerateExtraLines. 
            if (!forConfiguratorPricing || !oWG.ParadigmPlusAppConfig.SkipDescriptionsForBackgroundPricing)
                oWG.GenerateDescription();

            if (worker != null && worker.CancellationPending)
                return null;

            // Left null when background pricing skips the unit config; a null value later leaves
            // UnitConfiguration unset on the new master.
            string unitConfig = null;
            if (!minimalStepsForBOMGeneration)
            {
                // Grille bars are combined before serializing, so the saved configuration holds
                // the combined bars.
                if (oWG.ParadigmPlusAppConfig.AllowGrilleBarTruncation)
                    oWG.CombineGrilleBars(true);

                // For configurator background pricing, only generate the unit config when the underlying uifields are changed, which is part of GenerateExtraLines. 
                if (!forConfiguratorPricing || !oWG.ParadigmPlusAppConfig.SkipUnitConfigForBackgroundPricing)
                    unitConfig = oWG.GetSerialization(true, oWG.DataAccess.PKVersion, false, false);
            }
            else
            {
                // The minimal BOM path copies these from the old master, so oOldLIM must not be
                // null on that path.
                retLIM.UnitConfigurationNative = oOldLIM.UnitConfigurationNative;
                retLIM.NeedFixUnitConfig = oOldLIM.NeedFixUnitConfig;
            }

            if (worker != null && worker.CancellationPending)
                return null;

            if (!minimalStepsForBOMGeneration)
            {
                // For configurator background pricing, only generate the unit config hash when the underlying uifields are changed, which is part of GenerateExtraLines. 
                if (!forConfiguratorPricing || !oWG.ParadigmPlusAppConfig.SkipUnitConfigForBackgroundPricing)
                {
                    // The hash and its check digit are produced together and must always be stored
                    // as a pair.
                    int unitConfigHashCheckDigit = 0;
                    retLIM.UnitConfigurationHashCode = oWG.CalculateHashCode(true, oWG.DataAccess.PKVersion, ref unitConfigHashCheckDigit);
                    retLIM.UnitConfigurationHashCheckDigit = unitConfigHashCheckDigit;
                }
            }
            else
            {
                // Copied as a pair with the check digit, so it stays consistent with the copied
                // configuration.
                retLIM.UnitConfigurationHashCode = oOldLIM.UnitConfigurationHashCode;
                retLIM.UnitConfigurationHashCheckDigit = oOldLIM.UnitConfigurationHashCheckDigit;
            }

            if (!minimalStepsForBOMGeneration)
            {
                // Full unit dimensions are switched on only while the drawing is rendered and
                // captured, and switched off again below, so later drawing calls render without
                // them.
                oWG.DrawEntireUnitDimensions = true;
                oWG.DrawMe();
                // For configurator background pricing, only generate the drawing when the underlying uifields are changed, which is part of GenerateExtraLines. 
                if (!forConfiguratorPricing || !oWG.ParadigmPlusAppConfig.SkipSaveDrawingsForBackgroundPricing)
                {
                    // The same string is both stored as a stream and hashed, so the stored drawing
                    // always matches its hash.
                    string unitDrawing = PrimeConverter.ConvertPrimeToString(oWG.GetPrimeContainers(false));
                    retLIM.SerializedDrawingPrimes = PrimeConverter.ConvertStringToMemoryStream(unitDrawing);

                    int drawingHashCheckDigit;
                    retLIM.UnitDrawingHashCode = DrawingHashing.GetHashCodeForDrawing(unitDrawing, out drawingHashCheckDigit, GetDrawingHashType(oWG.ParadigmPlusAppConfig), clsQuotation.GetQuoteHashTypeVersion(oWG.Quote));
                    retLIM.UnitDrawingHashCheckDigit = drawingHashCheckDigit;
                }
                // Reset even when saving the drawing was skipped, so the flag never stays on.
                oWG.DrawEntireUnitDimensions = false;
            }
            else
            {
                retLIM.SerializedDrawingPrimes = oOldLIM.SerializedDrawingPrimes;
                retLIM.UnitDrawingHashCode = oOldLIM.UnitDrawingHashCode;
                retLIM.UnitDrawingHashCheckDigit = oOldLIM.UnitDrawingHashCheckDigit;
            }
            retLIM.Description = "";
            retLIM.DescriptionXML = "";
            // -1 marks the lead time as not yet known; lead times are set on the line items.
            retLIM.LeadTime = -1;
            retLIM.Quantity = oWG.Quantity;
            retLIM.CallConfiguratorOnQtyChange = oWG.CallConfiguratorOnQtyChange;
            retLIM.GenerateBOM = oWG.CanGenerateBOM;
            retLIM.ReportValues = VerifyNameValueList(oWG.ReportValues);
            retLIM.NeedsExtraServerProcessing = oWG.NeedsExtraServerProcessing;

            if (!minimalStepsForBOMGeneration)
            {
                // Only the full path computes a new token; the minimal path reuses the old one.
                retLIM.Token = TranslateToken(oWG, oWG.DataAccess);
            }
            else
            {
                retLIM.Token = oOldLIM.Token;
            }

            // Set to zero first and overwritten with employeePrice near the end.
            retLIM.Price = 0;

            // Settings decide whether PK may set the comment room field. 
            if (!oWG.ParadigmPlusAppConfig.LetPKSetCommentRoomField || (oWG.CommentRoomField == null) || oWG.CommentRoomField == "")
            {
                // A null or empty comment room field, or the setting turned off, all fall back to
                // this fixed label.
                retLIM.Room = "None Assigned";
            }
            else
            {
                retLIM.Room = oWG.CommentRoomField;
            }

            retLIM.Description = oWG.ShortDescription;
            if (!minimalStepsForBOMGeneration)
            {
                retLIM.DescriptionXML = clsBrokenOutDescriptionHelper.GetSerialization(oWG.BrokenOutDescriptions, true);
            }
            else
            {
                retLIM.DescriptionXML = oOldLIM.DescriptionXML;
            }

            // Minor numbers are generated only for a first configuration.
            int minorNum = nextMinorLineNumber;
            // A next minor number of 1 means a first configuration, and only then are minor
            // numbers generated; otherwise lines get the sentinel.
            bool generateMinorNumber = (nextMinorLineNumber == 1);

            // Worked out once from all mull groups and passed to every grouping, so they all
            // follow the same process.
            bool useCustomProcess = GetCustomProcessFlag(mwgGroups);

            // Counts the fabric line from the second pass; it is passed to the groupings, so it is
            // 0 when no second pass runs and 1 when one does.
            int numLines = 0;
            bool unitConfigChanged = false;
            clsLineItem oFabricLine = null;
            bool runSeconPass = oWG.ParadigmPlusAppConfig.RunSecondPassForMullingGroups;
            bool oneTimePK = oWG.ParadigmPlusAppConfig.CalculatePKLimitationsOnceWhenConvertWindowGroup;

            //Do 2nd Pass First to put Fabric First
            //Limitations in the 1st pass depend on the calculation in the second
            if (oneTimePK)
            {
                // Background pricing may skip limitations. 
                if (!forConfiguratorPricing || !oWG.ParadigmPlusAppConfig.SkipLimitationsForBackgroundPricing)
                {
                    // When limitations are run once here, the per-grouping calls below get
                    // !oneTimePK as false and do not run them again.
                    oWG.CalcAllLimitationsRunPK(runSeconPass);
                }
            }
            if (runSeconPass)
            {
                // The whole-unit fabric line is built first so it comes before the groupings and
                // can act as the parent line passed into each one.
                oFabricLine = ProcessWindowGroup(oWG, retLIM, ref minorNum, ConfiguratorID, oOldLIM, KeepOverRidePricing, useCustomProcess, mwgGroups, respectLockSetting, KeepOverriddenCustomerPricing, minimalStepsForBOMGeneration, !oneTimePK, worker, forConfiguratorPricing);
                ++numLines;

                //Some line prices need to be determined before children can be processed. 
                if (!minimalStepsForBOMGeneration)
                    ProcessWindowGroupingPricing(mwgGroups, oWG, retLIM, false, worker, forConfiguratorPricing);
            }

            //Get the non custom pricing levels here
            foreach (AMullWindowGroup amwg in mwgGroups)
            {
                // The first pass flag passed is !runSeconPass, and pricing is deferred unless this
                // is a minimal run or there is no second pass.
                ProcessWindowGrouping(oWG, amwg, retLIM, ref minorNum, ConfiguratorID, oOldLIM, KeepOverRidePricing, useCustomProcess, oFabricLine, ref oRunningProductID, respectLockSetting, numLines, KeepOverriddenCustomerPricing, !runSeconPass, minimalStepsForBOMGeneration, minimalStepsForBOMGeneration || !runSeconPass, false, ref unitConfigChanged, !oneTimePK, worker, forConfiguratorPricing, generateMinorNumber, includeLeadTimes);

                if (worker != null && worker.CancellationPending)
                    return null;
                
            }

            if (runSeconPass)
            {
                if (!minimalStepsForBOMGeneration)
                {
                    // The final pricing pass, with true, runs after all children exist, and then
                    // the parent is priced from them.
                    ProcessWindowGroupingPricing(mwgGroups, oWG, retLIM, true, worker, forConfiguratorPricing);
                    GetPricingForParent(mwgGroups, oFabricLine, oOldLIM, KeepOverRidePricing, respectLockSetting, KeepOverriddenCustomerPricing);
                }
            }

            // A grouping may change the unit during processing, so the configuration is serialized
            // again so it matches the final state.
            if (unitConfigChanged)
            {
                // For configurator background pricing, only generate the unit config when the underlying uifields are changed, which is part of GenerateExtraLines. 
                if (!forConfiguratorPricing || !oWG.ParadigmPlusAppConfig.SkipUnitConfigForBackgroundPricing)
                {
                    unitConfig = oWG.GetSerialization(true, oWG.DataAccess.PKVersion, false, false);
                }
            }
            //The 'unit configuration' is essentially the standard configuration data.
            //  We should NEVER assign any custom LIM Marker data to this field - it is 'assumed' to be the standard serialization
            //  and if it ends up being anything else, that assumption is violated
            if (unitConfig != null)
            {
                retLIM.UnitConfiguration = unitConfig;
                // Cleared after assignment so the local value cannot be reused by mistake.
                unitConfig = null;
            }

            if (oFabricLine != null && oFabricLine.LineItems != null && oFabricLine.LineItems.Count > 0)
            {
                // The fabric line takes its shipping, rapid response and maximum quantity values
                // from its first child line.
                clsLineItem oFirstLineItem = ((List<clsLineItem>)oFabricLine.LineItems)[0];
                oFabricLine.POLineItem.Shippable = oFirstLineItem.POLineItem.Shippable;
                oFabricLine.POLineItem.RapidResponseAllowed = oFirstLineItem.POLineItem.RapidResponseAllowed;
                oFabricLine.MaximumQty = oFirstLineItem.MaximumQty;
                oFabricLine.POLineItem.RapidResponse = oFirstLineItem.POLineItem.RapidResponse;
                oFabricLine.POLineItem.RapidResponseReasonID = oFirstLineItem.POLineItem.RapidResponseReasonID;
            }

            //fill the masters line items
            int extraLineNumber = 0;
            // For a first configuration, extra lines continue numbering from where the groupings
            // stopped; otherwise they get the sentinel.
            if (nextMinorLineNumber == 1)
            {
                extraLineNumber = minorNum;
            }
            else
            {
                extraLineNumber = m_cAssignMeANumber;
            }


            retLIM.LineItems.AddRange(
                    ProcessExtraLines(oWG.AdditionalLines, ref extraLineNumber, ConfiguratorID, oOldLIM, KeepOverRidePricing, ref oRunningProductID, respectLockSetting, numLines, KeepOverriddenCustomerPricing, worker, forConfiguratorPricing, generateMinorNumber, oWG));

            retLIM.LineItemMasters = oWG.ChildLineItemMasters;


            if (worker != null && worker.CancellationPending)
                return null;

            // employeePrice is never changed above, so this always writes 0.
            retLIM.Price = Convert.ToDouble(employeePrice);

            // Runs after all line items are added, because their limitations feed the result.
            retLIM.StopType = DetermineHardStop(oWG,retLIM);

            //Only Generate and apply the SKU if we are NOT in a minimal step generation and do not ignore client stock units
            if (!minimalStepsForBOMGeneration && !m_NoClientStockUnits && (oWG.ClientStockUnitID != 0))
            {
                // Get the 'raw' stock unit data, and the list of stock units associated with the LIM SKU
                StockUnitDescription stockUnit = oWG.DataAccess.StockUnitDataAccess.GetStockUnitDescription(oWG.DataAccess.CurrentBrandID, oWG.ClientStockUnitID);
                // The associated stock units are keyed by the master's client stock unit ID; an ID
                // of 0 skips this whole block.
                StockUnitDescriptionList associatedStockUnits = oWG.DataAccess.StockUnitDataAccess.GetAssociatedLIStockUnitDescriptionsForLIMStockUnit(oWG.ClientStockUnitID, oWG.DataAccess.CurrentBrandID);

                // apply the client SKU
                retLIM.ApplyClientSKU(stockUnit, associatedStockUnits);
            }


            // Marker LIMs - for merging back Marker LIM information, we need to send back the PK culture id
            retLIM.PKCultureID = CultureInfo.CurrentCulture.LCID;

            // For configurator background pricing, only generate the drawing when the underlying uifields are changed, which is part of GenerateExtraLines. 
            if (!forConfiguratorPricing || !oWG.ParadigmPlusAppConfig.SkipSaveDrawingsForBackgroundPricing)
            {
                if (!minimalStepsForBOMGeneration)
                {
                    GenerateAdditionalDrawings(oWG, retLIM);
                }
            }

            // Called after all lines and drawings are in place, because both checks inspect the
            // finished master.
            VerifyProductGroupFiltering(oWG, retLIM);

            VerifyPKGeneratedLineID(retLIM, oWG.ParadigmPlusAppConfig);

            if (!minimalStepsForBOMGeneration)
            {
                // Reads WindowSets[0], so the window group needs at least one window set on this
                // path.
                retLIM.AssociatedProductGroups = oWG.DataAccess.GetAssociatedProductGroups(oWG.WindowSets[0].WSID, oWG.WindowSets[0].TreeParentIDs);
            }
            //if there is an old lim then preserve the rejected status to frozen and carry over the bit indicating that the user has seen the config'r before
            if ((retLIM != null) && (oOldLIM != null))
            {
                // The rejected status and the internal-user flag come from the old master, because
                // a rebuild would otherwise lose them.
                retLIM.Rejected = oOldLIM.Rejected;

                // Only the first old line is checked; an old master with no lines leaves the flag
                // at its default.
                if (oOldLIM.LineItems.Count > 0 && ((clsLineItem)oOldLIM.LineItems[0]).CreatedByInternalUser)
                    retLIM.CreatedByInternalUser = true;
            }

            return retLIM;
        }

        /// <summary>
        /// go through each line item of a master and see if we need a harstop
        /// </summary>
        /// <param name="lim">An already filled in LIM</param>
        /// <returns>A StopType enumerated value</returns>
        private StopTypeEnum DetermineHardStop(AWindowGroup wg, clsLineItemMaster lim)
        {
            // A hard stop from the window group itself ends the check early; otherwise line
            // limitations can raise it to hard.
            StopTypeEnum retVal = wg.GetStopType();

            if (retVal != StopTypeEnum.HardStop)
            {
                foreach (clsLineItem li in lim.LineItems)
                {
                    if (retVal == StopTypeEnum.HardStop) 
                        break;
                    // Special order units are skipped; any other line with a limitation above
                    // NoRestriction forces a hard stop.
                    if (!li.SpecialOrderUnit && li.Limitations.Length > 0)
                    {
                        ArrayList limitationList = Limitations.LoadSerialization(li.Limitations);
                        foreach (Limitations oLimit in limitationList)
                        {
                            if (oLimit.LimitationLevel != LimitationLevels.NoRestriction)
                                retVal = StopTypeEnum.HardStop;                
                        }
                    }
                }
            }

            return retVal;
        }

        /// <summary>
        /// Converts the specified room to a LineItemMaster object that can be used by other applications,
        /// merges with an old LineItemMaster, and preserves any edits that the user has made to the old line
        /// </summary>
        /// <param name="oRoom">Room to Convert</param>
        /// <param name="ConfiguratorID">ConfiguratorID of the quote item, can be null guid</param>
        /// <param name="oOldLIM">The Old Line Item this will be going to</param>
        /// <param name="KeepOverRidePricing">Deteremines if the previously price overrides ar enot to be removed.</param>
        /// <param name="respectLockSetting">Should product editor honor the parts lock setting? If false, 'force unlock' to allow server auto-populate.</param>
        /// <param name="GenerateGroupings">When true, generate mull groups, other information, before converting to line item master</param>
        /// <param name="minimalStepsForBOMGeneration">if just Generate BOMs, don't run expensive steps, not needed that are ran for all other runs</param>
        /// <param name="nextMinorLineNumber">should be 1 if first configuration, if not the next highest minor number in
        ///                 the LI already (+1 should be the first one avail, etc.)</param>
        /// <param name="includeLeadTimes">true to have price new generate logic for lead times</param>
        /// <returns>New LineItemMaster Object</returns>
        private clsLineItemMaster ConvertRoomToLIM(ARoom oRoom, Guid ConfiguratorID,
                clsLineItemMaster oOldLIM, bool KeepOverRidePricing, bool respectLockSetting,
                bool KeepOverriddenCustomerPricing, bool GenerateGroupings, bool minimalStepsForBOMGeneration, int nextMinorLineNumber, bool includeLeadTimes)
        {
            // Reset so the edited-room list describes only this room's conversion.
            m_lLineRoomEdited.Clear();
            int oRunningProductID = 1;
            float employeePrice = 0;

            clsLineItemMaster retLIM = new clsLineItemMaster(oRoom.BaseNumber);
            retLIM.BrandID = oRoom.DataAccess.CurrentBrandID;
            retLIM.CentralizedProductFilterRuleVersion = ((IAppDataAccess)oRoom.DataAccess).GetCentralizedProductFilterRuleVersion();

            if (GenerateGroupings)
            {
                foreach (AWindowGroup oWG in oRoom.Walls)
                {
                    oWG.CalcMullWindowGroups(true);
                    oWG.GenerateExtraLines();
                    oWG.CalculateBOM();
                    oWG.GenerateDescription();
                }
            }

            //Get al the mull groups in the room
            Dictionary<Guid, MullWindowGroupList> mwgPerWalls = new Dictionary<Guid, MullWindowGroupList>();

            foreach (AWindowGroup oWG in oRoom.Walls)
            {
                // Keyed by wall ID, so two walls sharing an ID would make Add throw.
                mwgPerWalls.Add(oWG.ID, oWG.GetMullWindowGroups(true));

                if (oWG.ParadigmPlusAppConfig.AllowGrilleBarTruncation)
                    oWG.CombineGrilleBars(true);
            }

            if (!minimalStepsForBOMGeneration)
            {
                retLIM.UnitConfiguration = oRoom.GetSerialization(false, oRoom.DataAccess.PKVersion);
                int unitConfigHashCheckDigit = 0;
                retLIM.UnitConfigurationHashCode = oRoom.CalculateHashCode(true, oRoom.DataAccess.PKVersion, ref unitConfigHashCheckDigit);
                retLIM.UnitConfigurationHashCheckDigit = unitConfigHashCheckDigit;

                // Dimensions are switched on only while the room drawing is captured.
                oRoom.DrawEntireUnitDimensions = true;
                int drawingHashCheckDigit;
                string unitDrawing = PrimeConverter.ConvertPrimeToString(oRoom.GetPrimeContainers());
                retLIM.SerializedDrawingPrimes = PrimeConverter.ConvertStringToMemoryStream(unitDrawing);
                retLIM.UnitDrawingHashCode = DrawingHashing.GetHashCodeForDrawing(unitDrawing, out drawingHashCheckDigit, GetDrawingHashType(oRoom.ParadigmPlusAppConfig), clsQuotation.GetQuoteHashTypeVersion(oRoom.GetQuote()));
                retLIM.UnitDrawingHashCheckDigit = drawingHashCheckDigit;
                oRoom.DrawEntireUnitDimensions = false;

                retLIM.DescriptionXML = clsBrokenOutDescriptionHelper.GetSerialization(oRoom.BrokenOutDescriptions, true);

                // for the token
                string rtToken = string.Empty;
                // Takes the first non-empty token from the walls in order; if none gives one, the
                // token stays empty.
                foreach (AWindowGroup wg in oRoom.Walls)
                {
                    if (rtToken.Length > 0) break;
                    rtToken = TranslateToken(wg, wg.DataAccess);
                }
                retLIM.Token = rtToken;
            }
            else
            {
                // As with units, the minimal path needs oOldLIM to be non-null.
                retLIM.UnitConfigurationNative = oOldLIM.UnitConfigurationNative;
                retLIM.UnitConfigurationHashCode = oOldLIM.UnitConfigurationHashCode;
                retLIM.UnitConfigurationHashCheckDigit = oOldLIM.UnitConfigurationHashCheckDigit;
                retLIM.SerializedDrawingPrimes = oOldLIM.SerializedDrawingPrimes;
                retLIM.UnitDrawingHashCode = oOldLIM.UnitDrawingHashCode;
                retLIM.UnitDrawingHashCheckDigit = oOldLIM.UnitDrawingHashCheckDigit;
                retLIM.Token = oOldLIM.Token;
                retLIM.DescriptionXML = oOldLIM.DescriptionXML;
            }
            retLIM.LeadTime = -1;
            retLIM.Quantity = oRoom.Quantity;
            retLIM.CallConfiguratorOnQtyChange = oRoom.CallConfiguratorOnQtyChange;
            retLIM.GenerateBOM = oRoom.CanGenerateBOM;
            retLIM.NeedsExtraServerProcessing = oRoom.NeedsExtraServerProcessing;
            retLIM.Description = oRoom.ShortDescription;
            retLIM.ReportValues = VerifyNameValueList(oRoom.ReportValues);
            // Read from oOldLIM without a null check, so every room conversion needs an old
            // master.
            retLIM.ConfiguratorClass = oOldLIM.ConfiguratorClass;

            // Minor numbers are generated only for a first configuration.
            int minorNum = nextMinorLineNumber;
            bool generateMinorNumber = (nextMinorLineNumber == 1);

            foreach (AWindowGroup oWG in oRoom.Walls)
            {
                // Calculate limitations. 
                oWG.CalcAllLimitationsRunPK(true);

                foreach (AMullWindowGroup amwg in mwgPerWalls[oWG.ID])
                {
                    bool changedUnitConfig = false;
                    // No fabric line, no worker and no background pricing in the room path; a
                    // fresh unit-config change flag is used per grouping and then ignored.
                    ProcessWindowGrouping(oWG, amwg, retLIM, ref minorNum, ConfiguratorID, oOldLIM, KeepOverRidePricing, false, null, ref oRunningProductID, respectLockSetting, 0, KeepOverriddenCustomerPricing, true, minimalStepsForBOMGeneration, true, false, ref changedUnitConfig, false, null, false, generateMinorNumber, includeLeadTimes);
                }
            }


            foreach (AWindowGroup oWG in oRoom.Walls)
            {
                //Line items from the wall level
                minorNum = m_cAssignMeANumber;
                retLIM.LineItems.AddRange(
                    ProcessExtraLines(oWG.AdditionalLines, ref minorNum, ConfiguratorID, oOldLIM, KeepOverRidePricing, ref oRunningProductID, respectLockSetting, 0, KeepOverriddenCustomerPricing, null, false, generateMinorNumber, oWG));

            }

            // Always 0, because employeePrice is never changed.
            retLIM.Price = Convert.ToDouble(employeePrice);

            retLIM.StopType = GetStopType(oRoom);

            if (!minimalStepsForBOMGeneration)
            {
                GenerateAdditionalRoomDrawings(oRoom, retLIM, mwgPerWalls);
            }

            return retLIM;
        }

        /// <summary>
        /// Returns the comment room edited lines, comment room changed for line is stored in PM's tool tip. This is info that line may have changed       
        /// </summary>
        public List<Guid> GetCommentRoomEditedLines()
        {
            return m_lLineRoomEdited;
        }

        /// <summary>
        ///  This function converts the window group to a LIM for purpose of sending data to EDI. This is very light weight, so could be easily
        ///  run when data is collected for each change.
        /// </summary>
        /// <param name="oWG">Window group to convert.</param>
        /// <param name="ConfiguratorID">ConfiguratorID of the quote item, can be null guid</param>
        /// <param name="oOldLIM">old lim</param>
        /// <param name="nextMinorLineNumber">should be 1 if first configuration, if not the next highest minor number in
        ///                 the LI already (+1 should be the first one avail, etc.)</param>
        /// <returns>LIM representing the window group.</returns>
        public clsLineItemMaster ConvertWGToLIMForEDI(AWindowGroup oWG, Guid ConfiguratorID, clsLineItemMaster oOldLIM, int nextMinorLineNumber)
        {
            m_lLineRoomEdited.Clear();
            clsLineItemMaster retLIM = new clsLineItemMaster(oWG.BaseNumber);
            retLIM.BrandID = oWG.DataAccess.CurrentBrandID;
            DateTime dtStarted;
            float totalListPrice = 0.0f;
            float totalAdjustmentAmt = 0.0f;
            float pricePerLineItem = 0.0f;
            double dblDealerQuotePrice = 0.0d;

            retLIM.CentralizedProductFilterRuleVersion = ((IAppDataAccess)oWG.DataAccess).GetCentralizedProductFilterRuleVersion();
            retLIM.UnitConfiguration = oWG.GetSerialization(true, true, oWG.DataAccess.PKVersion);
            retLIM.Description = "";
            retLIM.DescriptionXML = "";
            retLIM.LeadTime = -1;
            retLIM.Quantity = 1;
            retLIM.Price = 0.0d;

            // Settings decide whether PK may set the comment room field. 
            if ((oWG.ParadigmPlusAppConfig == null) || !oWG.ParadigmPlusAppConfig.LetPKSetCommentRoomField || (oWG.CommentRoomField == null) || oWG.CommentRoomField == "")
            {
                retLIM.Room = "None Assigned";
            }
            else
            {
                retLIM.Room = oWG.CommentRoomField;
            }

            // Drawing runs first so later per-group data reflects the drawn state.
            oWG.DrawMe();


            foreach (AMullWindowGroup amwg in oWG.GetMullWindowGroups(true))
            {
                // Log performance data for measurement. 
                dtStarted = DateTime.Now;
                amwg.CommonDLL.GenerateDescriptions();
                if (m_oConfigApp != null && m_oConfigApp.RecordPerformanceData && ZALDETIA.CommonLibrary.PerformanceData.AddPerformanceDataStatic.AddPerformanceDataObject != null)
                {
                    ZALDETIA.CommonLibrary.PerformanceData.AddPerformanceDataStatic.AddPerformanceDataObject.InsertConfiguratorPerformanceRecordTimed(dtStarted, DateTime.Now, CommonLibrary.PerformanceData.TimedInfoOperation.CommonDLL_GenerateDescriptions, true, CommonLibrary.ConfiguratorTypes.UnitConfigurator, Windowset.GetIdentifierForWindowSetList(oWG.WindowSets), m_oConfigApp.ConfiguratorSessionID, m_bForCombinedProductSelectionAndDEC, amwg.DataAccess.CurrentBrandID);
                }
                dtStarted = DateTime.Now;
                amwg.CommonDLL.Pricing();
                if (m_oConfigApp != null && m_oConfigApp.RecordPerformanceData && ZALDETIA.CommonLibrary.PerformanceData.AddPerformanceDataStatic.AddPerformanceDataObject != null)
                {
                    ZALDETIA.CommonLibrary.PerformanceData.AddPerformanceDataStatic.AddPerformanceDataObject.InsertConfiguratorPerformanceRecordTimed(dtStarted, DateTime.Now, CommonLibrary.PerformanceData.TimedInfoOperation.CommonDLL_Pricing, true, CommonLibrary.ConfiguratorTypes.UnitConfigurator, Windowset.GetIdentifierForWindowSetList(oWG.WindowSets), m_oConfigApp.ConfiguratorSessionID, m_bForCombinedProductSelectionAndDEC, oWG.DataAccess.CurrentBrandID);
                }
                clsLineItem li = new clsLineItem();

                if (amwg.CommonDLL.ShortDescription != null)
                {
                    li.Description = amwg.CommonDLL.ShortDescription;
                }
                li.DescriptionXML = clsBrokenOutDescriptionHelper.GetSerialization(amwg.CommonDLL.BrokenOutDescriptions, true);
                li.Quantity = 1;
                li.ProductCode = amwg.CommonDLL.ProductCode;
                li.CategoryCode = amwg.CommonDLL.CategoryCode;
                li.PKGeneratedLineID = amwg.CommonDLL.PKGeneratedLineID;
                // PM needs the glass count and the window count. 
                li.ExtraFields[9] = amwg.CommonDLL.GlassCount.ToString();
                li.ExtraFields[8] = amwg.CommonDLL.Windows.Count;
                li.LeadTime = (int)amwg.LeadTime;
                // We need the purchasing lead time to determine if a quote has valid lead times. 
                li.PurchasingLeadTime = (int)amwg.PurchasingLeadTime;

                // Reset for each group, while totalAdjustmentAmt and dblDealerQuotePrice are not
                // reset, so they build up across groups.
                pricePerLineItem = 0;

                MIREVELCommon common = amwg.CommonDLL;
                float startPrice = Convert.ToSingle(common.BasePrice);

                // startPrice is passed by reference, so it may change from the base price before
                // it is stored and totalled.
                CalculatePrice(ref startPrice, ref pricePerLineItem, ref totalAdjustmentAmt, ref dblDealerQuotePrice, common);

                foreach (clsNameValueVisible oMod in (ArrayList)common.PricingModifiers)
                {
                    // Modifiers are cloned and have Custom and Override cleared, so the EDI lines
                    // never carry user overrides and the source lists are not altered.
                    clsNameValueVisible oClone = (clsNameValueVisible)oMod.Clone();
                    oClone.Custom = false;
                    oClone.Override = false;
                    li.PricingModifiers.Add(oClone);
                }
                foreach (clsNameValueVisible oMod in (ArrayList)common.CustomerPricingModifiers)
                {
                    clsNameValueVisible oClone = (clsNameValueVisible)oMod.Clone();
                    oClone.Custom = false;
                    oClone.Override = false;
                    li.PricingModifiersCustomer.Add(oClone);
                }

                foreach (clsNameValueVisible oCM in (ArrayList)common.CostModifiers)
                {
                    clsNameValueVisible oClone = (clsNameValueVisible)oCM.Clone();
                    oClone.Custom = false;
                    oClone.Override = false;
                    li.CostMods.Add(oClone);
                }
                foreach (clsNameValueVisible discount in common.Discounts)
                {
                    clsNameValueVisible oClone = (clsNameValueVisible)discount.Clone();
                    oClone.Custom = false;
                    oClone.Override = false;
                    li.Discounts.Add(oClone);
                }
              
                li.LineItemID = amwg.ID;
                li.ConfiguratorID = ConfiguratorID;
                li.ConfiguratorType = CommonLibrary.ConfiguratorTypes.UnitConfigurator;

                FillLineItemPrice(li, startPrice, pricePerLineItem, totalAdjustmentAmt, oOldLIM, startPrice, false, false, common.DealerQuotePrice, false, dblDealerQuotePrice);

                // The master price is the sum of each line's start price; with no mull groups it
                // is 0.
                totalListPrice += startPrice;

                li.Room = amwg.CommonDLL.CommentRoomField;
                if (amwg.CommonDLL.CommentRoomFieldEdited)
                {
                    m_lLineRoomEdited.Add(li.LineItemID);
                }

                li.LineItemOrder = amwg.LineNumber;

                // For a first configuration the line number is the group's line number; otherwise
                // it is the sentinel, to be renumbered later.
                if (nextMinorLineNumber == 1)
                {
                    li.Number = amwg.LineNumber;
                }
                else
                {
                    li.Number = m_cAssignMeANumber;
                }

                //As the window group number changes, the rough opening width and height change too
                li.RoughOpeningHeight = (float)amwg.CommonDLL.ROHeight;
                li.RoughOpeningWidth = (float)amwg.CommonDLL.ROWidth;
                // Need to check that POLineItem is not null. 
                if (li.POLineItem != null)
                {
                    li.POLineItem.RapidResponse = amwg.CommonDLL.RapidResponse;
                    li.POLineItem.RapidResponseReasonID = amwg.CommonDLL.RapidResponseReasonId;
                }
                foreach (AppliedPromotion oAP in amwg.CommonDLL.AppliedPromotions)
                {
                    li.AppliedPromotions.Add(oAP.Clone());
                }
                li.PricingComplete = amwg.CommonDLL.PricingComplete;

                retLIM.AddLineItem(li);
            }

            retLIM.Price = Convert.ToDouble(totalListPrice);

            VerifyPKGeneratedLineID(retLIM, oWG.ParadigmPlusAppConfig);

            return retLIM;
        }


        /// <summary>
        /// Loads a unit configuration from the Configurator into a new window group.
        /// </summary>
        /// <param name="unitConfig">Serialized unit configuration to load.</param>
        /// <param name="convertParams">Data access, screens setting and further conversion options.</param>
        /// <returns>A configured Window Group.</returns>
        public AWindowGroup ConvertConfigToWG(string unitConfig, ConvertLIMToWGParams convertParams)
        {
            ParadigmPerformance oCounter = null;
            if (((IAppDataAccess)convertParams.DataAccess).ParadigmPerformanceList != null)
            {
                oCounter = ((IAppDataAccess)convertParams.DataAccess).ParadigmPerformanceList.AddCounter("Load Unit", "Loading unit into configurator");
                oCounter.Start();
            }

            // The settings on the new group are applied before loading, so the load can see them.
            AWindowGroup window = (AWindowGroup)GetWindowGroup(convertParams.DataAccess);

            window.ScreensRequired = convertParams.ScreensRequired;

            window.LoadSerialization(unitConfig, false);

            AfterConvertToWG(window, convertParams);

            // The counter exists only when a performance list is present.
            if (oCounter != null)
                oCounter.Stop(); 

            return window;
        }
    }
}
