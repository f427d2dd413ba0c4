using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;
using System.Xml.Serialization;

using DorroTo.RenderControl;
using DorroTo.RenderControl.Primes;
using WeltaRia.Data;
using WeltaRia.WebCommon.Encryption.Hash;
using ZALDETIA.CommonLibrary.Logging;
using ZALDETIAUser = ZALDETIA.User;
namespace WeltaRia
{
    public class Convertor : IDisposable
    {
        #region Constants
            const string OVERRIDDEN_DISCOUNT = "Overridden Discount";
            /// <summary>
            /// Placeholder line number (-999999) given to lines whose number is assigned later. It
            /// is used whenever m_iNextMinorLineNumber did not start at 1.
            /// </summary>
            public const int m_cAssignMeANumber = -999999;
        #endregion


        #region Private Member

        IDataAccess oDA;
        int iPKVersion;
        DateTime m_dtMarkupDate;
        private ZALDETIA.CommonLibrary.ParadigmPerformanceList ppl;
        private ParadigmPlusAppConfig oAppConfig;
        private int m_iNextMinorLineNumber; //this is a pointer to the number where we left off when we generatted wg breakouts (for functional lines)
        private CommonLibrary.PricingVersions m_ePricingVersion;
        private bool m_bUseFENMEROSchema;
        private List<System.Guid> m_lLineRoomEdited; //this set keeps track of the room edited property for each line item we create
        bool debugmode = false;
        bool m_NoClientStockUnits = false;
        private CommonLibrary.Quotation.clsQuotation m_oQuote = null;
        private int m_iCurrentBrandID;
        private ConfiguratorAppObject m_oConfigApp = null;
        private bool m_bForCombinedProductSelectionAndDEC;
        private Provider m_eHashProvider;
        
        #endregion

        #region Constructors

        /// <summary>
        /// NextMinorLineNumber is only read here and copied into the field. Later changes to the
        /// field never flow back to the caller's variable through this ref.
        /// </summary>
        public Convertor(IDataAccess DA, bool debug, CommonLibrary.ParadigmPerformanceList oppl, int PKVersion, ParadigmPlusAppConfig AppConfig, ref int NextMinorLineNumber, CommonLibrary.PricingVersions PricingVersion, CommonLibrary.Quotation.clsQuotation Quote, bool UseFENMEROSchema, DateTime MarkupDate, int CurrentBrandID, bool NoClientStockUnits, ConfiguratorAppObject oConfigApp, bool forCombinedProductSelectionAndDEC)
        {
            ppl = oppl;
            oDA = DA;
            debugmode = debug;
            iPKVersion = PKVersion;
            oAppConfig = AppConfig;
            m_iNextMinorLineNumber = NextMinorLineNumber;
            m_ePricingVersion = PricingVersion;
            m_oQuote = Quote;
            m_bUseFENMEROSchema = UseFENMEROSchema;
            m_dtMarkupDate = MarkupDate;
            m_iCurrentBrandID = CurrentBrandID;
            m_lLineRoomEdited = new List<Guid>();
            m_NoClientStockUnits = NoClientStockUnits;
            m_oConfigApp = oConfigApp;
            m_bForCombinedProductSelectionAndDEC = forCombinedProductSelectionAndDEC;
            //MD5 is *much* faster, which is an important performance tradeoff.
            //At a future date, upgrade the hashing algorithm back to SHA above
            //if security ever becomes an issue (the higher bit rate is more secure)
            m_eHashProvider = AppConfig.UtilizeMD5DrawingHashCodes ? 
                                    Provider.MD5 : 
                                    Provider.SHA512Managed;
        }

        #endregion

        #region Public Methods

        /// <summary>
        /// Convenience overload with no background worker and forConfiguratorPricing false. Nothing
        /// can be cancelled, and descriptions, unit config and drawings are never skipped.
        /// </summary>
        public CommonLibrary.Quotation.clsLineItemMaster ConvertWGToLIM(AWindowGroup oWG, Guid ConfiguratorID, CommonLibrary.Quotation.clsLineItemMaster oOldLIM, ZALDETIAUser.clsUser sUserObj, ParadigmPlusAppConfig AppConfig, bool KeepOverRidePricing, bool respectLockSetting, bool KeepOverriddenCustomerPricing, bool GenerateGroupings, bool ForBOMGeneration)
        {
            return ConvertWGToLIM(oWG, ConfiguratorID, oOldLIM, sUserObj, AppConfig, KeepOverRidePricing, respectLockSetting, KeepOverriddenCustomerPricing, GenerateGroupings, ForBOMGeneration, null, false);
        }

