/*
 * Works on a window group's mull window groups, whose CommonDLL holds custom-process flags,
 * comments and pricing collections. ComputePricingForDisplayLogic rebuilds and draws the group,
 * calculates its BOM, prices it in passes, hands the priced model to a display callback and then
 * clears the pricing, so prices sit on the model only while the callback runs. Customer pricing
 * works on clones: CalculateCustomerPrice prepares one and a reusable worker quote,
 * ThreadedCustomerPricingLogic converts and prices it while watching for cancellation, and
 * CreatePricingOutputFromLIM folds the lines into totals, nodes and promotions. Other members
 * clear soft stops and decide mulling permissions, drawing status messages and step sets.
 */
using System;
using System.Collections.Generic;
using System.Collections;
using System.Text;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using WeltaRia.Data;
using WeltaRia.ProgrammingPoints;
using ZALDETIA.PKError;
using ZALDETIA.User;
using DorroTo.RenderControl;
using WeltaRia.BusinessLogic.Resources;
using DorroTo.RenderControl.Primes;
using WeltaRia.CommonQAManagement;
using ZALDETIA.CommonLibrary.Quotation;
using System.Runtime.CompilerServices;
using System.Windows; //PB-35595

namespace WeltaRia.BusinessLogic
{
    public partial class BusinessLogicDEC
    {

        /// <summary>
        /// Writes the same value to both CustomProcess and UserSelectedCustomProcess of each mull
        /// window group that GetMullWindowGroups returns, so the two flags stay equal.
        /// BetweenInitialProductSelectionAndDEC sets the same pair of flags when a special order
        /// unit is the default.
        /// </summary>
        public static void SetCustomProcess(AWindowGroup windowGroup, bool customProcess)
        {
            foreach (AMullWindowGroup oMWG in windowGroup.GetMullWindowGroups())
            {
                oMWG.CommonDLL.CustomProcess = customProcess;
                oMWG.CommonDLL.UserSelectedCustomProcess = customProcess;
            }
        }

        /// <summary>
        /// A wrappingIndex of -1 writes the comment to every wrapping line. An index of zero or
        /// more names one line, and an index at or past the number of mull window groups changes
        /// nothing. For example, with three groups index 2 sets the third comment and index 3 is
        /// ignored.
        /// </summary>
        public static void SetCustomProcessComment(AWindowGroup windowGroup, int wrappingIndex, string comment)
        {
            MullWindowGroupList mullWindowGroups = windowGroup.GetMullWindowGroups();
            if (wrappingIndex == -1)
            {
                // Set on all wrapping lines
                foreach (AMullWindowGroup oMWG in mullWindowGroups)
                {
                    oMWG.CommonDLL.CustomProcessComment = comment;
                }
            }
            else
            {
                // Set just on one wrapping line
                if (mullWindowGroups.Count > wrappingIndex)
                {
                    mullWindowGroups[wrappingIndex].CommonDLL.CustomProcessComment = comment;
                }
            }
        }

        /// <summary>
        /// A non-negative wrappingIndex reads that group's comment directly, so it must be below
        /// the number of groups. A negative index folds all comments into one value: the first
        /// non-empty comment is kept, and the first later comment that differs replaces it with the
        /// localized AnswersDiffer text, which then stays for the rest of the loop. Example:
        /// comments A, A, B give AnswersDiffer; A, A, A give A; null then A give A, because an
        /// empty result so far is simply overwritten. With no groups the result is null.
        /// </summary>
        public static string GetCustomProcessComment(AWindowGroup windowGroup, int wrappingIndex)
        {
            string customProcessComment = null;
            if (wrappingIndex >= 0)
            {
                customProcessComment = windowGroup.mullWindowGroups[wrappingIndex].CommonDLL.CustomProcessComment;
            }
            else
            {
                // Show all wrapping comments

                foreach (AMullWindowGroup mwg in windowGroup.mullWindowGroups)
                {
                    string thisOne = mwg.CommonDLL.CustomProcessComment;
                    if (string.IsNullOrEmpty(customProcessComment))
                    {
                        customProcessComment = thisOne;
                    }
                    else if (customProcessComment != thisOne)
                    {
                        customProcessComment = WeltaRia.BusinessLogic.Resources.Strings.AnswersDiffer;
                    }
                }
            }

            return customProcessComment;
        }

        /// <summary>
        /// Returns one wrapper per common, in the order EnumerateCommonsForBom yields them: every
        /// mull window group in pre-order, then the group's additional lines, then each mull
        /// group's own additional lines. GenerateBOMXmlMulti is called on a clone made with the
        /// same data access, not on windowGroup itself.
        /// </summary>
        public static List<MultilevelBomWrapper> GetNewMultiLevelBOM(AWindowGroup windowGroup, ParadigmPlusAppConfig ConfiguratorConfiguration, ConfiguratorAppObject ConfiguratorAppObject, bool ForUXConfigurator)
        {
            AWindowGroup wgClone = Convertor.CreateWindowGroupClone(windowGroup, windowGroup.DataAccess);
            WindowGroup.GenerateBOMXmlMulti(wgClone.ParadigmPlusAppConfig, ConfiguratorAppObject, wgClone, ForUXConfigurator);

            var allBOM = new List<MultilevelBomWrapper>();
            foreach (MIREVELCommon common in BusinessLogicDEC.EnumerateCommonsForBom(wgClone))
            {
                var bomWrapper = new MultilevelBomWrapper();
                bomWrapper.CommonAssemblies = new MultilevelBomList();
                bomWrapper.WindowAssemblies = new List<MultilevelBomList>();

                //This tells you where the bom was generated in the script
                bomWrapper.CommonAssemblies.ScriptHistory = common.MultiLevelBOM.ScriptHistory;
                // CommonAssemblies is filled entry by entry from the common's multi-level BOM, so
                // it is its own list holding the same child BOM entries. WindowAssemblies below
                // receives each window's MultiLevelBOM, one entry per window in common.Windows
                // order.
                foreach (MultilevelBom childBom in common.MultiLevelBOM)
                {
                    bomWrapper.CommonAssemblies.Add(childBom);
                }
                
                foreach (AWindow window in common.Windows)
                {
                    bomWrapper.WindowAssemblies.Add(window.MultiLevelBOM);
                }

                allBOM.Add(bomWrapper);
            }

            return allBOM;
        }

        /// <summary>
        /// The ComputingPricingForDisplay flag covers the whole run, and the reset sits in finally
        /// so it is cleared even when a step throws. Pricing is built on the live model, handed to
        /// DisplayFunction together with State, and cleared again afterwards. If a step throws
        /// before the final clear, only the flag is reset; pricing, additional lines and mull
        /// groups stay as they were at the throw.
        /// </summary>
        public static void ComputePricingForDisplayLogic(AWindowGroup windowGroup, ParadigmPlusAppConfig ConfiguratorConfiguration, ConfiguratorAppObject ConfiguratorAppObject, bool InUXConfigurator, ComputePricingForDisplayDisplayLogic DisplayFunction, object State)
        {
            try
            {
                windowGroup.ComputingPricingForDisplay = true;

                // The true argument is passed only on this first rebuild; the rebuild after the
                // display uses the default. Mull groups are rebuilt before drawing, BOM
                // calculation, extra-line generation and the stock unit lookup, and all of this
                // runs before any pricing, so pricing starts from a freshly drawn model with its
                // BOM calculated.
                windowGroup.CalcMullWindowGroups(true);
                windowGroup.DrawMe();
                windowGroup.CalculateBOM();
                windowGroup.GenerateExtraLines();
                windowGroup.DoStockUnitReverseLookup();

                // Captured after the rebuild above, so the passes below walk the groups that
                // CalcMullWindowGroups has just produced.
                MullWindowGroupList mwgl = windowGroup.mullWindowGroups;

                foreach (AMullWindowGroup mwg in mwgl)
                {
                    // Starting clean matters: ProcessWindowGroupingPricing skips any group whose
                    // PricingRan is already true outside the parent pass, so a flag left over from
                    // an earlier run would keep that group from being priced.
                    BusinessLogicDEC.ClearPricing(mwg);
                }

                // Three passes over every group and, through recursion, its children. Pass one
                // prices unpriced groups whose UnitType is not Composite. Pass two prices whatever
                // is still unpriced, which leaves the Composite ones. Pass three reprices every
                // group with RunningTopLevelPricing set. Example: a Composite group A with a child
                // B of another type is priced B, then A, then A and B again as top-level lines.
                if (ConfiguratorConfiguration.RunSecondPassForMullingGroups) // Proper Wrapping Pricing 
                {
                    foreach (AMullWindowGroup mwg in mwgl)
                    {
                        BusinessLogicDEC.ProcessWindowGroupingPricing(windowGroup, mwg, "Composite", false, ConfiguratorAppObject, InUXConfigurator);
                    }

                    foreach (AMullWindowGroup mwg in mwgl)
                    {
                        BusinessLogicDEC.ProcessWindowGroupingPricing(windowGroup, mwg, null, false, ConfiguratorAppObject, InUXConfigurator);
                    }

                    foreach (AMullWindowGroup mwg in mwgl)
                    {
                        BusinessLogicDEC.ProcessWindowGroupingPricing(windowGroup, mwg, null, true, ConfiguratorAppObject, InUXConfigurator);
                    }
                }
                else //Legacy Behavior
                {
                    // Legacy path: one Pricing call per group in the list, through
                    // RunPricingLogic, with no walk into Children and no PricingRan bookkeeping.
                    foreach (AMullWindowGroup mwg in mwgl)
                    {
                        BusinessLogicDEC.RunPricingLogic(mwg.CommonDLL, ConfiguratorAppObject, InUXConfigurator);
                    }
                }

                // Run pricing logic of the additional lines
                foreach (MIREVELCommon oCommon in windowGroup.AdditionalLines)
                {
                    // Additional lines are priced after the mull groups and before the display
                    // callback, so their prices appear in the same report. ClearPricing does not
                    // touch them, but the list itself is emptied at the end.
                    BusinessLogicDEC.RunPricingLogic(oCommon, ConfiguratorAppObject, InUXConfigurator);
                }

                // The callback sees the model while it is priced. GetPricingDisplayText passes
                // GetPriceDisplayCalculations, which casts State back to the StringBuilder it was
                // handed.
                DisplayFunction(windowGroup, ConfiguratorAppObject, State);

                foreach (AMullWindowGroup mwg in mwgl)
                {
                    // Removes the display pricing so it does not stay on the groups after the
                    // callback returns.
                    BusinessLogicDEC.ClearPricing(mwg);
                }

                // Make sure we don't mistakingly show Stock Unit prices and steps when they're not part of this wg
                windowGroup.ClearClientStockUnitID();
                // Rebuilt without the true argument used at the start, and only after the client
                // stock unit ID has been cleared.
                windowGroup.CalcMullWindowGroups();

                // Need to make sure that all of the additionalLines aren't still a part of the window groups
                // If this isn't done, any subsequent Hard Check will blow up.
                // See SR 295 as to why this is necessary
                windowGroup.AdditionalLines.Clear();
            }
            finally
            {
                // Reset on every exit, including an exception from any step above.
                windowGroup.ComputingPricingForDisplay = false;
            }
        }

        /// <summary>
        /// Runs the full display-pricing sequence and returns what GetPriceDisplayCalculations
        /// wrote into the StringBuilder. AppendLinePriceReport reads ConfiguratorAppObject.User
        /// directly, so ConfiguratorAppObject must not be null whenever there is a line to report.
        /// RunSecondPassForMullingGroups in ConfiguratorConfig chooses between the three-pass and
        /// the legacy pricing.
        /// </summary>
        public static string GetPricingDisplayText(AWindowGroup windowGroup, ParadigmPlusAppConfig ConfiguratorConfig, ConfiguratorAppObject ConfiguratorAppObject, bool ForUXConfigurator)
        {
            StringBuilder stringBuilder = new StringBuilder();
            ComputePricingForDisplayLogic(windowGroup, ConfiguratorConfig, ConfiguratorAppObject, ForUXConfigurator, BusinessLogicDEC.GetPriceDisplayCalculations, stringBuilder);
            return stringBuilder.ToString();
        }

        #region StopTypes

        /// <summary>
        /// Turns each Soft stop into None and leaves Hard stops alone, across the same places
        /// CheckForHardStop scans: group and windowset dimensions, windows and sub-units, windowset
        /// mulls, wrapping questions and group-level mulls. Calling it again changes nothing
        /// further.
        /// </summary>
        public static void ClearSoftStops(AWindowGroup windowGroup)
        {
            foreach (Dimension oDim in windowGroup.Dimensions)
            {
                if (oDim.StopType == StopTypeEnum.TAG_StopType_Soft)
                {
                    oDim.StopType = StopTypeEnum.TAG_StopType_None;
                }
            }

            foreach (AWindowset oWS in windowGroup.WindowSets)
            {
                foreach (Dimension oDim in oWS.Dimensions)
                {
                    if (oDim.StopType == StopTypeEnum.TAG_StopType_Soft)
                    {
                        oDim.StopType = StopTypeEnum.TAG_StopType_None;
                    }
                }

                // Both Windows and SubUnits of the windowset are visited, and the window helper
                // also recurses into each window's own SubUnits. Clearing is idempotent, so a
                // window reached more than once ends the same.
                foreach (AWindow oWindow in oWS.Windows)
                {
                    ClearSoftStops(oWindow);
                }

                foreach (AWindow oWindow in oWS.SubUnits)
                {
                    ClearSoftStops(oWindow);
                }

                // Windowset mulls are visited only when WSMullsInWindowGroup is false; the
                // group-level mulls are cleared at the end in either case. CheckForHardStop uses
                // the same condition.
                if (!windowGroup.WSMullsInWindowGroup)
                {
                    foreach (Mull oMull in oWS.mulls)
                    {
                        ClearSoftStops(oMull);
                    }
                }
            }

            // Wrapping questions hang off the mull window group's WrappingDLL, which can be null;
            // such groups are skipped.
            foreach (AMullWindowGroup oMWG in windowGroup.mullWindowGroups)
            {
                if (oMWG.WrappingDLL != null)
                {
                    foreach (QuestionGroup oQG in oMWG.WrappingDLL.QuestionGroups)
                    {
                        foreach (Question oQuestion in oQG.Questions)
                        {
                            if (oQuestion.StopType == StopTypeEnum.TAG_StopType_Soft)
                            {
                                oQuestion.StopType = StopTypeEnum.TAG_StopType_None;
                            }
                        }
                    }
                }
            }

            foreach (Mull oMull in windowGroup.mulls)
            {
                ClearSoftStops(oMull);
            }
        }

        /// <summary>
        /// Covers a window's dimensions, ordinary question groups, grille question group, grille
        /// application questions, grille pattern questions and glass questions, each optional part
        /// checked for null first. It then recurses into SubUnits, so sub-units nested at any depth
        /// are cleared.
        /// </summary>
        private static void ClearSoftStops(AWindow window)
        {
            foreach (Dimension oDim in window.Dimensions)
            {
                if (oDim.StopType == StopTypeEnum.TAG_StopType_Soft)
                {
                    oDim.StopType = StopTypeEnum.TAG_StopType_None;
                }
            }

            foreach (QuestionGroup oQG in window.QuestionGroups)
            {
                foreach (Question oQuestion in oQG.Questions)
                {
                    if (oQuestion.StopType == StopTypeEnum.TAG_StopType_Soft)
                    {
                        oQuestion.StopType = StopTypeEnum.TAG_StopType_None;
                    }
                }
            }

            if (window.GrilleQuestionGroup != null)
            {
                foreach (GrilleQuestion oQuestion in window.GrilleQuestionGroup.GrilleQuestions)
                {
                    if (oQuestion.StopType == StopTypeEnum.TAG_StopType_Soft)
                    {
                        oQuestion.StopType = StopTypeEnum.TAG_StopType_None;
                    }
                }
            }

            if (window.Grilleapp != null)
            {
                foreach (Question oQuestion in window.Grilleapp.Questions)
                {
                    if (oQuestion.StopType == StopTypeEnum.TAG_StopType_Soft)
                    {
                        oQuestion.StopType = StopTypeEnum.TAG_StopType_None;
                    }
                }
            }

            if (window.Grillepattern != null)
            {
                foreach (Question oQuestion in window.Grillepattern.Questions)
                {
                    if (oQuestion.StopType == StopTypeEnum.TAG_StopType_Soft)
                    {
                        oQuestion.StopType = StopTypeEnum.TAG_StopType_None;
                    }
                }
            }

            if (window.glass != null)
            {
                foreach (Glass g in window.glass)
                {
                    foreach (Question oQuestion in g.Questions)
                    {
                        if (oQuestion.StopType == StopTypeEnum.TAG_StopType_Soft)
                        {
                            oQuestion.StopType = StopTypeEnum.TAG_StopType_None;
                        }
                    }
                }
            }

            foreach (AWindow subunit in window.SubUnits)
            {
                ClearSoftStops(subunit);
            }
        }

        /// <summary>
        /// A mull carries four separate stop-type properties plus the extensible questions of its
        /// selected option; each is demoted from Soft to None on its own.
        /// </summary>
        private static void ClearSoftStops(Mull mull)
        {
            if (mull.MullTypeStopType == StopTypeEnum.TAG_StopType_Soft)
            {
                mull.MullTypeStopType = StopTypeEnum.TAG_StopType_None;
            }
            if (mull.MullValueStopType == StopTypeEnum.TAG_StopType_Soft)
            {
                mull.MullValueStopType = StopTypeEnum.TAG_StopType_None;
            }
            if (mull.CustomMullValueStopType == StopTypeEnum.TAG_StopType_Soft)
            {
                mull.CustomMullValueStopType = StopTypeEnum.TAG_StopType_None;
            }
            if (mull.MullOptionStopType == StopTypeEnum.TAG_StopType_Soft)
            {
                mull.MullOptionStopType = StopTypeEnum.TAG_StopType_None;
            }

            foreach (ExtensibleMullQuestion oExtensibleMullQuestion in mull.QuestionsForSelectedOption)
            {
                if (oExtensibleMullQuestion.StopType == StopTypeEnum.TAG_StopType_Soft)
                {
                    oExtensibleMullQuestion.StopType = StopTypeEnum.TAG_StopType_None;
                }
            }
        }