        /// <summary>
        /// Builds one line item master for a window group. It returns null if the worker asks for
        /// cancellation at any checkpoint. oOldLIM may be null unless ForBOMGeneration is set.
        /// </summary>
        public CommonLibrary.Quotation.clsLineItemMaster ConvertWGToLIM(AWindowGroup oWG, Guid ConfiguratorID, CommonLibrary.Quotation.clsLineItemMaster oOldLIM, ZALDETIAUser.clsUser sUserObj, ParadigmPlusAppConfig AppConfig, 
                                                                            bool KeepOverRidePricing, bool respectLockSetting, bool KeepOverriddenCustomerPricing, bool GenerateGroupings, bool ForBOMGeneration, System.ComponentModel.BackgroundWorker worker, bool forConfiguratorPricing)
        {
            //0. Basic Setup
            AddDebugTrace(oAppConfig, "Convert Unit to LineItem");
            int iLineOrder = 1; //this is here because we want to order the grill & glass lines
            // The list is cleared so GetCommentRoomEditedLines reports only the lines created by
            // this conversion.
            m_lLineRoomEdited.Clear();
            
            //1. Setup the line item
            CommonLibrary.Quotation.clsLineItemMaster oLIM = new CommonLibrary.Quotation.clsLineItemMaster(oWG.BaseNumber);
            oLIM.BrandID = m_iCurrentBrandID;
            oLIM.CentralizedProductFilterRuleVersion = ((IAppDataAccess)oWG.DataAccess).GetCentralizedProductFilterRuleVersion();
            Single Price = 0;
            
            //1b. Check the generate groupings flag. This is here b/c we want to call these functions as normal for a regular quote gen, but 
            //    for an operational unit we may need to force it 
            if (GenerateGroupings)
            {
                //Calc this unit's groupings for combined mulling, grille truncation, and bom and then loops through every window and wall to see if they need extra lines (ie mullwindowgroups, grilles)
                oWG.CalcMullWindowGroups(true); //3a mullwindowgroups need to be created before the LI
                oWG.GenerateExtraLines();
                oLIM.WrapPrefsUsed += oWG.WrapPrefsUsed;
                //Calc the group setting per window to make the wrapper. Because it uses the PreferredMulling, I moved it to the beginning.
                oWG.CalculateBOM();

                // Cancellation checks return null and discard the partly built line item. Callers
                // of the worker overload must handle a null result.
                if (worker != null && worker.CancellationPending)
                    return null;
            }

            
            //2. Some prepping for a better short description and serialization.
            MullWindowGroupList mwglList;
            // Must follow CalcMullWindowGroups when GenerateGroupings is set. The same list is
            // passed to every later grouping step, so it is fetched once.
            mwglList = oWG.GetMullWindowGroups(true); //Calc the full mwgList now in the method so that multi-line windows and others can correctly get their MullWindowGroupID properties

            //User requests that client stockunits can be altered by empty front-ends. PlugIn's may need to turn this on.
            if (!ForBOMGeneration)
            {
                // With m_NoClientStockUnits set, the client stock unit id is cleared, and the SKU
                // step near the end is skipped as well.
                if (m_NoClientStockUnits)
                    oWG.ClearClientStockUnitID();
                else
                    oWG.DoStockUnitReverseLookup(); //This culls the client su id if the stockunitdescription is new because of a revision addition/archival
            }

            //If this is the configurator, we need the description before our pricing stuff. Second runs will use the entire unit PK anyway so ok to calculate here
            //From the backend, we can wait since the correct description will have been sent in
            if (!forConfiguratorPricing || !oWG.ParadigmPlusAppConfig.SkipDescriptionsForBackgroundPricing)
                oWG.GenerateDescription();

            if (worker != null && worker.CancellationPending)
                return null;

            //3. Setup the LI raw data
            //a. UnitConfig, UnitDrawing, and alternates
            string strUnitConfig = null;
            // In BOM generation the unit config, hash codes, drawing, token and XML description
            // are copied from oOldLIM. oOldLIM must therefore be non-null whenever
            // ForBOMGeneration is true.
            if (!ForBOMGeneration)
            {
                //1. The app config needs to override this behavior (this forces a child class)
                if (AppConfig.AllowGrilleBarTruncation)
                    oWG.CombineGrilleBars(true);


                //We now have two pieces of required persistence. The old unit config and the new hashcode.
                //When the configurator is saving back the line item, it will:
                // 1. Check the hashcode. If the hashcode is different, it will compare the unit configs to ensure they're truly the same.
                // 2. If the hashcodes differ, or if the hash knows it is a collision and the unitconfigs differ, it will save the new unit config.
                //  b. While this does add a small amount of temporary memory allocation that then sits in the DataTable waiting to be replaced with the server's unitconfig,
                //     it eliminates the need for calculating the UnitConfig twice.
                if (!forConfiguratorPricing || !oWG.ParadigmPlusAppConfig.SkipUnitConfigForBackgroundPricing)
                    strUnitConfig = oWG.GetSerialization(true, oWG.DataAccess.PKVersion, false, false); //this will be the unitconfig to send back - full WG.
            }
            else
                oLIM.UnitConfigurationNative = oOldLIM.UnitConfigurationNative;

            if (worker != null && worker.CancellationPending)
                return null;

            //Always run for unit config hashcode for 2nd pass ONLY. Will know what to do with this on the server side.
            int iCheckDigit;
            if (!ForBOMGeneration)
            {
                // Skipping here leaves the hash code and check digit at their defaults. This must
                // match the skip condition for the serialization above, so a hash never exists
                // without its unit config.
                if (!forConfiguratorPricing || !oWG.ParadigmPlusAppConfig.SkipUnitConfigForBackgroundPricing)
                {
                    iCheckDigit = 0;
                    oLIM.UnitConfigurationHashCode = oWG.CalculateHashCode(true, oWG.DataAccess.PKVersion, ref iCheckDigit);
                    oLIM.UnitConfigurationHashCheckDigit = iCheckDigit;
                }
            }
            else
            {
                oLIM.UnitConfigurationHashCode = oOldLIM.UnitConfigurationHashCode;
                oLIM.UnitConfigurationHashCheckDigit = oOldLIM.UnitConfigurationHashCheckDigit;
            }

            if (!ForBOMGeneration)
            {
                //b. Drawing
                //  There are two modes of operation - configurator side and server side. Ignore this code unless we're on server side (2nd pass)
                //  On 2nd pass, we need to send back a drawing as a signal of whether or not we're supposed to save a drawing.
                //  The client will try to save one unless they have a trusted drawing from the server already.
                oWG.DrawEntireUnitDimensions = true;
                oWG.DrawMe();
                String strUnitDrawing;
                if (!forConfiguratorPricing || !oWG.ParadigmPlusAppConfig.SkipSaveDrawingsForBackgroundPricing) //Yes, we can skip this one with that config app setting cos ASBuilt doesn't use it
                {
                    ArrayList alPrimes = oWG.GetPrimeContainers(false);

                    strUnitDrawing = PrimeConverter.ConvertPrimeToString(alPrimes);
                    oLIM.SerializedDrawingPrimes = PrimeConverter.ConvertStringToMemoryStream(strUnitDrawing);
                    // iCheckDigit is reused as the out value for the drawing hash. The unit config
                    // check digit was already stored.
                    oLIM.UnitDrawingHashCode = DrawingHashing.GetHashCodeForDrawing(strUnitDrawing, out iCheckDigit, m_eHashProvider);
                    oLIM.UnitDrawingHashCheckDigit = iCheckDigit;
                }
                oWG.DrawEntireUnitDimensions = false;
            }
            else
            {
                oLIM.SerializedDrawingPrimes = oOldLIM.SerializedDrawingPrimes;
                oLIM.UnitDrawingHashCode = oOldLIM.UnitDrawingHashCode;
                oLIM.UnitDrawingHashCheckDigit = oOldLIM.UnitDrawingHashCheckDigit;
            }

            //c. Frontend-maintenance data embedded in the line item
            oLIM.Description = "";
            oLIM.DescriptionXML = ""; //bid#47144 (added 2.6.6)
            oLIM.LeadTime = -1;
            oLIM.Quantity = oWG.Quantity;
            oLIM.CallConfiguratorOnQtyChange = oWG.CallConfiguratorOnQtyChange;
            oLIM.GenerateBOM = oWG.CanGenerateBOM;
            oLIM.ReportValues = VerifyNameValueList(oWG.ReportValues);
            oLIM.NeedsExtraServerProcessing = oWG.NeedsExtraServerProcessing;
            if (!ForBOMGeneration)
                oLIM.Token = TranslateToken(oWG, oDA);
            else
                oLIM.Token = oOldLIM.Token;

            //4. Sum Price and surface in LI
            oLIM.Price = 0;

            //5. Set comment room field
            if (!AppConfig.LetPKSetCommentRoomField || oWG.CommentRoomField == null || oWG.CommentRoomField == "")
                oLIM.Room = "None Assigned";
            else
                oLIM.Room = oWG.CommentRoomField;

            //6. Description
            oLIM.Description = oWG.ShortDescription;
            //Pricing v.2.6.7, Bid #47144
            if (!ForBOMGeneration)
                oLIM.DescriptionXML = CommonLibrary.clsBrokenOutDescriptionHelper.GetSerialization(oWG.BrokenOutDescriptions, true);
            else
                oLIM.DescriptionXML = oOldLIM.DescriptionXML;

            //We save the next number here b/c the ProcessWindowGroups function increments min line count by sequance #s that have yet to happen
            int iMinNumber = m_iNextMinorLineNumber; //may or maynot be used depending on sequence
            //We need to process custom process flag for WindowGroup and repeat to Extra Lines
            bool fIsCustomProcess = GetCustomProcessFlag(mwglList);
            int iCountOfMullWindowGroups = 0;
            bool fHasSubItemPricingOverride = false;
            CommonLibrary.Quotation.clsLineItem oParentLineItem = null;

            // Two-pass mode. It builds a parent line and prices the groupings before the
            // per-grouping loop (pass false), then prices again after it (pass true) and rolls
            // pricing up to the parent.
            bool RunParentWGMullLoop = AppConfig.RunSecondPassForMullingGroups; //used to be that only FDC did this. Now allow the frontend to control it as desired.

            //50406: allow single-run limitations only if we're not the configurator (since it has to run again on the window level later)
            //This setting cannot be controlled by extradata because it is mandatory per the configurator rules of saving window-level data to unit level
            //(ie CLL/CLW, Wall-level mulls, etc)
            bool fOnceOnlyLimitations = AppConfig.CalculatePKLimitationsOnceWhenConvertWindowGroup;
            // When limitations run once here, the grouping calls below receive false for their own
            // limitation run (!fOnceOnlyLimitations).
            if (fOnceOnlyLimitations)
            {
                if (!forConfiguratorPricing || !oWG.ParadigmPlusAppConfig.SkipLimitationsForBackgroundPricing)
                    oWG.CalcAllLimitationsRunPK(RunParentWGMullLoop);
            }

            //Only needed if we're going to be running a second-pass. Just like sequencing is a two-pass pricing system.
            if (RunParentWGMullLoop)
            {
                //new: mwglList is now passed as a parameter for proper calculation of the mulling grilles. Parent wg no longer calcs this before we jump into wg conversion (smaller more managed hits)
                //parent and third arg do not handle configurator mull grille behavior or token generation, assuming sequencing is run.
                oParentLineItem = ProcessWindowGroup(oWG, oLIM, ref iMinNumber, ConfiguratorID, oOldLIM, sUserObj, AppConfig, KeepOverRidePricing, fIsCustomProcess, mwglList, respectLockSetting, KeepOverriddenCustomerPricing, ForBOMGeneration, !fOnceOnlyLimitations, worker, forConfiguratorPricing);
                // The count stays 0 unless the parent pass runs. The groupings and extra lines
                // receive it to know whether a parent line exists.
                iCountOfMullWindowGroups++;

                //New 5/25/2006: this for loop pass builds a containing LineItem called "Mull and Wrap" for grouped windows. Necessary
                // for clean in-FE sequencing without the need for PK to resolve postpricing issues with the change in grille and/or clips 
                // (ie clips were not added if no mullions are present and a new mullwindowgroup is added).
                if (!ForBOMGeneration) //No pricing to apply - only structure needed by the BOM generator
                    ProcessWindowGroupingPricing(mwglList, oWG, oLIM, false, AppConfig, worker, forConfiguratorPricing);
            }
            
            //7. Start converting the MullWindowGroups to LI
            foreach (AMullWindowGroup oMWG in mwglList)
            {
                //3. Setup the LI raw data
                //d. Scripting properties
                ProcessWindowGrouping(oWG, oMWG, oLIM, ref iMinNumber, ConfiguratorID, oOldLIM, sUserObj, AppConfig, KeepOverRidePricing, fIsCustomProcess, oParentLineItem, ref iLineOrder, respectLockSetting, iCountOfMullWindowGroups, KeepOverriddenCustomerPricing,
                                      //If we're skipping the parent pass, then we're on server's lastpricing so we need to treat this as the server on a 2nd pass (ie set allline prices). 
                                      //If we're suppose to be doing the src pricing loop, then we're on the first of two passes. If we're on second pass (~RunParentWGMullLoop), then treat as 2nd pass unless on the configurator.
                                      !RunParentWGMullLoop, 
                                                //always 2nd pass for BOM-gen
                                                ForBOMGeneration, 
                                                //if pricing, donot run limitations (parent or 3rd pass) || if BOM, allow this. also always run if we're not using parent from DA (see DAPricingModel.cs)
                                                ForBOMGeneration || !RunParentWGMullLoop,
                                                false,
                                                ref fHasSubItemPricingOverride,
                                                !fOnceOnlyLimitations, worker, forConfiguratorPricing);
                if (worker != null && worker.CancellationPending)
                    return null;
            }

            // Must follow the per-grouping loop, because the parent pricing reads the children it
            // built.
            if (RunParentWGMullLoop && !ForBOMGeneration)
            {
                ProcessWindowGroupingPricing(mwglList, oWG, oLIM, true, AppConfig, worker, forConfiguratorPricing);
                //now we go back up the chain in an effort to allow correct pricing for items such as grouping mull bar labor
                //and any other item such as paint that might be applied to a grouped mulled window as a whole, not just individual windows
                GetPricingForParent(
                    mwglList,
                    oParentLineItem,
                    oOldLIM,
                    KeepOverRidePricing,
                    respectLockSetting,
                    KeepOverriddenCustomerPricing);
            }

            //Configurator FDC/gop copy rest-of-wg sequences issue fix, 2.7.8 Hotfix5
            if (fHasSubItemPricingOverride)
            {
                //Regen this only if we didn't already do so on configurator pricing
                if (!forConfiguratorPricing || !oWG.ParadigmPlusAppConfig.SkipUnitConfigForBackgroundPricing)
                    strUnitConfig = oWG.GetSerialization(true, oWG.DataAccess.PKVersion, false, false); //can't simply use oWG.SetLIM() cos this can be a grouped model if there are more than 1 window
            }

            //Save it if it was generated back in step 2
            if (strUnitConfig != null)
            {
                // Assigned only after all grouping processing, so a regenerated serialization wins
                // over the one from step 3a. It stays unset when background pricing skipped the
                // unit config.
                oLIM.UnitConfiguration = strUnitConfig;
                strUnitConfig = null; //Frees for GC
            }

            //Sequencing: 2.7.7.3 (03 May 06): add sequencing support for the stock unit itself. There is no reliable way
            // to determine if they're the same (or passed unscathed from the configurator), so we'll just sort every handling to be sure.
            if (oParentLineItem != null && oParentLineItem.LineItems != null && oParentLineItem.LineItems.Count > 0)
            {
                //Sequencing, when multiple subidems are siblings
                CommonLibrary.Quotation.clsLineItem oSib = oParentLineItem.LineItems[0];
                oParentLineItem.POLineItem.Shippable = oSib.POLineItem.Shippable;
                oParentLineItem.POLineItem.RapidResponseAllowed = oSib.POLineItem.RapidResponseAllowed;
                oParentLineItem.MaximumQty = oSib.MaximumQty;
                oParentLineItem.POLineItem.RapidResponse = oSib.POLineItem.RapidResponse;
                oParentLineItem.POLineItem.RapidResponseReasonID = oSib.POLineItem.RapidResponseReasonID;
            }

            //50286: redone for lineorder++ may behavior
            int iExtraLineNumber = 0;
            // When the minor line counter started at 1, extra lines continue the numbering where
            // the groupings left iMinNumber. Otherwise each extra line gets the m_cAssignMeANumber
            // placeholder. For example, a start of 1 with two groupings that advanced iMinNumber
            // to 3 makes the extra lines start at 3.
            if (m_iNextMinorLineNumber == 1)
            {
                iExtraLineNumber = iMinNumber;
            }
            else
            {
                iExtraLineNumber = m_cAssignMeANumber;
            }

            /** 3b. Unit/wall/window grilles, unit paint, additional lines **/
            oLIM.LineItems.AddRange(ProcessExtraLines(oWG.AdditionalLines, ref iExtraLineNumber, ConfiguratorID, oOldLIM, oWG.RotationAngle, KeepOverRidePricing, ref iLineOrder, respectLockSetting, iCountOfMullWindowGroups, KeepOverriddenCustomerPricing, AppConfig, worker, forConfiguratorPricing, (IAppDataAccess)oWG.DataAccess)); //utility method to do most of the 3b object processing

            // Must stay after ProcessExtraLines.
            oLIM.LineItemMasters = oWG.ChildLineItemMasters; //this is for Revit, but it has to be after the extralines because it takes the line items out the of the additional lines collection and assigns them to the line items m_coll

            if (worker != null && worker.CancellationPending)
                return null;

            oLIM.Price = Convert.ToDouble(Price); //needed for last chance price
            oLIM.StopType = oWG.GetStopType();

            // A ClientStockUnitID of 0 means no client stock unit, so no SKU data is applied.
            if (!ForBOMGeneration && !m_NoClientStockUnits && oWG.ClientStockUnitID != 0)
            {
                CommonLibrary.StockUnits.StockUnitDescription sud = oDA.StockUnitDataAccess.GetStockUnitDescription(oDA.CurrentBrandID, oWG.ClientStockUnitID);
                CommonLibrary.StockUnits.StockUnitDescriptionList sudl = oDA.StockUnitDataAccess.GetAssociatedLIStockUnitDescriptionsForLIMStockUnit(oWG.ClientStockUnitID, oDA.CurrentBrandID);
                oLIM.ApplyClientSKU(sud, sudl);
            }
            // The LCID of the current thread culture is stored, for example 1033 for en-US.
            // Conversions on threads with different cultures therefore record different IDs.
            oLIM.PKCultureID = System.Globalization.CultureInfo.CurrentCulture.LCID;

            //v.2.7.2 (Dec 05): added thumbnailing options. These were moved here cos a multi-line unit sometimes wasn't getting the 95th %ile correct because the human
            //  eye messes up the 'true' image that is stored in the attributes of every multi-line window. If this is off, the 95th percentile is used for thumbnailing. New behavior.
            if (!forConfiguratorPricing || !oWG.ParadigmPlusAppConfig.SkipSaveDrawingsForBackgroundPricing)
            {
                if (!ForBOMGeneration)
                    GenerateAdditionalDrawings(oWG, oLIM);
            }

            VerifyProductGroupFiltering(oWG, oLIM);

            //3.x backwards compat support. If the pk sent us back a pkgeneratedlineid assignment request, overwrite the object's property with our local repo value
            VerifyPKGeneratedLineID(oLIM);

            //7. Attach PG's object if it's there. This should only be for the 2nd (server'side) pass
            if (!ForBOMGeneration)
                oLIM.AssociatedProductGroups = oDA.GetAssociatedProductGroups(oWG.WindowSets[0].WSID, oWG.WindowSets[0].TreeParentIDs);

            //1.x Backwards compatibility hack -- transfer LI rejection flag into Line Item Master
            if (oLIM != null && oOldLIM != null)
                oLIM.Rejected = oOldLIM.Rejected;

            EndDebugTrace(oAppConfig);
            return oLIM;
        }

        /// <summary>
        /// Room version of the unit conversion. It has no cancellation, and its serialization,
        /// hashing and drawing have no background-pricing skips. oOldLIM must be non-null because
        /// ConfiguratorClass is always read from it.
        /// </summary>
        public CommonLibrary.Quotation.clsLineItemMaster ConvertRoomToLIM(ARoom oRoom, Guid ConfiguratorID, CommonLibrary.Quotation.clsLineItemMaster oOldLIM, ZALDETIAUser.clsUser sUserObj, ParadigmPlusAppConfig AppConfig, 
                                                                    bool KeepOverRidePricing, bool respectLockSetting, bool KeepOverriddenCustomerPricing, bool GenerateGroupings, bool ForBOMGeneration)
        {
            //0. Basic Setup
            AddDebugTrace(oAppConfig, "Convert Room to LineItem");
            m_lLineRoomEdited.Clear();
            int iLineOrder = 1;

            //1. Setup the line item
            CommonLibrary.Quotation.clsLineItemMaster oLIM = new CommonLibrary.Quotation.clsLineItemMaster(oRoom.BaseNumber);
            oLIM.BrandID = m_iCurrentBrandID;
            oLIM.CentralizedProductFilterRuleVersion = ((IAppDataAccess)oRoom.DataAccess).GetCentralizedProductFilterRuleVersion();
            Single Price = 0;

            //1b. Check the generate groupings flag. This is here b/c we want to call these functions as normal for a regular quote gen, but 
            //    for an operational unit we may need to force it 
            if (GenerateGroupings)
            {
                //Calc this unit's groupings for combined mulling, grille truncation, and bom and then loops through every window and wall to see if 
                //they need extra lines (ie mullwindowgroups, grilles)
                foreach (WindowGroup oWG in oRoom.Walls)
                {
                    oWG.CalcMullWindowGroups(true);
                    oWG.GenerateExtraLines();

                    //Calc the group setting per window to make the wrapper. Because it uses the PreferredMulling, I moved it to the beginning.
                    oWG.CalculateBOM();
                    // The room description depends on the wall descriptions. These are only
                    // regenerated when GenerateGroupings is set.
                    oWG.GenerateDescription(); //Pull Description Column is the source of the desc, and it must be on the WG objects (so call the MainMethod, generate wg desc)
                }
            }

            //Collect the mull window groups of every wall first; they are reused for the breakout and the additional drawings
            Dictionary<Guid, MullWindowGroupList> oMulls = new Dictionary<Guid, MullWindowGroupList>();
            // Wall IDs must be unique. Dictionary.Add throws ArgumentException on a duplicate key.
            foreach (WindowGroup oWG in oRoom.Walls)
            {
                oMulls.Add(oWG.ID, oWG.GetMullWindowGroups(true));
                if (AppConfig.AllowGrilleBarTruncation)
                    oWG.CombineGrilleBars(true);
            }

            //2. Some prepping for a better short description and serialization. 
            if (!ForBOMGeneration)
            {
                // The room is serialized and hashed before its groupings are processed. Unlike the
                // unit conversion, it is not serialized again afterwards.
                oLIM.UnitConfiguration = oRoom.GetSerialization(false, oRoom.DataAccess.PKVersion);
                int iCheckDigit = 0;
                oLIM.UnitConfigurationHashCode = oRoom.CalculateHashCode(true, oRoom.DataAccess.PKVersion, ref iCheckDigit);
                oLIM.UnitConfigurationHashCheckDigit = iCheckDigit;
                oRoom.DrawEntireUnitDimensions = true;
                String strUnitDrawing = PrimeConverter.ConvertPrimeToString(oRoom.GetPrimeContainers());
                oLIM.SerializedDrawingPrimes = PrimeConverter.ConvertStringToMemoryStream(strUnitDrawing);
                oLIM.UnitDrawingHashCode = DrawingHashing.GetHashCodeForDrawing(strUnitDrawing, out iCheckDigit, m_eHashProvider);
                oLIM.UnitDrawingHashCheckDigit = iCheckDigit;
                oRoom.DrawEntireUnitDimensions = false;
                oLIM.DescriptionXML = CommonLibrary.clsBrokenOutDescriptionHelper.GetSerialization(oRoom.BrokenOutDescriptions, true);
                // new: need to send back a token of XX token to use for this master
                string strWGToken = String.Empty;

                // The token comes from the first wall whose TranslateToken result is non-empty. It
                // stays empty if no wall yields one.
                foreach (WindowGroup oWG in oRoom.Walls)
                {
                    if (strWGToken.Length > 0)
                        break; //breaks at the first token.
                    else
                        strWGToken = TranslateToken(oWG, oDA);
                }

                oLIM.Token = strWGToken;
            }
            else
            {
                oLIM.UnitConfigurationNative = oOldLIM.UnitConfigurationNative;
                oLIM.UnitConfigurationHashCode = oOldLIM.UnitConfigurationHashCode;
                oLIM.UnitConfigurationHashCheckDigit = oOldLIM.UnitConfigurationHashCheckDigit;
                oLIM.SerializedDrawingPrimes = oOldLIM.SerializedDrawingPrimes;
                oLIM.UnitDrawingHashCode = oOldLIM.UnitDrawingHashCode;
                oLIM.UnitDrawingHashCheckDigit = oOldLIM.UnitDrawingHashCheckDigit;
                oLIM.Token = oOldLIM.Token;
                oLIM.DescriptionXML = oOldLIM.DescriptionXML;
            }

            //Frontend-maintenance data embedded in the line item
            oLIM.LeadTime = -1;
            oLIM.Quantity = oRoom.Quantity;
            oLIM.CallConfiguratorOnQtyChange = oRoom.CallConfiguratorOnQtyChange;
            oLIM.GenerateBOM = oRoom.CanGenerateBOM;
            oLIM.NeedsExtraServerProcessing = oRoom.NeedsExtraServerProcessing;
            oLIM.Description = oRoom.ShortDescription;
            oLIM.ReportValues = VerifyNameValueList(oRoom.ReportValues);
            // Unconditional read of oOldLIM.
            oLIM.ConfiguratorClass = oOldLIM.ConfiguratorClass;

            //We save the next number here b/c the ProcessWindowGroups function increments min line count by sequance #s that have yet to happen
            int iMinNumber = m_iNextMinorLineNumber; //may or maynot be used depending on sequence

            /** Process each WindowGroup object in each Wall object. This is essentially a similar behavior to that in the Common DLL, but instead is 
             * limited to the room's window groups instead of just a single window group.
             */
            foreach (WindowGroup oWG in oRoom.Walls)
            {
                //1. Run the main calcs on every window first
                oWG.CalcAllLimitationsRunPK(true);
                //no master line item means this won't be grouped  
                foreach (AMullWindowGroup oMWG in oMulls[oWG.ID])
                {
                    bool bHasSubItemPricingOverride = false;
                    // Each grouping is processed as a second pass with no parent line and a count
                    // of 0. Its limitations run (true) and there is no worker.
                    ProcessWindowGrouping(oWG, oMWG, oLIM, ref iMinNumber, ConfiguratorID, oOldLIM, sUserObj, AppConfig, KeepOverRidePricing, false, null, ref iLineOrder, respectLockSetting, 0, KeepOverriddenCustomerPricing, true, ForBOMGeneration, true, false, ref bHasSubItemPricingOverride, false, null, false);
                }
            }

            //2. Extra Lines - this is in a separate loop because it has to add the mull&wrap line after transform the windows (b/c mullgroups are based on transform the new wg but return the OLD lines from the breakout engine). Essentially, we do mwg breakout all,
            //then window breakout all, then overall addl line breakout (as the handling function changes mwg line numbers - rooms only bid #65878 - and only if the mwgl contains a parent object).
            foreach (WindowGroup oWG in oRoom.Walls)
            {
                // Reset to the placeholder for every wall, so room extra lines always get
                // m_cAssignMeANumber, whatever m_iNextMinorLineNumber was.
                iMinNumber = m_cAssignMeANumber;
                oLIM.LineItems.AddRange(ProcessExtraLines(
                    oWG.AdditionalLines,
                    ref iMinNumber,
                    ConfiguratorID,
                    oOldLIM,
                    oWG.RotationAngle,
                    KeepOverRidePricing,
                    ref iLineOrder,
                    respectLockSetting,
                    0,
                    KeepOverriddenCustomerPricing,
                    AppConfig,
                    null,
                    false,
                    (IAppDataAccess)oWG.DataAccess)); //utility method to do most of the 3b object processing
            }

            oLIM.Price = Convert.ToDouble(Price); //needed for last chance price
            oLIM.StopType = GetStopType(oRoom);

            //7. Additional drawing creation routines
            if (!ForBOMGeneration)
                GenerateAdditionalRoomDrawings(oRoom, oLIM, oMulls);

            EndDebugTrace(oAppConfig);
            return oLIM;

        }