        #endregion StopTypes

        #region Drawing Status

        /// <summary>
        /// Builds the status list for the drawing area. currentList is reused unless it is null or
        /// the state is ProductSelectionForChange, which always starts a fresh list. Product
        /// selection states add one ProductSelection message. In the DEC state messages are added
        /// only when the selected drawing has no primes; a drawing with primes, an empty or null
        /// drawing list, and any other state return null. selectedIndex must lie inside the drawing
        /// list.
        /// </summary>
        public static DrawingStatusMessageList GetCurrentDrawingStatus(AWindowGroup windowGroup, CurrentConfiguratorState configuratorState, DCDrawingList drawingList, int selectedIndex, DrawingStatusMessageList currentList)
        {
            DrawingStatusMessageList statusMessages = currentList;
            if (statusMessages == null || configuratorState == CurrentConfiguratorState.ProductSelectionForChange)
            {
                statusMessages = new DrawingStatusMessageList();
            }

            // Messages are appended to the reused list, so a caller that passes the previous list
            // back in accumulates them.
            if (configuratorState == CurrentConfiguratorState.ProductSelection || configuratorState == CurrentConfiguratorState.ProductSelectionForChange)
            {
                statusMessages.Add(new DrawingStatusMessage(false, false, DrawingStatusMessageType.ProductSelection));
            }
            else if (configuratorState == CurrentConfiguratorState.DEC)
            {
                // An empty or null prime list on the selected drawing is what triggers status
                // messages here. GetLatestPrimes in this class always assigns a non-null oPCS.
                if (drawingList != null && drawingList.Count > 0 &&
                    (drawingList[selectedIndex].oPCS == null || drawingList[selectedIndex].oPCS.Count == 0))
                {
                    // Overridden together with a null prime list yields the special-order message
                    // alone, with no dimension or question guidance.
                    if (drawingList[selectedIndex].Overridden && drawingList[selectedIndex].oPCS == null)
                    {
                        statusMessages.Add(new DrawingStatusMessage(false, true, DrawingStatusMessageType.SpecialOrderCannotBeDisplayed));
                    }
                    else
                    {
                        // Otherwise the list gets a ProductSelection entry, then either a single
                        // Dimensions entry when a visible unlocked dimension is a hard stop, or an
                        // optional Dimensions entry followed by a Questions entry.
                        statusMessages.Add(new DrawingStatusMessage(true, false, DrawingStatusMessageType.ProductSelection));

                        bool hasVisibleUnlockedDimension = false;
                        bool hasHardStopDimension = false;
                        HasVisibleUnlockedHardStopDimension(windowGroup, out hasVisibleUnlockedDimension, out hasHardStopDimension);

                        if (hasHardStopDimension)
                        {
                            statusMessages.Add(new DrawingStatusMessage(false, false, DrawingStatusMessageType.Dimensions));
                        }
                        else
                        {
                            if (hasVisibleUnlockedDimension)
                            {
                                statusMessages.Add(new DrawingStatusMessage(true, false, DrawingStatusMessageType.Dimensions));
                            }
                            statusMessages.Add(new DrawingStatusMessage(false, false, DrawingStatusMessageType.Questions));
                        }
                    }
                }
                else
                {
                    // A selected drawing that already has primes, or a null or empty drawing list,
                    // gets null rather than an empty list.
                    statusMessages = null;
                }
            }
            else
            {
                statusMessages = null;
            }

            return statusMessages;
        }

        /// <summary>
        /// Scans group dimensions, then each windowset's dimensions and its primary windows'
        /// dimensions (not sub-units), looking only at dimensions that are visible and unlocked.
        /// hasHardStopDimension is overwritten by each such dimension, but every loop breaks as
        /// soon as it turns true, so once set it sticks and the method returns at the next check.
        /// Example: visible unlocked dimensions Soft then Hard give true, true; a Hard dimension
        /// that is hidden or locked is ignored.
        /// </summary>
        private static void HasVisibleUnlockedHardStopDimension(AWindowGroup windowGroup, out bool hasVisibleUnlockedDimension, out bool hasHardStopDimension)
        {
            hasVisibleUnlockedDimension = false;
            hasHardStopDimension = false;

            if (windowGroup.Dimensions != null && windowGroup.Dimensions.Count > 0)
            {
                foreach (Dimension dimension in windowGroup.Dimensions)
                {
                    if (dimension.Visible && !dimension.Locked)
                    {
                        hasVisibleUnlockedDimension = true;
                        hasHardStopDimension = dimension.StopType == StopTypeEnum.TAG_StopType_Hard;
                    }
                    if (hasHardStopDimension)
                    {
                        break;
                    }
                }

                if (hasHardStopDimension)
                {
                    return;
                }
            }

            // The windowset scan is reached only when no group dimension was a visible unlocked
            // hard stop.
            if (windowGroup != null && windowGroup.WindowSets != null && windowGroup.WindowSets.Count > 0)
            {
                foreach (AWindowset windowset in windowGroup.WindowSets)
                {
                    if (windowset.Dimensions != null && windowset.Dimensions.Count > 0)
                    {
                        foreach (Dimension dimension in windowset.Dimensions)
                        {
                            if (dimension.Visible && !dimension.Locked)
                            {
                                hasVisibleUnlockedDimension = true;
                                hasHardStopDimension = dimension.StopType == StopTypeEnum.TAG_StopType_Hard;
                            }
                            if (hasHardStopDimension)
                            {
                                break;
                            }
                        }

                        if (hasHardStopDimension)
                        {
                            return;
                        }
                    }

                    if (windowset.Windows != null && windowset.Windows.Count > 0)
                    {
                        foreach (AWindow window in windowset.Windows)
                        {
                            if (window.Dimensions != null && window.Dimensions.Count > 0)
                            {
                                foreach (Dimension dimension in window.Dimensions)
                                {
                                    if (dimension.Visible && !dimension.Locked)
                                    {
                                        hasVisibleUnlockedDimension = true;
                                        hasHardStopDimension = dimension.StopType == StopTypeEnum.TAG_StopType_Hard;
                                    }
                                    if (hasHardStopDimension)
                                    {
                                        break;
                                    }
                                }

                                // Breaking here leaves the window loop; the check after it then
                                // returns before later windowsets are scanned.
                                if (hasHardStopDimension)
                                {
                                    break;
                                }
                            }
                        }
                    }

                    if (hasHardStopDimension)
                    {
                        return;
                    }
                }
            }
        }

        #endregion

        #region Mulling

        /// <summary>
        /// Checks run in order and the first that applies decides: hidden mull button, no
        /// windowsets, a booked quote with changes disabled, a keep-size group that may not grow,
        /// the sun room configurator, then mulling-grid or standard workflows, standard adds or a
        /// rotated image. Only after those does the effective workflow matter: CustomMulling allows
        /// mulling, and otherwise the last windowset must be stackable and the windowset count must
        /// stay under NumberHighLimit, where zero means no limit.
        /// </summary>
        public static bool CanMullUnit(AWindowGroup windowGroup, bool wasBooked, bool addingStandard, bool addingWindowSetStandard, bool imageRotated, clsUser user, bool debug)
        {
            bool canMull = false;
            if (windowGroup.ParadigmPlusAppConfig.HideMullUnit)
            {
                canMull = false;
            }
            else if (windowGroup.WindowSets == null || windowGroup.WindowSets.Count == 0)
            {
                canMull = false;
            }
            else if (wasBooked && windowGroup.ParadigmPlusAppConfig.DisableChangeButtonForBookedOrOrderedQuotes)
            {
                canMull = false;
            }
            else if (!windowGroup.GrowSize && !windowGroup.ParadigmPlusAppConfig.AllowAddForKeepSizeWG)
            {
                canMull = false;
            }
            else if (windowGroup.DataAccess.InSunRoomConfigurator)
            {
                canMull = false;
            }
            else if (windowGroup.MullingWorkflow == MullingWorkflows.MullingGrid || windowGroup.MullingWorkflow == MullingWorkflows.Standard ||
                     addingStandard || addingWindowSetStandard || imageRotated)
            {
                canMull = false;
            }
            else if (GetMullingWorkflow(windowGroup, user, debug) == MullingWorkflows.CustomMulling)
            {
                canMull = true;
            }
            else
            {
                // Example: with NumberHighLimit 3, two windowsets with a stackable last one give
                // true and three give false.
                canMull = windowGroup.WindowSets[windowGroup.WindowSets.Count - 1].Stackable &&
                          (windowGroup.ParadigmPlusAppConfig.NumberHighLimit == 0 || windowGroup.WindowSets.Count < windowGroup.ParadigmPlusAppConfig.NumberHighLimit);
            }
            return canMull;
        }