        /// <summary>
        /// Returns the internal list, not a copy. The next conversion clears it, so callers must
        /// read or copy it first.
        /// </summary>
        public List<System.Guid> GetCommentRoomEditedLines()
        {
            return m_lLineRoomEdited;
        }

        /// <summary>
        /// Only drops the data access reference. Methods such as ConvertWGToLIM read oDA directly,
        /// so the instance should not be converted with after Dispose.
        /// </summary>
        public void Dispose()
        {
            oDA = null;
        }

        /// <summary>
        /// Simpler conversion for electronic orders. Each grouping is described and priced directly
        /// through its CommonDLL, with quantity fixed at 1. No groupings, extra lines, hash codes
        /// or drawings are produced.
        /// </summary>
        public CommonLibrary.Quotation.clsLineItemMaster ConvertWGToLIMForEDI(AWindowGroup oWG, Guid ConfiguratorID, CommonLibrary.Quotation.clsLineItemMaster oOldLIM)
        {
            m_lLineRoomEdited.Clear(); //must be done before conversions

            CommonLibrary.Quotation.clsLineItemMaster oLIM = new CommonLibrary.Quotation.clsLineItemMaster(oWG.BaseNumber);
            oLIM.BrandID = m_iCurrentBrandID;

            DateTime dtConfiguratorStart;
            Single BasePrice = 0;
            Single Price = 0;
            Single TotalPriceRaw = 0;
            double FinalCredits = 0;

            oLIM.CentralizedProductFilterRuleVersion = ((IAppDataAccess)oWG.DataAccess).GetCentralizedProductFilterRuleVersion();
            oLIM.UnitConfiguration = oWG.GetSerialization(true, true, oWG.DataAccess.PKVersion);
            oLIM.Description = "";
            oLIM.DescriptionXML = "";
            oLIM.LeadTime = -1;
            oLIM.Quantity = 1;
            oLIM.Price = 0;

            // Unlike the other conversions, this one tolerates a null app config and falls back to
            // "None Assigned".
            if (oAppConfig == null || !oAppConfig.LetPKSetCommentRoomField || oWG.CommentRoomField == null || oWG.CommentRoomField == "")
                oLIM.Room = "None Assigned";
            else
                oLIM.Room = oWG.CommentRoomField;

            // The unit is drawn before the mull window groups are read.
            oWG.DrawMe();

            MullWindowGroupList oMWGL;
            oMWGL = oWG.GetMullWindowGroups(true);

            foreach (AMullWindowGroup oMWG in oMWGL)
            {
                //Descriptions, with optional performance recording
                dtConfiguratorStart = System.DateTime.Now;
                oMWG.CommonDLL.GenerateDescriptions();
                if (m_oConfigApp != null && m_oConfigApp.RecordPerformanceData && CommonLibrary.PerformanceData.AddPerformanceDataStatic.AddPerformanceDataObject != null)
                    CommonLibrary.PerformanceData.AddPerformanceDataStatic.AddPerformanceDataObject.InsertConfiguratorPerformanceRecordTimed(dtConfiguratorStart, System.DateTime.Now, CommonLibrary.PerformanceData.TimedInfoOperation.GenerateDescriptions, true, CommonLibrary.ConfiguratorTypes.NOCONFIGPNP, Windowset.GetIdentifierForWindowSetList(oWG.WindowSets), m_oConfigApp.ConfiguratorSessionID, m_bForCombinedProductSelectionAndDEC, oMWG.DataAccess.CurrentBrandID);

                //Pricing, with optional performance recording
                dtConfiguratorStart = System.DateTime.Now;
                oMWG.CommonDLL.Pricing();
                if (m_oConfigApp != null && m_oConfigApp.RecordPerformanceData && CommonLibrary.PerformanceData.AddPerformanceDataStatic.AddPerformanceDataObject != null)
                    CommonLibrary.PerformanceData.AddPerformanceDataStatic.AddPerformanceDataObject.InsertConfiguratorPerformanceRecordTimed(dtConfiguratorStart, System.DateTime.Now, CommonLibrary.PerformanceData.TimedInfoOperation.Pricing, true, CommonLibrary.ConfiguratorTypes.NOCONFIGPNP, Windowset.GetIdentifierForWindowSetList(oWG.WindowSets), m_oConfigApp.ConfiguratorSessionID, m_bForCombinedProductSelectionAndDEC, oWG.DataAccess.CurrentBrandID);

                //Creation of Line Item for Client
                CommonLibrary.Quotation.clsLineItem oLI = new CommonLibrary.Quotation.clsLineItem();
                if (oMWG.CommonDLL.ShortDescription != null)
                    oLI.Description = oMWG.CommonDLL.ShortDescription;
                oLI.DescriptionXML = CommonLibrary.clsBrokenOutDescriptionHelper.GetSerialization(oMWG.CommonDLL.BrokenOutDescriptions, true);
                // Placeholder only. The grouping lead time overwrites it below.
                oLI.LeadTime = -1;
                oLI.Quantity = 1;
                oLI.ProductCode = oMWG.CommonDLL.ProductCode;
                oLI.CategoryCode = oMWG.CommonDLL.CategoryCode;
                oLI.PKGeneratedLineID = oMWG.CommonDLL.PKGeneratedLineID;
                // Slot 9 receives the glass count as a string, and slot 8 the window count as an
                // int.
                oLI.ExtraFields[9] = oMWG.CommonDLL.GlassCount.ToString();
                oLI.ExtraFields[8] = oMWG.CommonDLL.Windows.Count;

                oLI.LeadTime = oMWG.LeadTime;
                oLI.PurchasingLeadTime = oMWG.PurchasingLeadTime;

                Single LineUpcharge = 0;
                MIREVELCommon oCommon = oMWG.CommonDLL;
                BasePrice = Convert.ToSingle(oCommon.BasePrice);
                CalculatePrice(ref BasePrice, ref LineUpcharge, ref TotalPriceRaw, ref FinalCredits, oCommon);

                // Modifiers are cloned so the line does not share objects with the CommonDLL
                // lists. Custom and Override are cleared, so no value is flagged as user-entered.
                foreach (CommonLibrary.NameValue.clsNameValueVisible oPM in (ArrayList)oCommon.PricingModifiers)
                {
                    CommonLibrary.NameValue.clsNameValueVisible newVal = ((CommonLibrary.NameValue.clsNameValueVisible)oPM.Clone());
                    newVal.Custom = false;
                    newVal.Override = false;
                    oLI.PricingModifiers.Add(newVal);
                }
                foreach (CommonLibrary.NameValue.clsNameValueVisible oPM in (ArrayList)oCommon.CustomerPricingModifiers)
                {
                    CommonLibrary.NameValue.clsNameValueVisible newVal = ((CommonLibrary.NameValue.clsNameValueVisible)oPM.Clone());
                    newVal.Custom = false;
                    newVal.Override = false;
                    oLI.PricingModifiersCustomer.Add(newVal);
                }
                foreach (CommonLibrary.NameValue.clsNameValueVisible oCM in (ArrayList)oCommon.CostModifiers)
                {
                    CommonLibrary.NameValue.clsNameValueVisible newVal = ((CommonLibrary.NameValue.clsNameValueVisible)oCM.Clone());
                    newVal.Custom = false;
                    newVal.Override = false;
                    oLI.CostMods.Add(newVal);
                }
                foreach (CommonLibrary.NameValue.clsNameValueVisible oDM in oCommon.Discounts)
                {
                    CommonLibrary.NameValue.clsNameValueVisible newVal = ((CommonLibrary.NameValue.clsNameValueVisible)oDM.Clone());
                    newVal.Custom = false;
                    newVal.Override = false;
                    oLI.Discounts.Add(newVal);
                }

                oLI.LineItemID = oMWG.ID;
                oLI.ConfiguratorID = ConfiguratorID;
                oLI.ConfiguratorType = CommonLibrary.ConfiguratorTypes.NOCONFIGPNP;

                //fill the price and other fields
                this.FillLineItemPrice(oLI, BasePrice, LineUpcharge, TotalPriceRaw, oOldLIM, BasePrice, false, false, oCommon.DealerQuotePrice, false, FinalCredits);

                // The master price is the sum of the grouping base prices. For example, groupings
                // of 100 and 250 give 350.
                Price += BasePrice;

                oLI.Room = oMWG.CommonDLL.CommentRoomField;
                if (oMWG.CommonDLL.CommentRoomFieldEdited) // if edited, put this line item on list
                    m_lLineRoomEdited.Add(oLI.LineItemID);

                oLI.LineItemOrder = oMWG.LineNumber;

                // Same numbering rule as the unit conversion. Only a counter that started at 1
                // lets the grouping's own line number be used; otherwise the placeholder is used.
                if (m_iNextMinorLineNumber == 1)
                    oLI.Number = oMWG.LineNumber;
                else
                    oLI.Number = m_cAssignMeANumber;

                oLI.RoughOpeningHeight = Convert.ToSingle(oMWG.CommonDLL.ROHeight);
                oLI.RoughOpeningWidth = Convert.ToSingle(oMWG.CommonDLL.ROWidth);
                // POLineItem may be null, in which case rapid response data is not copied.
                if (oLI.POLineItem != null)
                {
                    oLI.POLineItem.RapidResponse = oMWG.CommonDLL.RapidResponse;
                    oLI.POLineItem.RapidResponseReasonID = oMWG.CommonDLL.RapidResponseReasonId;
                }
                foreach (CommonLibrary.AppliedPromotion oP in oMWG.CommonDLL.AppliedPromotions)
                    oLI.AppliedPromotions.Add(oP.Clone());
                oLI.PricingComplete = oMWG.CommonDLL.PricingComplete;
                oLIM.AddLineItem(oLI);
            }
            oLIM.Price = Convert.ToDouble(Price);

            //3.x backwards compat support. If the pk sent us back a pkgeneratedlineid assignment request, overwrite the object's property with our local repo value
            VerifyPKGeneratedLineID(oLIM);

            return oLIM;
        }