        /// <summary>
        /// Inside the sun room configurator creation is allowed without looking at the user;
        /// otherwise the CreateCustomMulledUnit security right decides, and with no user the Debug
        /// flag does.
        /// </summary>
        public static bool CanCreateCustomMulledUnit(IAppDataAccess MainDataAccess, clsUser User, bool Debug)
        {
            bool canCreate;
            if (((IDataAccess)MainDataAccess).InSunRoomConfigurator)
            {
                canCreate = true;
            }
            else if (User != null)
            {
                canCreate = User.ValidateSecurity("CreateCustomMulledUnit");
            }
            else
            {
                canCreate = Debug;
            }
            return canCreate;
        }

        /// <summary>
        /// Starts from the group-wide rule in CanAnyWindowsetBeDeleted, then requires a selected
        /// windowset that allows user deletion. In the sub-configurator with mulls selected, every
        /// selected vertical and horizontal mull ID must belong to the selected windowset's own
        /// mulls; the first ID found outside blocks deletion and ends the search. Both ID lists
        /// must be non-null in that case.
        /// </summary>
        public static bool CanWindowsetBeDeleted(AWindowGroup windowGroup, AWindowset SelectedWindowSet, List<Guid> SelectedVerticalMullIDs, List<Guid> SelectedHorizontalMullIDs, bool AnyMullsSelected, bool wasBooked, bool inSubConfigurator)
        {
            bool canDelete = CanAnyWindowsetBeDeleted(windowGroup, wasBooked);
            if (canDelete)
            {
                canDelete = SelectedWindowSet != null && SelectedWindowSet.AllowUserDelete;
            }

            if (canDelete && AnyMullsSelected && inSubConfigurator)
            {
                bool mullOutsideWindowset = false;
                foreach (Guid mullID in SelectedVerticalMullIDs)
                {
                    bool foundInWindowset = false;
                    foreach (Mull mull in SelectedWindowSet.mulls)
                    {
                        if (mull.MullID == mullID)
                        {
                            foundInWindowset = true;
                            break;
                        }
                    }
                    if (!foundInWindowset)
                    {
                        mullOutsideWindowset = true;
                        break;
                    }
                }

                if (!mullOutsideWindowset)
                {
                    foreach (Guid mullID in SelectedHorizontalMullIDs)
                    {
                        bool foundInWindowset = false;
                        foreach (Mull mull in SelectedWindowSet.mulls)
                        {
                            if (mull.MullID == mullID)
                            {
                                foundInWindowset = true;
                                break;
                            }
                        }
                        if (!foundInWindowset)
                        {
                            mullOutsideWindowset = true;
                            break;
                        }
                    }
                }

                if (mullOutsideWindowset)
                {
                    canDelete = false;
                }
            }
            return canDelete;
        }

        /// <summary>
        /// Deleting needs more than one windowset and a workflow other than mulling grid or
        /// standard. It is blocked for booked quotes when changes are disabled, for keep-size
        /// groups that may not grow and in the sun room configurator, and it finally needs at least
        /// one windowset that allows user deletion. Example: two windowsets that both refuse
        /// deletion give false.
        /// </summary>
        public static bool CanAnyWindowsetBeDeleted(AWindowGroup windowGroup, bool wasBooked)
        {
            bool canDelete = windowGroup.WindowSets.Count > 1 &&
                             windowGroup.MullingWorkflow != MullingWorkflows.MullingGrid &&
                             windowGroup.MullingWorkflow != MullingWorkflows.Standard;

            if (canDelete && wasBooked && windowGroup.ParadigmPlusAppConfig.DisableChangeButtonForBookedOrOrderedQuotes)
            {
                canDelete = false;
            }
            if (canDelete && !windowGroup.GrowSize && !windowGroup.ParadigmPlusAppConfig.AllowAddForKeepSizeWG)
            {
                canDelete = false;
            }
            if (canDelete && windowGroup.DataAccess.InSunRoomConfigurator)
            {
                canDelete = false;
            }
            if (canDelete)
            {
                canDelete = false;
                foreach (AWindowset windowset in windowGroup.WindowSets)
                {
                    if (windowset.AllowUserDelete)
                    {
                        canDelete = true;
                        break;
                    }
                }
            }
            return canDelete;
        }

        /// <summary>
        /// A quote counts as booked and ordered only when it was booked and also has a first order
        /// date other than DateTime.MinValue, so a booked quote without an order date still allows
        /// the change. The DisableChangeButton setting is checked first and blocks the change on
        /// its own.
        /// </summary>
        public static bool AllowChangeWorkflow(AWindowGroup windowGroup)
        {
            bool bookedAndOrdered = windowGroup.Quote != null && windowGroup.Quote.WasBooked && windowGroup.Quote.FirstOrderDate != DateTime.MinValue;
            bool allowChange = true;
            if (windowGroup.ParadigmPlusAppConfig.DisableChangeButton)
            {
                allowChange = false;
            }
            else if (windowGroup.ParadigmPlusAppConfig.DisableChangeButtonForBookedOrOrderedQuotes && bookedAndOrdered)
            {
                allowChange = false;
            }
            else if (!windowGroup.GrowSize && !windowGroup.ParadigmPlusAppConfig.AllowAddForKeepSizeWG)
            {
                allowChange = false;
            }
            else if (windowGroup.DataAccess.InSunRoomConfigurator)
            {
                allowChange = false;
            }
            return allowChange;
        }

        /// <summary>
        /// Actions are offered only when the effective workflow from GetMullingWorkflow is in
        /// supportedWorkflows, a null set accepting every workflow; otherwise the list comes back
        /// empty. Add actions need CanMullUnit, a drawable group and, for custom mulling, a short
        /// CanMullThisUnit check; copy actions also need AllowCopyAndMull. RemoveUnit follows
        /// CanAnyWindowsetBeDeleted, and when the workflow may change a mulling-grid group gets
        /// ChangeMullingGrid while other groups with several windowsets get ReplaceUnit.
        /// </summary>
        public static List<MullingActions> DetermineAllowedMullingActions(AWindowGroup windowGroup, bool wasBooked, bool addingStandard, bool addingWindowSetStandard, bool imageRotated, bool longCheck, ICollection<MullingWorkflows> supportedWorkflows, int tokenID)
        {
            List<MullingActions> allowedActions = new List<MullingActions>();
            MullingWorkflows workflow = GetMullingWorkflow(windowGroup, windowGroup.DataAccess.UserObject, windowGroup.DebugMode);

            if (supportedWorkflows == null || supportedWorkflows.Contains(workflow))
            {
                if (CanMullUnit(windowGroup, wasBooked, addingStandard, addingWindowSetStandard, imageRotated, windowGroup.DataAccess.UserObject, windowGroup.DebugMode))
                {
                    bool canAddUnit = true;
                    // An undrawable group gets no add actions but can still get RemoveUnit and the
                    // change actions below.
                    if (windowGroup.UnableToDrawMe())
                    {
                        canAddUnit = false;
                    }
                    else if (workflow == MullingWorkflows.CustomMulling)
                    {
                        // Short check with no copy target, so GetMullingSites supplies the sites
                        // and one mullable site is enough.
                        canAddUnit = CanMullThisUnit(longCheck, false, null, null, null, windowGroup, tokenID);
                    }

                    if (canAddUnit)
                    {
                        allowedActions.Add(MullingActions.AddUnit);
                        if (windowGroup.ParadigmPlusAppConfig.AllowCopyAndMull)
                        {
                            allowedActions.Add(MullingActions.AddCopyOfUnit);
                            // The context must be exactly None or exactly Server combined with
                            // ConfiguratorCP. Server alone, or that pair with further flags, does
                            // not qualify, because this is an equality test on the combined value.
                            if (windowGroup.WebContext == WebConfiguratorContext.None ||
                                windowGroup.WebContext == (WebConfiguratorContext.Server | WebConfiguratorContext.ConfiguratorCP))
                            {
                                if (windowGroup.LibraryObject.EnableCopyAndMullSingleUnit(new EnableCopyAndMullSingleUnitParams(windowGroup)))
                                {
                                    allowedActions.Add(MullingActions.AddCopyOfPartialUnit);
                                }
                            }
                        }
                    }
                }

                // Removal is decided independently of CanMullUnit, so a group that cannot be
                // mulled may still offer RemoveUnit.
                if (CanAnyWindowsetBeDeleted(windowGroup, wasBooked))
                {
                    allowedActions.Add(MullingActions.RemoveUnit);
                }

                if (AllowChangeWorkflow(windowGroup))
                {
                    if (windowGroup.MullingWorkflow == MullingWorkflows.MullingGrid)
                    {
                        if (windowGroup.WebContext == WebConfiguratorContext.None ||
                            windowGroup.WebContext == (WebConfiguratorContext.Server | WebConfiguratorContext.ConfiguratorCP))
                        {
                            allowedActions.Add(MullingActions.ChangeMullingGrid);
                        }
                    }
                    else if (windowGroup.WindowSets.Count > 1)
                    {
                        allowedActions.Add(MullingActions.ReplaceUnit);
                    }
                }
            }
            return allowedActions;
        }