        /// <summary>
        /// Loads a serialized unit config into a new window group. The oDA parameter hides the
        /// field of the same name. The performance counter runs only when a performance list was
        /// supplied.
        /// </summary>
        public AWindowGroup ConvertConfigToWG(string UnitConfig, IDataAccess oDA, bool ScreensRequired)
        {
            AddDebugTrace(oAppConfig, "Load Unit");

            //compeware bid #48422 (2.7.7.13 Q, 28Jul06)
            CommonLibrary.ParadigmPerformance oPerfLoadUnitTime = null;
            if (ppl != null)
            {
                oPerfLoadUnitTime = ppl.AddCounter("Load Unit", "Loading unit into configurator");
                oPerfLoadUnitTime.Start();
            }

            AWindowGroup oWG = (AWindowGroup)GetWindowGroup();
            oWG.DebugMode = debugmode;
            oWG.ScreensRequired = ScreensRequired;
            oWG.Quote = m_oQuote;
            oWG.LoadSerialization(UnitConfig, false); //loadscreens arg b/c it's faster to just regen them

            //compeware bid #48422 (2.7.7.13 Q, 28Jul06)
            if (oPerfLoadUnitTime != null)
                oPerfLoadUnitTime.Stop();

            EndDebugTrace(oAppConfig);
            return oWG;
        }