        /// <summary>
        /// A single windowset or a Normal workflow is reported as Stacked, upgraded to
        /// CustomMulling when custom mulled units may be created, the start-Y calculation is past
        /// Version0 and AddSideBySide is on. Any other stored workflow is returned unchanged.
        /// DeleteUnit sets Normal when one windowset remains, which this maps back to Stacked or
        /// CustomMulling.
        /// </summary>
        public static MullingWorkflows GetMullingWorkflow(AWindowGroup windowGroup, clsUser User, bool Debug)
        {
            MullingWorkflows workflow = windowGroup.MullingWorkflow;
            if (windowGroup.WindowSets.Count == 1 || windowGroup.MullingWorkflow == MullingWorkflows.Normal)
            {
                workflow = MullingWorkflows.Stacked;
                if (CanCreateCustomMulledUnit((IAppDataAccess)windowGroup.DataAccess, User, Debug) &&
                    windowGroup.CalculateStartYsVersion != CalculateStartYsVersions.Version0 &&
                    windowGroup.ParadigmPlusAppConfig.AddSideBySide)
                {
                    workflow = MullingWorkflows.CustomMulling;
                }
            }
            return workflow;
        }

        /// <summary>
        /// The three copy parameters are accepted only with mullAndCopy, so selected-sites mode
        /// arises only when copying. With sites from the caller every site must be mullable: the
        /// first failing site returns false and the end returns true, so an empty list gives true.
        /// With sites from GetMullingSites one mullable site is enough: the first success returns
        /// true and the end returns false. A short check on more than MaxWindowsetsForMullCheck
        /// windowsets returns true without building any product tree.
        /// </summary>
        public static bool CanMullThisUnit(bool longCheck, bool mullAndCopy, AWindowset windowSetToCopy, AWindow windowToCopy, MullingSiteList selectedMullingSites, AWindowGroup windowGroup, int tokenID)
        {
            if (!mullAndCopy && windowSetToCopy != null)
            {
                throw new ArgumentException("Cannot use the windowSetToCopy parameter when mullAndCopy is false.");
            }
            if (!mullAndCopy && windowToCopy != null)
            {
                throw new ArgumentException("Cannot use the windowToCopy parameter when mullAndCopy is false.");
            }
            if (!mullAndCopy && selectedMullingSites != null)
            {
                throw new ArgumentException("Cannot use the selectedMullingSites parameter when mullAndCopy is false.");
            }

            if (windowGroup.WindowSets.Count > windowGroup.ParadigmPlusAppConfig.MaxWindowsetsForMullCheck && !longCheck)
            {
                return true;
            }

            // Recorded before selectedMullingSites is filled in below, because filling it makes it
            // non-null.
            bool checkingSelectedSites = selectedMullingSites != null;
            if (selectedMullingSites == null)
            {
                MullingSite defaultMullingSite;
                BusinessLogicStacking.GetMullingSites(windowGroup, out selectedMullingSites, out defaultMullingSite, windowSetToCopy, windowToCopy);
            }

            // Only a long copy check restricts matches by windowset: the copied window's parent
            // windowset, else the copied windowset, else every windowset. Otherwise the list stays
            // null and TraverseTreeNodes accepts any image.
            List<int> windowsetIDs = null;
            if (mullAndCopy && longCheck)
            {
                windowsetIDs = new List<int>(windowGroup.WindowSets.Count);
                if (windowToCopy != null)
                {
                    windowsetIDs.Add(windowToCopy.ParentWindowset.WSID);
                }
                else if (windowSetToCopy != null)
                {
                    windowsetIDs.Add(windowSetToCopy.WSID);
                }
                else
                {
                    foreach (AWindowset windowset in windowGroup.WindowSets)
                    {
                        windowsetIDs.Add(windowset.WSID);
                    }
                }
            }

            // Each site is judged separately with its own inclusion filter.
            foreach (MullingSite mullingSite in selectedMullingSites)
            {
                TreeNodeList productTree = null;
                StackingInclusionFilterList filters = new StackingInclusionFilterList(mullingSite.GetInclusionFilter());
                // A long check asks ItemBusinessLogic for the product tree and then searches it
                // for images; a short check only asks the data access for a tree list and counts a
                // non-empty one as mullable.
                if (longCheck)
                {
                    productTree = ItemBusinessLogic.GetProductTreeFromInclusionFilters(windowGroup.DataAccess, filters, false, tokenID, null);
                }
                else
                {
                    productTree = windowGroup.DataAccess.BuildProductTreeList(true, tokenID, filters, true);
                }

                bool siteCanMull = productTree != null && productTree.Count > 0;
                if (longCheck && siteCanMull)
                {
                    siteCanMull = TraverseTreeNodes(productTree.ToArrayList(), filters, mullingSite, windowsetIDs, windowGroup);
                }

                if (!checkingSelectedSites && siteCanMull)
                {
                    return true;
                }
                if (checkingSelectedSites && !siteCanMull)
                {
                    return false;
                }
            }

            return checkingSelectedSites;
        }

        /// <summary>
        /// Depth-first search that returns true at the first node whose window set images survive
        /// ModifyWindowSetImagesList and, when lWSIDs has entries, include one of those windowset
        /// IDs. A node's own images are checked before its children. Images are fetched with a
        /// fresh inclusion filter built from the mulling site each time, and a null or empty lWSIDs
        /// lets any surviving image count.
        /// </summary>
        public static bool TraverseTreeNodes(ArrayList lTreeNodes, StackingInclusionFilterList lFilters, MullingSite oMullingSite, List<int> lWSIDs, AWindowGroup windowGroup)
        {
            foreach (NormalTreeNode treeNode in lTreeNodes)
            {
                WindowSetImagesList windowSetImages = windowGroup.DataAccess.GetWindowSetImages(((WeltaRia.Data.TreeNode)treeNode).ID, new StackingInclusionFilterList(oMullingSite.GetInclusionFilter()));
                if (windowSetImages.Count > 0)
                {
                    WindowSetImagesList modifiedImages;
                    // Side mulling passes the WSID of the site's windowset; top and bottom sites
                    // pass -1.
                    if (oMullingSite.Side == MullingSides.Left || oMullingSite.Side == MullingSides.Right)
                    {
                        modifiedImages = windowGroup.LibraryObject.ModifyWindowSetImagesList(windowSetImages, oMullingSite.WindowSet.WSID);
                    }
                    else
                    {
                        modifiedImages = windowGroup.LibraryObject.ModifyWindowSetImagesList(windowSetImages, -1);
                    }

                    if (modifiedImages != null && modifiedImages.Count > 0)
                    {
                        if (lWSIDs == null || lWSIDs.Count == 0)
                        {
                            return true;
                        }

                        foreach (WindowSetImages image in modifiedImages)
                        {
                            if (lWSIDs.Contains(image.WindowSetID))
                            {
                                return true;
                            }
                        }
                    }
                }

                if (treeNode.Children != null && treeNode.Children.Count > 0)
                {
                    bool foundInChildren = TraverseTreeNodes(treeNode.Children, lFilters, oMullingSite, lWSIDs, windowGroup);
                    if (foundInChildren)
                    {
                        return foundInChildren;
                    }
                }
            }
            return false;
        }

        /// <summary>
        /// Selecting exactly one window of a multi-window windowset offers that window, provided
        /// the library enables single-unit copy and allows copying this window. Otherwise the
        /// number of selected IDs must equal the windowset's window count to offer the whole
        /// windowset; only the counts are compared. Example: one selected ID in a one-window
        /// windowset offers the windowset, two of three offers nothing. Both outputs stay null when
        /// nothing qualifies.
        /// </summary>
        public static void GetUnitToCopyFromCurrentSelection(AWindowset selectedWindowset, List<Guid> selectedWindowIDs, AWindowGroup windowGroup, out AWindowset windowsetToCopy, out AWindow windowToCopy)
        {
            windowToCopy = null;
            windowsetToCopy = null;

            if (selectedWindowset != null && selectedWindowIDs != null)
            {
                if (selectedWindowIDs.Count == 1 && selectedWindowset.Windows.Count > 1)
                {
                    // The Windows collection is indexed by the window's Guid here; a null result
                    // leaves both outputs null.
                    AWindow selectedWindow = selectedWindowset.Windows[selectedWindowIDs[0]];
                    if (selectedWindow != null)
                    {
                        EnableCopyAndMullSingleUnitParams enableParams = new EnableCopyAndMullSingleUnitParams(windowGroup);
                        if (windowGroup.LibraryObject.EnableCopyAndMullSingleUnit(enableParams))
                        {
                            CanWindowBeCopiedParameters copyParams = new CanWindowBeCopiedParameters(windowGroup, selectedWindow);
                            if (windowGroup.LibraryObject.CanMullAndCopyWindow(copyParams))
                            {
                                windowToCopy = selectedWindow;
                            }
                        }
                    }
                }
                else if (selectedWindowset.Windows.Count == selectedWindowIDs.Count)
                {
                    windowsetToCopy = selectedWindowset;
                }
            }
        }

        /// <summary>
        /// Window IDs come first, in GetWindowIDsForWindowset's order, then each mull ID of the
        /// windowset; mull IDs already in the list are not added again.
        /// </summary>
        public static List<Guid> GetWindowsAndMullIDsForWindowset(AWindowset windowset)
        {
            List<Guid> ids = BusinessLogicQandA.GetWindowIDsForWindowset(windowset);
            foreach (Mull mull in windowset.mulls)
            {
                if (!ids.Contains(mull.MullID))
                {
                    ids.Add(mull.MullID);
                }
            }
            return ids;
        }

        /// <summary>
        /// Outside selected-unit mode, found means the group has any windowset, but a windowset is
        /// chosen only when there is exactly one. In selected-unit mode a windowset is chosen when
        /// any of its window IDs is selected, and selectedWindowIDs must be non-null. The index is
        /// -1 whenever no single windowset is chosen. Example: selections in windowsets 0 and 2
        /// give true, null and -1; an empty selection gives false.
        /// </summary>
        public static bool DetermineSelectedWindowset(AWindowGroup windowGroup, bool inSelectedUnitMode, List<Guid> selectedWindowIDs, out AWindowset selectedWindowset, out int selectedWindowsetIndex)
        {
            selectedWindowset = null;
            selectedWindowsetIndex = -1;
            bool found = false;

            if (!inSelectedUnitMode)
            {
                int windowsetCount = windowGroup.WindowSets.Count;
                found = windowsetCount > 0;
                if (windowsetCount == 1)
                {
                    selectedWindowset = windowGroup.WindowSets[0];
                    selectedWindowsetIndex = 0;
                }
            }
            else if (selectedWindowIDs.Count > 0)
            {
                int windowsetIndex = 0;
                foreach (AWindowset windowset in windowGroup.WindowSets)
                {
                    List<Guid> windowIDs = BusinessLogicQandA.GetWindowIDsForWindowset(windowset);
                    bool isSelected = false;
                    foreach (Guid windowID in windowIDs)
                    {
                        if (selectedWindowIDs.Contains(windowID))
                        {
                            isSelected = true;
                            break;
                        }
                    }

                    if (isSelected)
                    {
                        // A second windowset holding a selected window means the selection spans
                        // windowsets: the loop stops, no windowset is chosen, and found stays
                        // true.
                        if (found)
                        {
                            // More than one windowset is selected
                            selectedWindowset = null;
                            break;
                        }
                        selectedWindowset = windowset;
                        selectedWindowsetIndex = windowsetIndex;
                        found = true;
                    }
                    windowsetIndex++;
                }
            }

            if (selectedWindowset == null)
            {
                selectedWindowsetIndex = -1;
            }
            return found;
        }

        #endregion

        #region Answer Hover