        /// <summary>
        /// Defaults to the configurator context.
        /// </summary>
        public AWindowGroup ConvertLIMToWG(CommonLibrary.Quotation.clsLineItemMaster oLIM, IDataAccess oDA, bool ScreensRequired)
        {
            return ConvertLIMToWG(oLIM, oDA, ScreensRequired, WindowGroupContexts.CONFIGURATOR);
        }

        /// <summary>
        /// Defaults forCopy to false.
        /// </summary>
        public AWindowGroup ConvertLIMToWG(CommonLibrary.Quotation.clsLineItemMaster oLIM, IDataAccess oDA, bool ScreensRequired, WindowGroupContexts context)
        {
            return ConvertLIMToWG(oLIM, oDA, ScreensRequired, context, false);
        }

        public AWindowGroup ConvertLIMToWG(CommonLibrary.Quotation.clsLineItemMaster oLIM, IDataAccess oDA, bool ScreensRequired, WindowGroupContexts context, bool forCopy)
        {
                ConvertLIMToWGParams parameters = new ConvertLIMToWGParams();
                parameters.DataAccess = oDA;
                parameters.ScreensRequired = ScreensRequired;
                parameters.Context = context;
                parameters.ForCopy = forCopy;

                return ConvertLIMToWG(oLIM, parameters);
        }
        
        #endregion

    }
}