        /// <summary>
        /// Needs the selective hover setting and an answer with hover text or with an info-link URL
        /// that names an image file.
        /// </summary>
        public static bool IsSelectiveAnswerHoverEnabled(ParadigmPlusAppConfig configuratorAppConfig, AnswerTag answerTag)
        {
            if (configuratorAppConfig.EnableSelectiveAnswerImageHover && answerTag != null)
            {
                if (!string.IsNullOrEmpty(answerTag.HoverText) ||
                    (!string.IsNullOrEmpty(answerTag.InfoLinkURLRespectingOverrides) && IsInfoLinkURLImageFile(answerTag.InfoLinkURLRespectingOverrides)))
                {
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// A suffix test that ignores case: photo.PNG and a.jpeg pass, while a.tif and a URL with
        /// anything after the extension do not.
        /// </summary>
        public static bool IsInfoLinkURLImageFile(string infoLinkURL)
        {
            return !string.IsNullOrEmpty(infoLinkURL) &&
                   (infoLinkURL.EndsWith(".jpg", StringComparison.InvariantCultureIgnoreCase) ||
                    infoLinkURL.EndsWith(".jpeg", StringComparison.InvariantCultureIgnoreCase) ||
                    infoLinkURL.EndsWith(".bmp", StringComparison.InvariantCultureIgnoreCase) ||
                    infoLinkURL.EndsWith(".gif", StringComparison.InvariantCultureIgnoreCase) ||
                    infoLinkURL.EndsWith(".png", StringComparison.InvariantCultureIgnoreCase));
        }

        #endregion

        #region Steps

        /// <summary>
        /// With productId the step set comes from that product's touch-quote info; without it the
        /// library picks one, and no ID means the brand default is used. CurrentSteps is handed
        /// back unchanged when it is already the default for the current brand, or already has the
        /// chosen ID for the current brand, so a load happens only on a change. Returns null when
        /// the default is needed but none exists.
        /// </summary>
        public static AvailableStepSetInformation GetStepsForConfiguration(AWindowGroup WindowGroup, AvailableStepSetInformation CurrentSteps, int? productId = null)
        {
            int? stepSetID = null;
            bool useDefaultSteps = false;

            if (productId.HasValue)
            {
                // The product's StepSetID is used as it stands; useDefaultSteps stays false on
                // this path.
                AssessmentTQProduct productInfo = ((IAppDataAccess)WindowGroup.DataAccess).GetTouchQuoteInfo(productId.Value);
                stepSetID = productInfo.StepSetID;
            }
            else
            {
                GetStepsForConfigurationResults results = WindowGroup.LibraryObject.GetStepsForConfiguration(new GetStepsForConfigurationParams(WindowGroup));
                stepSetID = results != null ? results.StepSetID : null;
                useDefaultSteps = !stepSetID.HasValue;
            }

            // Checked before the default ID is fetched, so an unchanged default needs no
            // GetDefaultStepSetID call.
            if (CurrentSteps != null && useDefaultSteps && CurrentSteps.IsDefault && CurrentSteps.BrandID == WindowGroup.DataAccess.CurrentBrandID)
            {
                return CurrentSteps;
            }

            if (useDefaultSteps)
            {
                stepSetID = ((IDataAccess)WindowGroup.DataAccess).GetDefaultStepSetID();
                if (!stepSetID.HasValue)
                {
                    return null;
                }
            }

            if (CurrentSteps != null && stepSetID.HasValue && CurrentSteps.ID == stepSetID.Value && CurrentSteps.BrandID == WindowGroup.DataAccess.CurrentBrandID)
            {
                return CurrentSteps;
            }

            // The loaded information is marked with whether it came from the default, which the
            // reuse check above reads on the next call.
            AvailableStepSetInformation stepSetInformation = ((IDataAccess)WindowGroup.DataAccess).GetStepSetInformation(stepSetID.Value);
            stepSetInformation.IsDefault = useDefaultSteps;
            return stepSetInformation;
        }

        #endregion

        #region Customer Pricing

        /// <summary>
        /// A null user or configuration disables customer pricing; otherwise ShowCustomerPricing
        /// must be on and the user must not hold the right that hides it.
        /// </summary>
        public static bool IsCustomerPricingEnabled(clsUser user, ParadigmPlusAppConfig configuratorAppConfig)
        {
            return user != null && configuratorAppConfig != null &&
                   configuratorAppConfig.ShowCustomerPricing &&
                   !user.ValidateSecurity("HideCustomerPricingInWindowConfigurator");
        }

        /// <summary>
        /// Prices a clone built from the snapshot with the cloned data access, which is why
        /// ThreadedCustomerPricingLogic is told the group is already cloned. The worker quote comes
        /// in by ref and is created only once, empty or as a SmartClone of the session quote, so
        /// later calls reuse it. Any exception is swallowed, and a null output from a failure, a
        /// cancellation or a missing snapshot or data access becomes an output with PricingValid
        /// false.
        /// </summary>
        public static CustomerPricingOutput CalculateCustomerPrice(ConfigurationSessionParameters configInfo, System.ComponentModel.BackgroundWorker worker, ref clsQuotation customerPriceWorkerQuote, IAppDataAccess dataAccessClone, WindowGroupCloneSnapshot currentWindowGroupCloneSnapshot)
        {
            CustomerPricingOutput pricingOutput = null;
            try
            {
                if (currentWindowGroupCloneSnapshot != null && dataAccessClone != null)
                {
                    AWindowGroup windowGroupClone = Convertor.CreateWindowGroupClone(currentWindowGroupCloneSnapshot, dataAccessClone, false);
                    if (customerPriceWorkerQuote == null)
                    {
                        if (configInfo.Quote == null)
                        {
                            customerPriceWorkerQuote = new clsQuotation();
                        }
                        else
                        {
                            customerPriceWorkerQuote = configInfo.Quote.SmartClone(false, false);
                        }
                    }

                    ThreadedCustomerPricingLogic(worker, customerPriceWorkerQuote, windowGroupClone, true, configInfo.NoClientStockUnits,
                        configInfo.CenterpointApplicationObject, configInfo.ProgrammingPoints, true, configInfo.ConfiguratorAppObject, out pricingOutput);
                }
            }
            catch
            {
                // A failed calculation is reported as invalid pricing below
            }

            if (pricingOutput == null)
            {
                pricingOutput = new CustomerPricingOutput() { PricingValid = false };
            }
            return pricingOutput;
        }

        /// <summary>
        /// Returns false with output null at each early stop: cancellation, no window group, no
        /// line item master or no centerpoint application object. Cancellation is polled between
        /// the costly steps of cloning, conversion, quantity application, the price programming
        /// point and output building, and a late cancellation discards an output already built. On
        /// success the output carries the programming point's message, an emptied node list when
        /// pricing is invalid, and the quote's tiered promotions for the current brand.
        /// </summary>
        public static bool ThreadedCustomerPricingLogic(System.ComponentModel.BackgroundWorker worker, clsQuotation quote, AWindowGroup windowGroup, bool alreadyClonedWG, bool noClientStockUnits, clsApplicationObject centerpointAppObject, AProgrammingPoints programmingPoints, bool forUXConfigurator, ConfiguratorAppObject configuratorAppObject, out CustomerPricingOutput output)
        {
            output = null;
            // The quote is emptied first so a worker quote reused across calls holds only the line
            // built now; this happens even before the early returns below.
            quote.LineItemMasters.Clear();

            if (worker != null && worker.CancellationPending)
            {
                return false;
            }
            if (windowGroup == null)
            {
                return false;
            }

            AWindowGroup pricingWindowGroup;
            if (alreadyClonedWG)
            {
                pricingWindowGroup = windowGroup;
            }
            else
            {
                // When the caller did not clone, both the data access and the window group are
                // cloned here, so conversion does not run on the caller's objects.
                IDataAccess dataAccessClone = (IDataAccess)((ICloneable)windowGroup.DataAccess).Clone();
                if (worker != null && worker.CancellationPending)
                {
                    return false;
                }

                pricingWindowGroup = Convertor.CreateWindowGroupClone(windowGroup, dataAccessClone, false, false);
                if (worker != null && worker.CancellationPending)
                {
                    return false;
                }
            }

            Convertor convertor = new Convertor(noClientStockUnits, configuratorAppObject, forUXConfigurator);
            // ConvertWGToLIMForPrice receives the worker and can return null, which ends the run
            // with false.
            clsLineItemMaster lineItemMaster = convertor.ConvertWGToLIMForPrice(pricingWindowGroup, worker);
            if (lineItemMaster == null)
            {
                return false;
            }

            // ApplyQuantity is given the master quantity for each line item;
            // CreatePricingOutputFromLIM later divides line prices by that master quantity.
            foreach (clsLineItem lineItem in lineItemMaster.LineItems)
            {
                Convertor.ApplyQuantity(lineItem, lineItemMaster.Quantity);
            }

            if (worker != null && worker.CancellationPending)
            {
                return false;
            }

            // This line item master is the only one on the quote when the programming point runs,
            // because the quote was emptied at the start.
            quote.AddLineItemMaster(lineItemMaster);

            // Without a centerpoint application object the line is on the quote but no customer
            // price is computed, and the result is false.
            if (centerpointAppObject == null)
            {
                return false;
            }
            if (worker != null && worker.CancellationPending)
            {
                return false;
            }

            // The programming point cache lives on the configurator app object: it is passed in
            // and the possibly updated cache is written back, so the next pricing call in the
            // session starts from it. With no configurator app object no cache is used.
            UpdateCustomerPriceForConfiguratorParameters priceParameters = new UpdateCustomerPriceForConfiguratorParameters(quote, centerpointAppObject);
            if (configuratorAppObject != null)
            {
                priceParameters.CacheForConfiguratorSession = configuratorAppObject.CustomerPricingPPTCache;
            }

            programmingPoints.UpdateCustomerPriceForConfigurator(priceParameters);

            if (configuratorAppObject != null)
            {
                configuratorAppObject.CustomerPricingPPTCache = priceParameters.CacheForConfiguratorSession;
            }

            string pricingMessage = priceParameters.Message;

            if (worker != null && worker.CancellationPending)
            {
                return false;
            }

            // skipTreeNodeGeneration is false here, so the output gets price tree nodes; they are
            // cleared below when pricing is invalid.
            output = CreatePricingOutputFromLIM(quote, lineItemMaster, pricingWindowGroup.ParadigmPlusAppConfig, false);
            if (output == null)
            {
                return false;
            }

            output.ErrorMessage = pricingMessage;
            // Any non-empty message from the programming point marks pricing invalid, even when
            // the total fell inside the configured range.
            if (!string.IsNullOrEmpty(pricingMessage))
            {
                output.PricingValid = false;
            }

            if (worker != null && worker.CancellationPending)
            {
                // A cancellation at this point discards the built output so the caller never
                // receives it.
                output = null;
                return false;
            }

            // Invalid pricing keeps its totals and message but shows no price tree nodes.
            if (!output.PricingValid)
            {
                output.Nodes.Clear();
            }

            foreach (CustomerPriceItem priceItem in quote.CustomerPriceItems)
            {
                // Type is tested as a bit flag, so an item carrying CustomerPromotionTier among
                // other bits still counts; only items of the group's current brand are kept.
                if ((priceItem.Type & CustomerPriceItem.Types.CustomerPromotionTier) == CustomerPriceItem.Types.CustomerPromotionTier &&
                    pricingWindowGroup.DataAccess.CurrentBrandID == priceItem.BrandID)
                {
                    output.TieredPromotions.Add(priceItem);
                }
            }

            return true;
        }

        /// <summary>
        /// Divides each line's prices by a positive master quantity so the totals describe one unit
        /// of the master. With several lines each gets a parent node over its modifier nodes; a
        /// single line puts its modifier nodes at the top level. skipTreeNodeGeneration produces no
        /// nodes and no per-line modifier lists. A master with no line items returns an output with
        /// its totals and PricingValid left at their defaults.
        /// </summary>
        public static CustomerPricingOutput CreatePricingOutputFromLIM(clsQuotation quote, clsLineItemMaster lim, ParadigmPlusAppConfig configuratorConfiguration, bool skipTreeNodeGeneration)
        {
            bool showPromotions = configuratorConfiguration.ShowPromotionalCustomerPricing;
            CustomerPricingOutput pricingOutput = new CustomerPricingOutput() { CustomerPriceModsPerLine = new List<PriceModsPerLine>() };

            if (lim.LineItems.Count > 0)
            {
                if (lim.LineItems.Count > 1)
                {
                    foreach (clsLineItem lineItem in lim.LineItems)
                    {
                        double linePrice = 0;
                        double lineSavings = 0;
                        if (skipTreeNodeGeneration)
                        {
                            PriceModsPerLine unusedPriceMods;
                            GetPricingNodesFromLI(lineItem, out linePrice, out lineSavings, out unusedPriceMods, lim, true, showPromotions);
                        }
                        else
                        {
                            // The parent node text comes from the LineItemNumber format and its
                            // key is L followed by the line number; the line's modifier nodes hang
                            // under it.
                            MainTreeNode lineNode = new MainTreeNode(string.Format(Strings.LineItemNumber, lineItem.Number.ToString()), "L" + lineItem.Number.ToString());
                            PriceModsPerLine linePriceMods;
                            lineNode.Nodes.AddRange(GetPricingNodesFromLI(lineItem, out linePrice, out lineSavings, out linePriceMods, lim, false, showPromotions));
                            pricingOutput.Nodes.Add(lineNode);
                            if (linePriceMods != null)
                            {
                                pricingOutput.CustomerPriceModsPerLine.Add(linePriceMods);
                            }
                        }

                        if (showPromotions)
                        {
                            MergePromotions(pricingOutput, lineItem);
                            // Example: a line with list price 120, customer price 100 and quantity
                            // 4 in a master of quantity 2 adds (120 - 100) × 4 / 2 = 40 to the
                            // savings and 100 × 4 / 2 = 200 to the price. A master quantity of
                            // zero or less adds nothing.
                            if (lim.Quantity > 0)
                            {
                                pricingOutput.TotalSavings += (lineItem.CustomerListPrice - lineItem.CustomerPrice) * lineItem.Quantity / lim.Quantity;
                            }
                        }

                        if (lim.Quantity > 0)
                        {
                            pricingOutput.TotalPrice += lineItem.CustomerPrice * lineItem.Quantity / lim.Quantity;
                        }
                    }
                }
                else
                {
                    double linePrice = 0;
                    double lineSavings = 0;
                    clsLineItem lineItem = (clsLineItem)lim.LineItems[0];
                    if (skipTreeNodeGeneration)
                    {
                        PriceModsPerLine unusedPriceMods;
                        GetPricingNodesFromLI(lineItem, out linePrice, out lineSavings, out unusedPriceMods, lim, true, showPromotions);
                    }
                    else
                    {
                        PriceModsPerLine linePriceMods;
                        pricingOutput.Nodes.AddRange(GetPricingNodesFromLI(lineItem, out linePrice, out lineSavings, out linePriceMods, lim, false, showPromotions));
                        if (linePriceMods != null)
                        {
                            pricingOutput.CustomerPriceModsPerLine.Add(linePriceMods);
                        }
                    }

                    if (showPromotions)
                    {
                        MergePromotions(pricingOutput, lineItem);
                        if (lim.Quantity > 0)
                        {
                            pricingOutput.TotalSavings += (lineItem.CustomerListPrice - lineItem.CustomerPrice) * lineItem.Quantity / lim.Quantity;
                        }
                    }

                    if (lim.Quantity > 0)
                    {
                        pricingOutput.TotalPrice += lineItem.CustomerPrice * lineItem.Quantity / lim.Quantity;
                    }
                }

                // PriceMods pairs customer with base modifiers across all lines;
                // GetPricingModFromLIM stops early when a line has fewer customer than base
                // modifiers.
                pricingOutput.PriceMods = GetPricingModFromLIM(lim);

                // A total below CustomerPricingMinValue or above CustomerPricingMaxValue marks
                // pricing invalid; both limits are inclusive, so a total equal to either one is
                // valid.
                if (pricingOutput.TotalPrice < configuratorConfiguration.CustomerPricingMinValue || pricingOutput.TotalPrice > configuratorConfiguration.CustomerPricingMaxValue)
                {
                    pricingOutput.PricingValid = false;
                }
                else
                {
                    pricingOutput.PricingValid = true;
                }
            }

            return pricingOutput;
        }

        /// <summary>
        /// Promotions with the same default description and end date are combined by summing their
        /// savings; others are added as new copies, so the summing changes only the copies held by
        /// the output, never the line's own promotion objects. PromotionEndDate is lowered to any
        /// earlier end date, and a MinValue end date is skipped. Example: two lines each carrying a
        /// promotion with the same description and end date, saving 10 and 15, give one entry
        /// saving 25.
        /// </summary>
        private static void MergePromotions(CustomerPricingOutput overallPricing, clsLineItem line)
        {
            if (overallPricing.Promotions == null)
            {
                overallPricing.Promotions = new AppliedCustomerPromotionList();
            }

            foreach (AppliedCustomerPromotion promotion in line.AppliedCustomerPromotions)
            {
                if (promotion.EndDate != DateTime.MinValue && promotion.EndDate < overallPricing.PromotionEndDate)
                {
                    overallPricing.PromotionEndDate = promotion.EndDate;
                }

                bool merged = false;
                foreach (AppliedCustomerPromotion existingPromotion in overallPricing.Promotions)
                {
                    if (existingPromotion.DefaultDescription == promotion.DefaultDescription && existingPromotion.EndDate == promotion.EndDate)
                    {
                        merged = true;
                        existingPromotion.Savings += promotion.Savings;
                        break;
                    }
                }

                if (!merged)
                {
                    overallPricing.Promotions.Add(new AppliedCustomerPromotion()
                    {
                        DefaultDescription = promotion.DefaultDescription,
                        EndDate = promotion.EndDate,
                        StartDate = promotion.StartDate,
                        Savings = promotion.Savings,
                        PromotionID = promotion.PromotionID,
                        TranslatedDescriptions = promotion.TranslatedDescriptions
                    });
                }
            }
        }

        /// <summary>
        /// Works from the customer base modifiers: each is scaled by line quantity over master
        /// quantity and rounded to cents away from zero, and totalPrice sums the scaled values. A
        /// zero master quantity prices every modifier at 0. A line with no base modifiers yields a
        /// single not-set-up node unless nodes are skipped. priceModsPerLine is always created and
        /// receives every base modifier, so it is never null on return.
        /// </summary>
        private static List<MainTreeNode> GetPricingNodesFromLI(clsLineItem li, out double totalPrice, out double totalSavings, out PriceModsPerLine priceModsPerLine, clsLineItemMaster LIM, bool skipTreeNodeGeneration, bool ShowPromotionSavings)
        {
            List<MainTreeNode> pricingNodes = new List<MainTreeNode>();
            totalPrice = 0;
            totalSavings = 0;
            priceModsPerLine = new PriceModsPerLine(string.Format(Strings.LineItemNumber, li.Number.ToString()));

            if (li.PricingModifiersCustomerBase != null)
            {
                float lineQuantity = li.Quantity;
                float masterQuantity = LIM.Quantity;
                // The rounded copies only decide whether to snap; quantities that are not near a
                // whole number keep their fractions.
                int roundedLineQuantity = Convert.ToInt32(Math.Round((double)lineQuantity, 0));
                int roundedMasterQuantity = Convert.ToInt32(Math.Round((double)masterQuantity, 0));

                // Snap quantities that are whole numbers within floating point noise
                if (Math.Abs(masterQuantity - roundedMasterQuantity) < 1e-05)
                {
                    // Example: a master quantity of 1.999999 becomes 2, while 1.5 is left as it
                    // is.
                    masterQuantity = roundedMasterQuantity;
                }
                if (Math.Abs(lineQuantity - roundedLineQuantity) < 1e-05)
                {
                    lineQuantity = roundedLineQuantity;
                }

                for (int modIndex = 0; modIndex < li.PricingModifiersCustomerBase.Count; modIndex++)
                {
                    CommonLibrary.NameValue.clsNameValueVisible basePriceMod = li.PricingModifiersCustomerBase[modIndex];
                    priceModsPerLine.CustomerPriceMods.Add(basePriceMod);

                    double modPrice;
                    if (masterQuantity == 0)
                    {
                        modPrice = 0;
                    }
                    else
                    {
                        // Example: a base modifier of 100 on a line of quantity 3 in a master of
                        // quantity 2 prices at 150.00.
                        modPrice = Math.Round(basePriceMod.ValueD * (lineQuantity / masterQuantity), 2, MidpointRounding.AwayFromZero);
                    }

                    if (!skipTreeNodeGeneration)
                    {
                        double modSavings = 0;
                        // Savings are shown only when promotions are displayed, the line has
                        // applied promotions and a customer modifier exists at the same index with
                        // the same name and a different value. The difference is customer minus
                        // base after the same scaling, so a discount shows as a negative amount,
                        // and differences within half a cent are ignored. Example: base 100 and
                        // customer 90 at quantity 1 in 1 give -10.
                        if (ShowPromotionSavings && li.AppliedCustomerPromotions.Count != 0 && modIndex < li.PricingModifiersCustomer.Count)
                        {
                            CommonLibrary.NameValue.clsNameValueVisible customerPriceMod = li.PricingModifiersCustomer[modIndex];
                            if (basePriceMod.Name == customerPriceMod.Name && !customerPriceMod.ValueD.Equals(basePriceMod.ValueD))
                            {
                                double customerModPrice;
                                if (masterQuantity == 0)
                                {
                                    customerModPrice = 0;
                                }
                                else
                                {
                                    customerModPrice = Math.Round(customerPriceMod.ValueD * (lineQuantity / masterQuantity), 2, MidpointRounding.AwayFromZero);
                                }

                                double difference = customerModPrice - modPrice;
                                if (difference > 0.005 || difference < -0.005)
                                {
                                    modSavings = difference;
                                    totalSavings += difference;
                                }
                            }
                        }

                        string nodeText;
                        if (modSavings == 0)
                        {
                            nodeText = string.Format(Strings.PricingTabPriceModDisplay, basePriceMod.DisplayName, modPrice.ToString("c"));
                        }
                        else
                        {
                            nodeText = string.Format(Strings.PricingTabPriceModDisplayWithSavings, basePriceMod.DisplayName, modPrice.ToString("c"), modSavings.ToString("c"));
                        }

                        pricingNodes.Add(new MainTreeNode(nodeText, "L" + li.Number.ToString() + "PM" + basePriceMod.DisplayName));
                    }

                    // The scaled base value, not the customer value, is what adds to totalPrice.
                    totalPrice += modPrice;
                }
            }
            else if (!skipTreeNodeGeneration)
            {
                pricingNodes.Add(new MainTreeNode(Strings.CustomerPricingNotSetup, "NotSetup"));
            }

            return pricingNodes;
        }

        /// <summary>
        /// Pairs each customer modifier with the base modifier at the same index, keyed by the
        /// customer one. A line with more base than customer modifiers ends the scan, returning the
        /// pairs gathered from earlier lines. A key equal to one already added makes Dictionary.Add
        /// throw.
        /// </summary>
        private static Dictionary<CommonLibrary.NameValue.clsNameValueVisible, CommonLibrary.NameValue.clsNameValueVisible> GetPricingModFromLIM(clsLineItemMaster LIM)
        {
            Dictionary<CommonLibrary.NameValue.clsNameValueVisible, CommonLibrary.NameValue.clsNameValueVisible> priceMods = new Dictionary<CommonLibrary.NameValue.clsNameValueVisible, CommonLibrary.NameValue.clsNameValueVisible>();
            foreach (clsLineItem lineItem in LIM.LineItems)
            {
                if (lineItem.PricingModifiersCustomerBase.Count > lineItem.PricingModifiersCustomer.Count)
                {
                    return priceMods;
                }

                for (int modIndex = 0; modIndex < lineItem.PricingModifiersCustomerBase.Count; modIndex++)
                {
                    priceMods.Add(lineItem.PricingModifiersCustomer[modIndex], lineItem.PricingModifiersCustomerBase[modIndex]);
                }
            }
            return priceMods;
        }

        /// <summary>
        /// Flattens the base customer modifiers of each line item into one list, in line order.
        /// </summary>
        private static CommonLibrary.NameValue.clsNameValueVisibleList GetPricingModsForCustomerPriceFromLIM(clsLineItemMaster LIM)
        {
            CommonLibrary.NameValue.clsNameValueVisibleList priceMods = new CommonLibrary.NameValue.clsNameValueVisibleList();
            foreach (clsLineItem lineItem in LIM.LineItems)
            {
                foreach (CommonLibrary.NameValue.clsNameValueVisible priceMod in lineItem.PricingModifiersCustomerBase)
                {
                    priceMods.Add(priceMod);
                }
            }
            return priceMods;
        }

        #endregion
    }
}
