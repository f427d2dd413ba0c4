/*
 * Supports a window-group configurator session by deleting windowsets together with the mulls
 * between them and restacking their vertical positions, replaying the redraw sequence after edits,
 * producing text BOM, description and price reports, finding hard stops and completeness, and
 * tying limitations back to on-screen labels and source questions. The instance methods share two
 * values fixed at construction: the configurator application object and the combined-mode flag,
 * which go into BOM generation and performance records. The static methods take what they need as
 * arguments or from shared static helpers. Most edit handlers follow one order: calculate start Ys
 * unless DrawMe already does, draw, apply grilles and truncations, then refresh the legacy common
 * structures.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing.Printing;
using System.Linq;
using System.Text;
using System.Windows;

using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.PerformanceData;
using ZALDETIA.CommonLibrary.Quotation;
using DorroTo.RenderControl;
using DorroTo.RenderControl.Primes;
using WeltaRia.BusinessLogic.Resources;
using WeltaRia.Data;
using WeltaRia.ProgrammingPoints;
using ZALDETIA.PKError;
using ZALDETIA.User;
using System.Runtime.InteropServices;

namespace WeltaRia.BusinessLogic
{
	public partial class BusinessLogicDEC
	{
        

        /// <summary>
        /// Configurator application object given to BOM generation and checked before any
        /// performance timing is written. It may be null: GetDescription then skips recording,
        /// while GetMultiLevelBOM, GetBOM and GetMultiBOMXML still pass it through to
        /// GenerateBOMXmlMulti.
        /// </summary>
        private ConfiguratorAppObject m_oConfigApp = null;

        /// <summary>
        /// Passed unchanged to GenerateBOMXmlMulti and into the performance record written by
        /// GetDescription. No branch inside this class reads it.
        /// </summary>
        private bool m_bForCombinedProductSelectionAndDEC = false;

        #region Constructors

        /// <summary>
        /// Stores both arguments as given, with no validation, so a null configApp is accepted and
        /// only shows up later when the instance methods use it.
        /// </summary>
        public BusinessLogicDEC(ConfiguratorAppObject configApp, bool forCombinedProductSelectionAndDEC)
        {
            m_oConfigApp = configApp;
            m_bForCombinedProductSelectionAndDEC = forCombinedProductSelectionAndDEC;
        }

        #endregion

        #region Dimension Related Methods

        /// <summary>
        /// Determines whether to show Dimensions
        /// </summary>
        /// <param name="windowGroup"></param>
        /// <param name="currentSetting"></param>
        /// <returns></returns>
        public static bool ShowDimensions(AWindowGroup windowGroup, bool currentSetting)
        {
            // Starts from the caller's setting and can only switch it off, never on, so a false
            // input is returned unchanged without looking at the group.
            bool bShowDimensions = currentSetting;
            if (bShowDimensions)
            {
                // More than one mull window group hides dimensions at once, for example two groups
                // gives false with no custom mulls. The custom-mull scan in the else branch runs
                // only when the group list is null or holds at most one entry.
                if (windowGroup.mullWindowGroups != null && windowGroup.mullWindowGroups.Count > 1)
                {
                    bShowDimensions = false;
                }
                else if (windowGroup.mulls != null)
                {
                    // The first mull of type CustomMull is enough to hide dimensions, so the loop
                    // stops there. Standard mulls leave the setting as it came in.
                    foreach (Mull curr in windowGroup.mulls)
                    {
                        if (curr.MullType == MullTypes.CustomMull)
                        {
                            bShowDimensions = false;
                            break;
                        }
                    }
                }
            }
            return bShowDimensions;
        }

        #endregion

        #region WindowGroup Methods

        /// <summary>
        /// Removes the windowset with the given ID and one neighbouring mull. Mull k sits between
        /// windowset k and windowset k+1, which is the same pairing ReCalculateDrawingStartY uses.
        /// An unknown ID does nothing. Example: three windowsets and two mulls; deleting index 1
        /// removes mulls[0] and leaves mulls[1] between the two windowsets that remain.
        /// </summary>
        public static void DeleteWindowSet(AWindowGroup windowGroup, System.Guid ID)
        {
            // iWSIndex ends as the position of the matching windowset. iMullIndex is only used by
            // the middle-removal branch to walk the remaining windowsets.
            int iWSIndex = 0;
            int iMullIndex = 0;
            bool bFound = false;

            // Linear search by ID. After a match, iWSIndex is that windowset's position. Without a
            // match the index runs to Count, but the bFound guard keeps that value from being
            // used.
            foreach (AWindowset oWS in windowGroup.WindowSets)
            {
                if (oWS.ID == ID)
                {
                    bFound = true;
                    break;
                }
                iWSIndex++;
            }

            if (bFound)
            {
                // Removing the first windowset removes mulls[0]. The windows of the new first
                // windowset then have BottomMull cleared, because that mull no longer exists. This
                // branch needs a mull to remove and at least one windowset left afterwards.
                if (iWSIndex == 0)
                {
                    // Removing first windowset
                    AWindowset oWSDel = (AWindowset)windowGroup.WindowSets[iWSIndex];
                    windowGroup.WindowSets.RemoveAt(iWSIndex);
                    windowGroup.mulls.RemoveAt(0);

                    foreach (AWindow oWin in windowGroup.WindowSets[0].Windows)
                    {
                        oWin.BottomMull = null;
                    }
                }
                else if (iWSIndex == windowGroup.WindowSets.Count - 1)
                {
                    // Removing last windowset
                    AWindowset oWSDel = (AWindowset)windowGroup.WindowSets[iWSIndex];
                    windowGroup.WindowSets.RemoveAt(iWSIndex);
                    windowGroup.mulls.RemoveAt(windowGroup.mulls.Count - 1);

                    foreach (AWindow oWin in windowGroup.WindowSets[windowGroup.WindowSets.Count - 1].Windows)
                    {
                        oWin.TopMull = null;
                    }
                }
                else
                {
                    //Removing windowset in the middle
                    AWindowset oWSDel = (AWindowset)windowGroup.WindowSets[iWSIndex];
                    windowGroup.WindowSets.RemoveAt(iWSIndex);
                    windowGroup.mulls.RemoveAt(iWSIndex - 1);

                    // Each window is reassigned from its windowset's position p. The first gets
                    // TopMull = mulls[0], the last gets BottomMull = the last mull, and the rest
                    // get TopMull = mulls[p] and BottomMull = mulls[p-1]. Example with three
                    // windowsets left: ws0 top mulls[0]; ws1 top mulls[1], bottom mulls[0]; ws2
                    // bottom mulls[1].
                    foreach (AWindowset oWS in windowGroup.WindowSets)
                    {
                        foreach (AWindow oWin in oWS.Windows)
                        {
                            // Both references are cleared first, so a stale link from before the
                            // removal cannot survive on an end windowset that gets only one of
                            // them set.
                            oWin.TopMull = null;
                            oWin.BottomMull = null;

                            if (iMullIndex == 0)
                            {
                                oWin.TopMull = (Mull)windowGroup.mulls[iMullIndex];
                            }
                            else if (iMullIndex == windowGroup.WindowSets.Count - 1)
                            {
                                oWin.BottomMull = (Mull)windowGroup.mulls[windowGroup.mulls.Count - 1];
                            }
                            else
                            {
                                oWin.TopMull = (Mull)windowGroup.mulls[iMullIndex];
                                oWin.BottomMull = (Mull)windowGroup.mulls[iMullIndex - 1];
                            }
                        }

                        // Advances once per windowset, not once per window, so all windows in one
                        // windowset share the same mull position.
                        iMullIndex++;
                    }
                }

                // Remove any mulls not referenced by windows
                ArrayList alMullsRem = new ArrayList();
                // Looks at every mull in the group and checks whether any window still points to
                // it as TopMull or BottomMull. Unreferenced mulls are gathered in a separate list
                // and removed after the scan, so the list being enumerated is not changed
                // mid-loop.
                foreach (Mull oMull in windowGroup.mulls)
                {
                    bool bInUse = false;
                    foreach (AWindowset oWS in windowGroup.WindowSets)
                    {
                        foreach (AWindow oWin in oWS.Windows)
                        {
                            // Check bottom windows
                            if (oWin.BottomMull != null && oMull == oWin.BottomMull)
                            {
                                bInUse = true;
                                break;
                            }

                            // Check top windows
                            if (oWin.TopMull != null && oMull == oWin.TopMull)
                            {
                                bInUse = true;
                                break;
                            }
                        }

                        // No need to continue on if we have found a windowset reference
                        if (bInUse)
                        {
                            break;
                        }
                    }
                    //PaperCut - duplicate mulls arey left after removing all windows.
                    //Windows will never reference them. 
                    if (!bInUse && !alMullsRem.Contains(oMull))
                    {
                        // The Contains check keeps the same mull object from being queued twice
                        // when it appears more than once in the group's mull list.
                        alMullsRem.Add(oMull);
                    }
                }

                foreach (Mull oMull in alMullsRem)
                {
                    windowGroup.mulls.Remove(oMull);
                }

                // Once the mull list is final, the group rebuilds its own mull-to-window links,
                // and the vertical positions are restacked from the remaining heights.
                windowGroup.ResetMullToWindowReferences();

                // Recalculate drawing StartYs (as the new moullings can't be handled)
                BusinessLogicDEC.ReCalculateDrawingStartY(windowGroup);
            }
        }

        /// <summary>
        /// Deletes a unit from the unit/mull grid
        /// </summary>
        /// <param name="windowGroup">WindowGroup</param>
        /// <param name="windowsetToDelete">Unit to Delete</param>
        public static void DeleteUnit(AWindowGroup windowGroup, AWindowset windowsetToDelete)
        {
            // DeletingUnit stays true for the whole removal. If a step throws, it is not reset
            // here; ChangeUnit and ProcessWindowsetRequestRemoval clear it in their finally
            // blocks.
            windowGroup.DeletingUnit = true;
            // Version1 groups remove the windowset directly and let the group recompute start Ys
            // itself. Other versions go through DeleteWindowSet, which also removes the adjoining
            // mull and restacks the positions.
            if (windowGroup.CalculateStartYsVersion == CalculateStartYsVersions.Version1)
            {
                windowGroup.WindowSets.Remove(windowsetToDelete);
                windowGroup.ResetMullToWindowReferences();
                windowGroup.CalculateStartYs();
            }
            else
            {
                BusinessLogicDEC.DeleteWindowSet(windowGroup, windowsetToDelete.ID);
            }
            // With a single windowset left, custom mulling is switched off and the workflow
            // returns to Normal. An empty group skips this reset.
            if (windowGroup.WindowSets.Count == 1)
            {
                windowGroup.WindowSets[0].CustomMulling = false;
                windowGroup.MullingWorkflow = MullingWorkflows.Normal;
            }
            windowGroup.DeletingUnit = false;
            // Grilles and truncations are reapplied only after DeletingUnit is cleared, and the
            // legacy structures are refreshed last so they reflect the final grille state.
            windowGroup.GrilleEngine.ApplyGrilles();
            windowGroup.LoadGrillesTruncations(true);
            CommonQAManagement.Interrogator2Q.UpdateLegacyCommonStructures(windowGroup);
        }

        #endregion

        #region Bom displays

        /// <summary>
        /// Builds a readable multi-level BOM. Generation runs on a clone made by
        /// Convertor.CreateWindowGroupClone. The XML returned by GenerateBOMXmlMulti is not used
        /// here; the text is read from the MultiLevelBOM collections on the clone afterwards.
        /// </summary>
        public string GetMultiLevelBOM(AWindowGroup windowGroup)
        {
            AWindowGroup wgClone = Convertor.CreateWindowGroupClone(windowGroup, windowGroup.DataAccess);
            WindowGroup.GenerateBOMXmlMulti(wgClone.ParadigmPlusAppConfig, m_oConfigApp, wgClone, m_bForCombinedProductSelectionAndDEC);

            StringBuilder allBOM = new StringBuilder();
            // For each common, in EnumerateCommonsForBom order, the common's own BOMs are written
            // first and then those of each of its windows, all starting at zero indent.
            foreach (MIREVELCommon common in EnumerateCommonsForBom(wgClone))
            {
                foreach (MultilevelBom childBom in common.MultiLevelBOM)
                {
                    AddMultiLevelData(childBom, allBOM, string.Empty);
                }

                foreach (AWindow window in common.Windows)
                {
                    foreach (MultilevelBom childBom in window.MultiLevelBOM)
                    {
                        AddMultiLevelData(childBom, allBOM, string.Empty);
                    }
                }
            }
            return allBOM.ToString();
        }

        /// <summary>
        /// Writes one BOM node and then its children, depth first. A parent's parts and
        /// instructions are printed in full before any child, and each level adds five spaces of
        /// indent, so a grandchild starts at ten spaces.
        /// </summary>
        private void AddMultiLevelData(MultilevelBom multiLevelBOM, StringBuilder allBOM, string indent)
        {
            // The leading newline, after the previous block's trailing newline, leaves a blank
            // line before each BOM header. An example header reads "Frame - 1 - Assembly Type : T
            // - Part Number: P".
            allBOM.Append("\n" + indent + multiLevelBOM.Name + " - " + multiLevelBOM.Value + " - Assembly Type : " + multiLevelBOM.BomAssemblyType + " - Part Number: " + multiLevelBOM.PartNumber + "\n");

            allBOM.Append(indent + "*Begin Parts*\n");
            foreach (MultilevelBomPart bomPart in multiLevelBOM.Parts)
            {
                allBOM.Append(indent + bomPart.ID + " - " + bomPart.Value + "\n");

                // A part's own instruction block, indented two extra spaces, is written only when
                // that part has instructions. The BOM-level instruction markers below are written
                // even when the list is empty.
                if (bomPart.Instructions.Count > 0)
                {
                    allBOM.Append(indent + "  *Begin Instructions*\n");
                    foreach (MultilevelBomInstruction bomPartInstruction in bomPart.Instructions)
                    {
                        allBOM.Append(indent + "  " + bomPartInstruction.Name + " (" + bomPartInstruction.InstructionType + ") - " + bomPartInstruction.Value + "\n");
                    }
                    allBOM.Append(indent + "  *End Instructions*\n");
                }
            }
            allBOM.Append(indent + "*End Parts*\n");

            allBOM.Append(indent + "*Begin Instructions*\n");
            foreach (MultilevelBomInstruction bomInstruction in multiLevelBOM.Instructions)
            {
                allBOM.Append(indent + bomInstruction.Name + " (" + bomInstruction.InstructionType + ") - " + bomInstruction.Value + "\n");
            }
            allBOM.Append(indent + "*End Instructions*\n");

            // MultilevelBom enumerates its child BOMs directly, and each one recurses with a
            // deeper indent.
            foreach (MultilevelBom childBom in multiLevelBOM)
            {
                // Each child is indented 5 more spaces than its parent, so siblings line up.
                AddMultiLevelData(childBom, allBOM, indent + new string(Convert.ToChar(" "), 5));
            }
        }

        /// <summary>
        /// Yields commons lazily in three passes: every mull window group's common in pre-order,
        /// then the group's own additional lines, then each mull window group's additional lines in
        /// the same pre-order. Both BOM reports follow this order.
        /// </summary>
        private static IEnumerable<MIREVELCommon> EnumerateCommonsForBom(AWindowGroup windowGroup)
        {
            foreach (AMullWindowGroup mwg in EnumerateMullWindowGroups(windowGroup.aMullWindowGroups))
            {
                yield return mwg.CommonDLL;
            }

            foreach (MIREVELCommon additionalLine in windowGroup.AdditionalLines)
            {
                yield return additionalLine;
            }

            foreach (AMullWindowGroup mwg in EnumerateMullWindowGroups(windowGroup.aMullWindowGroups))
            {
                foreach (MIREVELCommon additionalLine in mwg.CommonDLL.AdditionalLines)
                {
                    yield return additionalLine;
                }
            }
        }

        /// <summary>
        /// Pre-order walk: each group is yielded before its children. A null list at any level
        /// yields nothing, which also ends recursion at groups with null Children.
        /// </summary>
        private static IEnumerable<AMullWindowGroup> EnumerateMullWindowGroups(MullWindowGroupList groups)
        {
            if (groups != null)
            {
                foreach (AMullWindowGroup mwg in groups)
                {
                    yield return mwg;
                    foreach (AMullWindowGroup explored in EnumerateMullWindowGroups(mwg.Children))
                    {
                        yield return explored;
                    }
                }
            }
        }

        /// <summary>
        /// Builds a numbered plain-text description. The mull window groups are calculated and the
        /// group is drawn before the list is read and descriptions are generated. Only the groups
        /// in the returned list are numbered; their children are not walked here, unlike the BOM
        /// enumeration.
        /// </summary>
        public string GetDescription(AWindowGroup windowGroup)
        {
            StringBuilder sb = new StringBuilder();
            windowGroup.CalcMullWindowGroups();
            windowGroup.DrawMe();
            MullWindowGroupList mwgL = windowGroup.GetMullWindowGroups();
            windowGroup.GenerateDescription();
            int lineNumber = 1;
            foreach (AMullWindowGroup mwg in mwgL)
            {
                // The start time is taken just before GenerateDescriptions, so the recorded
                // interval covers only that call. A record is written only when the config object
                // exists, asks for performance data and the static recorder is set.
                DateTime dt = DateTime.Now;
                mwg.CommonDLL.GenerateDescriptions();
                if (m_oConfigApp != null && m_oConfigApp.RecordPerformanceData && AddPerformanceDataStatic.AddPerformanceDataObject != null)
                {
                    AddPerformanceDataStatic.AddPerformanceDataObject.InsertConfiguratorPerformanceRecordTimed(dt, DateTime.Now,
                            TimedInfoOperation.AssessmentTiming_GenerateDescription,
                            true, ConfiguratorTypes.TK ,
                            string.Empty, m_oConfigApp.ConfiguratorSessionID, m_bForCombinedProductSelectionAndDEC,
                            mwg.DataAccess.CurrentBrandID);
                }
                // Each line block reads "Line Number n", a blank line, the short description and
                // two blank lines. Numbering starts at 1.
                sb.AppendLine("Line Number " + lineNumber.ToString());
                sb.AppendLine("");
                sb.AppendLine(mwg.CommonDLL.ShortDescription);
                sb.AppendLine("");
                sb.AppendLine("");
                lineNumber++;
            }
            return sb.ToString();
        }

        /// <summary>
        /// Uses the same clone-and-generate step as GetMultiLevelBOM, but renders the flat
        /// BOMGroupList of each common and of each of its windows with AppendBOMGroupList.
        /// </summary>
        public string GetBOM(AWindowGroup windowGroup)
        {
            AWindowGroup wgClone = Convertor.CreateWindowGroupClone(windowGroup, windowGroup.DataAccess);
            WindowGroup.GenerateBOMXmlMulti(wgClone.ParadigmPlusAppConfig, m_oConfigApp, wgClone, m_bForCombinedProductSelectionAndDEC);

            StringBuilder sb = new StringBuilder();
            foreach (MIREVELCommon common in EnumerateCommonsForBom(wgClone))
            {
                AppendBOMGroupList(sb, common.BOM);
                foreach (AWindow window in common.Windows)
                {
                    AppendBOMGroupList(sb, window.BOM);
                }
            }
            return sb.ToString();
        }

        /// <summary>
        /// Returns the multi-level BOM XML generated on a clone. It shares the clone step with the
        /// two text reports but does no formatting.
        /// </summary>
        public string GetMultiBOMXML(AWindowGroup windowGroup)
        {
            AWindowGroup wgClone = Convertor.CreateWindowGroupClone(windowGroup, windowGroup.DataAccess);
            return WindowGroup.GenerateBOMXmlMulti(wgClone.ParadigmPlusAppConfig, m_oConfigApp, wgClone, m_bForCombinedProductSelectionAndDEC);
        }

        #endregion

        #region Post-Dimensional/Question/Grille Actions

        /// <summary>
        /// Refresh after an import. Start Ys are calculated only when DrawMe does not update them
        /// itself, then mull window groups, drawing and legacy structures run. Grilles and
        /// truncations come last, with truncations reset.
        /// </summary>
        public void ResetForImport(AWindowGroup windowGroup)
        {
            if (!windowGroup.DrawMeUpdatesStartYs)
            {
                windowGroup.CalculateStartYs();
            }

            windowGroup.CalcMullWindowGroups();
            windowGroup.DrawMe();

            //PB-34312
            CommonQAManagement.Interrogator2Q.UpdateLegacyCommonStructures(windowGroup);

            windowGroup.GrilleEngine.ApplyGrilles();
            windowGroup.LoadGrillesTruncations(true);
        }

        /// <summary>
        /// Reads the design pressure ratings of the first mull window group only, so at least one
        /// group must exist after CalcMullWindowGroups. CalculateDPRatings takes the negative
        /// rating first, which is why the two refs are passed in reversed order.
        /// </summary>
        public void GetDPValues(AWindowGroup windowGroup, ref float designPressurePos, ref float designPressureNeg)
        {
            windowGroup.CalcMullWindowGroups();
            windowGroup.mullWindowGroups[0].CommonDLL.CalculateDPRatings(ref designPressureNeg, ref designPressurePos);
        }

        /// <summary>
        /// Takes care of calling methods after a Window has been changed
        /// </summary>
        /// <param name="windowGroup">WindowGroup</param>
        public void WindowPropertyChanged(AWindowGroup windowGroup, bool resetGrilleTruncation)
        {
            if (!windowGroup.DrawMeUpdatesStartYs)
            {
                windowGroup.CalculateStartYs();
            }
            windowGroup.DrawMe();
            windowGroup.GrilleEngine.ApplyGrilles();
            windowGroup.LoadGrillesTruncations(resetGrilleTruncation);
            CommonQAManagement.Interrogator2Q.UpdateLegacyCommonStructures(windowGroup);
        }

        /// <summary>
        /// Takes care of calling methods after a Widnowset has been changed
        /// </summary>
        /// <param name="windowGroup">WindowGroup</param>
        public void WindowSetPropertyChanged(AWindowGroup windowGroup)
        {
            if (!windowGroup.DrawMeUpdatesStartYs)
            {
                windowGroup.CalculateStartYs();
            }
            windowGroup.DrawMe();
            windowGroup.GrilleEngine.ApplyGrilles();
            windowGroup.LoadGrillesTruncations(true);
        }

        /// <summary>
        /// Draws before recalculating the mull window groups, the reverse of ResetForImport, and
        /// applies no grilles before the legacy refresh.
        /// </summary>
        public void UnitChosenSideBySide(AWindowGroup windowGroup)
        {
            if (!windowGroup.DrawMeUpdatesStartYs)
            {
                windowGroup.CalculateStartYs();
            }
            windowGroup.DrawMe();
            windowGroup.CalcMullWindowGroups();
            CommonQAManagement.Interrogator2Q.UpdateLegacyCommonStructures(windowGroup);
        }

        #endregion

        #region Unit Methods
        /// <summary>
        /// This method takes care of calling the proper methods after a Unit in the UnitMullDisplay 
        /// control has been selected. This method takes care of recalculating drawing StartYs if 
        /// needed, and then updating error/warning information.
        /// </summary>
        /// <param name="windowGroup">WindowGroup</param>
        public void UnitChosen(AWindowGroup windowGroup, AWindowset currentWindowset, ref AWindowset newWindowset)
        {
            ///////////////////////////////
            // Application Logic Section //
            ///////////////////////////////

            // Calculate right ydrawing StartYs if needed
            {
                // PB-34285
                // - cannot process up/down sync here because the method asking for windowSetUnitChosen is both a locked and unlocked method in different applications
                // - unlocked being a menu item in UX 
                bool allowSyncingHorizontalAndVertical = windowGroup.ParadigmPlusAppConfig.AllowSyncingByCallSize &&
                                                         SyncWindowSetObjects.CanSyncByCallWidth(windowGroup,
                                                            windowGroup.ParadigmPlusAppConfig.CustomDimensionNameWidth, false);

                // Both sync options need AllowSyncingByCallSize. The height check looks only at
                // the current windowset, while the horizontal/vertical check asks about call width
                // across the whole group.
                bool allowSwapHeightWidth = windowGroup.ParadigmPlusAppConfig.AllowSyncingByCallSize &&
                            SyncWindowSetObjects.CanSyncByCallHeight(currentWindowset,
                                windowGroup.ParadigmPlusAppConfig.CustomDimensionNameHeight);

                // newWindowset is passed by ref, so the sync can replace the caller's windowset
                // reference before the recalculations below run.
                SyncWindowSetObjects.SyncWindowSetData(windowGroup, currentWindowset, ref newWindowset, false, windowGroup.ParadigmPlusAppConfig.CustomDimensionNameWidth,
                        windowGroup.ParadigmPlusAppConfig.CustomDimensionNameHeight, allowSyncingHorizontalAndVertical, allowSwapHeightWidth, SynchronizationContext.ChangeWindowset);

            }

            // ChangingUnit is cleared after syncing and before start Ys, mull window groups and
            // drawing are recalculated.
            windowGroup.ChangingUnit = false;

            // PB-17952
            windowGroup.CalculateStartYs();

            // Locked - # 19
            windowGroup.CalcMullWindowGroups();

            // Locked - # 19
            windowGroup.DrawMe();

            // Grille steps are set up before grilles are applied. This handler does not reload
            // grille truncations.
            windowGroup.GrilleEngine.SetupSteps();
            windowGroup.GrilleEngine.ApplyGrilles();

            CommonQAManagement.Interrogator2Q.UpdateLegacyCommonStructures(windowGroup);
        }

        /// <summary>
        /// This method takes care of calling the proper methods after a Unit in the UnitMullDisplay 
        /// control is added. This method takes care of invoking Draw on the UnitMullDisplay to get 
        /// new elevation drawings and then updates error/warning information.
        /// </summary>
        /// <param name="dataAccess">DataAccess Object</param>
        /// <param name="windowGroup">WindowGroup Object</param>
        /// <param name="windowset"></param>
        /// <param name="windowPrefsUsed"></param>
        /// <param name="grillePrefsUsed"></param>
        public void UnitAdded(IDataAccess dataAccess, AWindowGroup windowGroup, AWindowset windowset, ref int windowPrefsUsed, ref int grillePrefsUsed)
        {
            ///////////////////////////////
            // Application Logic Section //
            ///////////////////////////////

            // Update drawings
            foreach (AWindow window in windowset.Windows)
            {
                // Each window of the added windowset is drawn before its preferences are applied.
                // The same ref counters go to every call, so whatever each call does to them
                // carries over to the next window and back to the caller.
                window.DrawMe();

                //PB-6232
                dataAccess.ApplyWindowAndGrillePreference(window, ref windowPrefsUsed, ref grillePrefsUsed);
            }

            //PB-34312
            CommonQAManagement.Interrogator2Q.UpdateLegacyCommonStructures(windowGroup);
        }

        /// <summary>
        /// This method takes care of calling the proper methods after a custom grille bar editor has been accepted. 
        /// This method takes care of invoking Draw on the UnitMullDisplay to get new elevation drawings and then 
        /// updates error/warning information.
        /// </summary>
        /// <param name="windowGroup">WindowGroup</param>
        public void CustomGrilleBarsAccepted(AWindowGroup windowGroup)
        {
            ///////////////////////////////
            // Application Logic Section //
            ///////////////////////////////

            // Update drawings
            windowGroup.DrawMe();
            // Redraws and recalculates mull window groups without touching start Ys or reapplying
            // grilles, then refreshes the legacy structures.
            windowGroup.CalcMullWindowGroups();

            //PB-34312
            CommonQAManagement.Interrogator2Q.UpdateLegacyCommonStructures(windowGroup);
        }


        /// <summary>
        /// Draws each window of the windowset and applies the window and grille preferences to it.
        /// </summary>
        /// <param name="windowset">WindowSet to apply the preferences to</param>
        /// <param name="windowPrefsUsed"></param>
        /// <param name="grillePrefsUsed"></param>
        /// <param name="setPreferenceForStacking"></param>
        public void ApplyWindowAndGrillePreferencesToWindowset(AWindowset windowset, ref int windowPrefsUsed, ref int grillePrefsUsed, bool setPreferenceForStacking)
        {
            // Unlike UnitAdded, which takes one data access object, each window uses its own
            // DataAccess, and the stacking flag is passed through to the preference call.
            foreach (AWindow window in windowset.Windows)
            {
                window.DrawMe();
                //PB-89474
                window.DataAccess.ApplyWindowAndGrillePreference(window, ref windowPrefsUsed, ref grillePrefsUsed, setPreferenceForStacking);
            }
        }

        #endregion

        #region Custom Line Methods

        /// <summary>
        /// True at the first top-level mull window group whose common is marked CustomProcess. An
        /// empty list gives false, and children are not examined.
        /// </summary>
        public bool HaveCustomLine(AWindowGroup windowGroup)
        {
            bool custom = false;
            foreach (AMullWindowGroup mullWindowGroup in windowGroup.mullWindowGroups)
            {
                if (mullWindowGroup.CommonDLL.CustomProcess)
                {
                    custom = true;
                    break;
                }
            }
            return custom;
        }

        /// <summary>
        /// Checks whether every window of the first windowset uses a standard group with the same
        /// wrap questions as the first window. Only the first windowset is examined, and at least
        /// one window must exist in it.
        /// </summary>
        public bool AllStandardsHaveSameWrapping(IDataAccess dataAccess, AWindowGroup windowGroup)
        {
            bool sameWrapping = true;
            Guid StandardWrap = Guid.Empty;
            // The reference window is the first window. Its standard is the entry whose HashCode
            // equals the window's computed standard hash code, and that entry's GroupID names the
            // standard group.
            AWindow oWindow1 = windowGroup.WindowSets[0].Windows[0];
            int windowHashCode = oWindow1.CalculateWindowStandardHashCode();
            if (oWindow1.StandardsCouldBeNull != null)
            {
                foreach (Standard eachStandard in oWindow1.Standards)
                {
                    if (eachStandard.HashCode == windowHashCode)
                    {
                        StandardWrap = eachStandard.GroupID;
                        break;
                    }
                }
            }
            // Guid.Empty means no standard matched the reference window. The method then returns
            // true without comparing anything.
            if (StandardWrap != System.Guid.Empty) // PB-107317
            {
                StandardGroupQuestions SGQ1 = (StandardGroupQuestions)dataAccess.GetStandardGroup(StandardWrap);

                // The reference window is compared with itself too. A window with no matching
                // standard is passed over and leaves the result unchanged.
                foreach (AWindow oWin in windowGroup.WindowSets[0].Windows)
				{
                    Guid StandardWrap2;
                    int windowHash2 = oWin.CalculateWindowStandardHashCode();
                    if (oWin.StandardsCouldBeNull != null)
                    {
                        foreach (Standard eachStandard in oWin.Standards)
                        {
                            if (eachStandard.HashCode == windowHash2)
                            {
                                StandardWrap2 = eachStandard.GroupID;

                                StandardGroupQuestions SGQ2 = (StandardGroupQuestions)dataAccess.GetStandardGroup(StandardWrap2);

                                // Lists of different lengths fail straight away. With equal
                                // lengths, every ID in this window's list must appear in the
                                // reference list. Example: reference {A,B} against {B,A} passes,
                                // {A,C} fails, and {A} fails on count.
                                if (SGQ2.WrapQuestions.Count == SGQ1.WrapQuestions.Count)
                                {
                                    foreach (Guid GuiID1 in SGQ2.WrapQuestions)
                                    {
                                        bool found = false;
                                        foreach (Guid GuiID2 in SGQ1.WrapQuestions)
                                        {
                                            if (GuiID1 == GuiID2)
                                            {
                                                found = true;
                                                break;
                                            }
                                        }
                                        if (!found)
                                        {
                                            sameWrapping = false;
                                            break;
                                        }
                                    }
                                }
                                else
                                {
                                    sameWrapping = false;
                                }
                                // Only the first standard whose hash matches is compared for each
                                // window.
                                break;
                            }
                        }
                    }

                    //PB-107317
                    //New Standard ID is not same as old - lines below breaks the loop
                    if (sameWrapping == false)
                        break;
                }
            }
            
            return sameWrapping;
        }

        #endregion

        #region Changing/Multiplying BusinessLogicDEC

        /// <summary>
        /// Replaces the group's contents with a new custom unit. Every windowset except the first
        /// is deleted, then the first is removed, so the add runs on an empty group. Afterwards the
        /// workflow delegate may swap newWindowset, and mull validation runs on the result.
        /// </summary>
        public static void ChangeUnit(AWindowGroup windowGroup, ref AWindowset newWindowset, AddFormBusinessLogic addFormBusinessLogic, BusinessLogicDEC.ChangeWorkflowDelegate changeWorkFlow)
        {
            // Iterates over a copied list, because DeleteUnit removes entries from
            // windowGroup.WindowSets during the loop.
            WindowSetList originalWindowsets = new WindowSetList(windowGroup.WindowSets);
            AWindowset originalWindowset = windowGroup.WindowSets[0];
            try
            {
                foreach (AWindowset windowset in originalWindowsets)
                {
                    if (!windowset.Equals(originalWindowset))
                    {
                        DeleteUnit(windowGroup, windowset);
                    }
                }
            }
            finally
            {
                // Clears DeletingUnit even when a deletion throws part way, since DeleteUnit only
                // clears it on normal completion.
                windowGroup.DeletingUnit = false;
            }

            windowGroup.WindowSets.Remove(originalWindowset);

            bool unitAddSuccess = false;
            AWindowGroup nominalWG = windowGroup;
            addFormBusinessLogic.RunLogicForWindowSetAdd(out unitAddSuccess, ref nominalWG, newWindowset, EUnitType.Custom, null);
            changeWorkFlow(ref newWindowset, originalWindowset);
            addFormBusinessLogic.PerformMullValidation(windowGroup, newWindowset);
        }

        #endregion

        #region Sync Methods
        /// <summary>
        /// Stacks windowsets top to bottom. The first starts at 0, and each later one starts at the
        /// previous StartY plus its Height plus the height of the mull between them. Example:
        /// heights 30 and 40 with a mull of 2 put the second windowset at 32. The mull list must
        /// hold at least one fewer entry than the windowsets.
        /// </summary>
        private static void ReCalculateDrawingStartY(AWindowGroup windowGroup)
        {
            bool bFirst = true;
            AWindowset oWSPrev = null;
            AWindowset oWSCurr = null;

            int iIndex = 0;
            foreach (AWindowset oWS in windowGroup.WindowSets)
            {
                if (bFirst)
                {
                    oWS.StartY = 0;
                    foreach (AWindow oWin in oWS.Windows)
                    {
                        // Every window takes its windowset's StartY, and FillWindowsWrap then runs
                        // on the windowset with the new position in place.
                        oWin.StartY = oWS.StartY;
                    }
                    oWS.FillWindowsWrap();
                    bFirst = false;
                }
                else
                {
                    oWSPrev = (AWindowset)windowGroup.WindowSets[iIndex - 1];
                    oWSCurr = (AWindowset)oWS;

                    oWSCurr.StartY = oWSPrev.StartY + oWSPrev.Height + windowGroup.mulls[iIndex - 1].Height;
                    foreach (AWindow oWin in oWSCurr.Windows)
                    {
                        oWin.StartY = oWS.StartY;
                    }
                    oWSCurr.FillWindowsWrap();
                }

                iIndex++;
            }
        }

        #endregion

        #region Utility Methods

        /// <summary>
        /// Returns a string representation of a BOM item and its children
        /// </summary>
        /// <returns></returns>
        private void AppendBOMGroupList(StringBuilder appendStringBuilder, BOMGroupList groupList)
        {

            foreach (BOMGroup group in groupList)
            {
                appendStringBuilder.Append("\n" + group.Name + "\n");
                foreach (BOMItem bomItems in group)
                {
                    appendStringBuilder.Append(bomItems.Name + "     " + bomItems.Value + "\n");

                    foreach (NameValue nameValue in bomItems)
                    {
                        appendStringBuilder.Append(nameValue.Name + "     " + nameValue.Value + "\n");
                    }

                    foreach (MBOMItem multiValueBOMItem in bomItems.MBOMItems)
                    {
                        appendStringBuilder.Append(multiValueBOMItem.ID + "     " + multiValueBOMItem.Value.ToString() + "\n");
                    }
                }
            }
        }

        /// <summary>
        /// Removes all pricing logic
        /// </summary>
        /// <param name="mullWindowGroup"></param>
        private static void ClearPricing(AMullWindowGroup mullWindowGroup)
        {
            mullWindowGroup.PricingRan = false;
            mullWindowGroup.CommonDLL.BasePrice = 0;
            mullWindowGroup.CommonDLL.PricingModifiers.Clear();
            mullWindowGroup.CommonDLL.CustomerPricingModifiers.Clear();
            mullWindowGroup.CommonDLL.Discounts.Clear();
            mullWindowGroup.CommonDLL.CostModifiers.Clear();
        }

        /// <summary>
        /// Matches GetPriceDisplayCalculations, which expects State to be a StringBuilder.
        /// </summary>
        public delegate void ComputePricingForDisplayDisplayLogic(AWindowGroup windowGroup, ConfiguratorAppObject ConfiguratorAppObject, object State);

        /// <summary>
        /// Called by ChangeUnit after the new windowset is added. The delegate may replace
        /// newWindowset through the ref before mull validation.
        /// </summary>
        public delegate void ChangeWorkflowDelegate(ref AWindowset newWindowset, AWindowset originalWindowset);

        /// <summary>
        /// Actually performs the calls to the business logic classes
        /// </summary>
        /// <param name="CommonMullGroup"></param>
        private static void RunPricingLogic(MIREVELCommon CommonMullGroup, ConfiguratorAppObject ConfiguratorAppObject, bool InUXConfigurator)
        {
            try
            {
                DateTime dtStart = DateTime.Now;

                CommonMullGroup.Pricing();
                if (ConfiguratorAppObject != null && ConfiguratorAppObject.RecordPerformanceData && AddPerformanceDataStatic.AddPerformanceDataObject != null && CommonMullGroup.DataAccess != null)
                {
                    AddPerformanceDataStatic.AddPerformanceDataObject.InsertConfiguratorPerformanceRecordTimed(dtStart, DateTime.Now,
                        TimedInfoOperation.AssessmentTiming_Pricing,
                        true,
                        ConfiguratorTypes.TK, 
                        string.Empty, ConfiguratorAppObject.ConfiguratorSessionID, InUXConfigurator, CommonMullGroup.DataAccess.CurrentBrandID);
                }
            }
            catch (Exception ex)
            {
                if (!clsPKError.HandleError(ex))
                    throw;

            }
        }

        /// <summary>
        /// Determines the correct logic to invoke based on the windowgrouping status
        /// </summary>
        /// <param name="oWG"></param>
        /// <param name="oMWG"></param>
        /// <param name="UnitType"></param>
        /// <param name="ParentLine"></param>
        private static void ProcessWindowGroupingPricing(AWindowGroup oWG, AMullWindowGroup oMWG, string UnitType,
            bool ParentLine, ConfiguratorAppObject ConfiguratorAppObject, bool InUXConfigurator)
        {
            // A parent line always prices. Otherwise a group prices only when PricingRan is false
            // and UnitType is null or differs from the common's unit type. Example: UnitType "X"
            // on an "X" common is skipped, and on an unpriced "Y" common it prices.
            if (ParentLine || ((UnitType == null || UnitType != oMWG.CommonDLL.UnitType) && oMWG.PricingRan == false))
            {
                oMWG.CommonDLL.PricingModifiers.Clear();
                // RunningTopLevelPricing reflects ParentLine only while Pricing runs and is reset
                // afterwards. PricingRan then blocks repeat runs until ClearPricing resets it.
                oMWG.CommonDLL.RunningTopLevelPricing = ParentLine;
                DateTime dtStart = DateTime.Now;
                oMWG.CommonDLL.Pricing();
                if (ConfiguratorAppObject != null && ConfiguratorAppObject.RecordPerformanceData && AddPerformanceDataStatic.AddPerformanceDataObject != null)
                {
                    AddPerformanceDataStatic.AddPerformanceDataObject.InsertConfiguratorPerformanceRecordTimed(dtStart, DateTime.Now,
                        TimedInfoOperation.AssessmentTiming_Pricing,
                        true,
                        ConfiguratorTypes.TK,
                        string.Empty, ConfiguratorAppObject.ConfiguratorSessionID, InUXConfigurator, oMWG.DataAccess.CurrentBrandID);
                }
                oMWG.CommonDLL.RunningTopLevelPricing = false;
                oMWG.PricingRan = true;
            }
            foreach (AMullWindowGroup oChildWG in oMWG.Children)
            {
                ProcessWindowGroupingPricing(oWG, oChildWG, UnitType, ParentLine, ConfiguratorAppObject, InUXConfigurator);
            }
        }

        private static void GetPriceDisplayCalculations(AWindowGroup windowGroup, ConfiguratorAppObject ConfiguratorAppObject, object State)
        {
            StringBuilder stringBuilder = (StringBuilder)State;
            int lineNumber = 1;
            foreach (AMullWindowGroup mullWindowGroup in windowGroup.mullWindowGroups)
            {
                AppendLinePriceReport(stringBuilder, lineNumber++, mullWindowGroup.CommonDLL, ConfiguratorAppObject);
            }

            foreach (MIREVELCommon common in windowGroup.AdditionalLines)
            {
                AppendLinePriceReport(stringBuilder, lineNumber++, common,  ConfiguratorAppObject);

            }
        }

        /// <summary>
        /// Appends one line's price summary. ConfiguratorAppObject must be non-null, since its User
        /// is read directly. Without the "viewallmodifiers" security right, only modifiers and
        /// discounts marked Visible are listed.
        /// </summary>
        private static void AppendLinePriceReport(StringBuilder stringBuilder, int lineNumber, MIREVELCommon common , ConfiguratorAppObject ConfiguratorAppObject)
        {
            bool showAllMods = false;
            if (ConfiguratorAppObject.User != null)
            {
                showAllMods = ZALDETIA.User.UserSecurityParser.ValidateSecurity(ConfiguratorAppObject.User.SecurityXML, "viewallmodifiers");
            }

            string numFormat = "f2";
            string tab = "    ";
            stringBuilder.AppendLine(string.Format(Strings.LineNumber, lineNumber));
            stringBuilder.AppendLine();
            // The base price line appears only when the base price is non-zero.
            if (common.BasePrice != 0)
            {
                stringBuilder.AppendLine(tab + string.Format(Strings.BasePrice, common.BasePrice.ToString(numFormat)));
            }
            // The list price is the total of the pricing modifiers, and the dealer price is that
            // total minus the total of the discounts.
            double totalPrice = Pricing.TotalValue(common.PricingModifiers);
            double totalDiscount = Pricing.TotalValue(common.Discounts);

            // With rounding on, each total is rounded to two decimals, half away from zero, before
            // subtracting. Example: list 10.125 becomes 10.13, and with discounts of 2.25 the
            // dealer price prints as 7.88.
            if (clsQuotation.RoundPricesBeforeStoring)
            {
                double actualTotalPrice = Math.Round(totalPrice, 2, MidpointRounding.AwayFromZero);
                double actualTotalDiscount = Math.Round(totalDiscount, 2, MidpointRounding.AwayFromZero);

                stringBuilder.AppendLine(tab + string.Format(Strings.ListPrice, actualTotalPrice.ToString(numFormat)));
                stringBuilder.AppendLine(tab + string.Format(Strings.DealerPrice, (actualTotalPrice - actualTotalDiscount).ToString(numFormat)));
            }
            else
            {
                stringBuilder.AppendLine(tab + string.Format(Strings.ListPrice, totalPrice.ToString(numFormat)));
                stringBuilder.AppendLine(tab + string.Format(Strings.DealerPrice, (totalPrice - totalDiscount).ToString(numFormat)));
            }
            stringBuilder.AppendLine();

            stringBuilder.AppendLine(tab + Strings.PricingModifiers);

            int counter = 0;
            // Each listed modifier is printed with its own value to two decimals, whether or not
            // totals were rounded. If no modifier is shown, the None resource string is printed
            // instead.
            foreach (CommonLibrary.NameValue.clsNameValueVisible pricingModifier in common.PricingModifiers)
            {
                if (showAllMods || pricingModifier.Visible)
                {
                    stringBuilder.AppendLine(tab + tab + pricingModifier.DisplayName + ": " + (pricingModifier.ValueD).ToString(numFormat));
                    counter++;
                }
            }
            if (counter == 0)
                stringBuilder.AppendLine(tab + tab + ClassLibraryResource.Strings.None);

            stringBuilder.AppendLine();

            stringBuilder.AppendLine(tab + Strings.Discounts);
            counter = 0;
            // The discount list follows the same visibility rule, and the counter is reset so an
            // empty list prints None.
            foreach (CommonLibrary.NameValue.clsNameValueVisible discount in common.Discounts)
            {
                if (showAllMods || discount.Visible)
                {
                    stringBuilder.AppendLine(tab + tab + discount.DisplayName + ": " + (discount.ValueD).ToString(numFormat));
                    counter++;
                }
            }
            if (counter == 0)
                stringBuilder.AppendLine(tab + tab + ClassLibraryResource.Strings.None);

            stringBuilder.AppendLine();
            stringBuilder.AppendLine();
        }

        /// <summary>
        /// Prepares a group for editing in a fixed order: grille steps set up, questions shown or
        /// hidden per windowset, grille pattern layouts applied, limitations calculated, then an
        /// optional legacy refresh.
        /// </summary>
        public static void PerformPreEditProcessing(AWindowGroup WindowGroupToProcess, bool UpdateLegacyCommonStructures, bool LookAtWrapUnitSeparately)
        {
            WindowGroupToProcess.GrilleEngine.SetupSteps();

            //PB-34312
            foreach (AWindowset oWS in WindowGroupToProcess.WindowSets)
            {
                oWS.ShowHideQuestionsAndAnswersWrap();
            }
            foreach (AWindowset currentWindowset in WindowGroupToProcess.WindowSets)
            {
                // Only the windows directly in each windowset have their grille layout applied;
                // sub-units are not walked here.
                foreach (AWindow currentWindow in currentWindowset.Windows)
                {
                    if (currentWindow.Grillepattern != null)
                    {
                        // Apply layout
                        currentWindow.Grillepattern.ApplyLayout();
                    }
                }
            }

            //(applying all of the grilles) - save the top-bottom stile/rail thicknesses
            WindowGroupToProcess.CalcAllLimitations(LookAtWrapUnitSeparately);

            if (UpdateLegacyCommonStructures)
            {
                //PB-34312
                CommonQAManagement.Interrogator2Q.UpdateLegacyCommonStructures(WindowGroupToProcess);
            }
        }

        /// <summary>
        /// Appends " - " and the client name when a client with a non-empty name is given, for
        /// example "App - Client". Otherwise it returns the application name alone.
        /// </summary>
        public static string GetDECFormTitle(ParadigmPlusAppConfig appConfig, ZALDETIA.CommonLibrary.ClientInfo clientInfo)
        {
            if (clientInfo != null && !String.IsNullOrEmpty(clientInfo.ClientName))
            {
                return appConfig.ApplicationName + " - " + clientInfo.ClientName;
            }
            else
            {
                return appConfig.ApplicationName; 
            }
        }

        /// <summary>
        /// Deletes every windowset flagged RequestRemoval that CanDeleteWindowset allows.
        /// Candidates are collected first and deleted afterwards, so WindowSets is not changed
        /// while it is being enumerated.
        /// </summary>
        public static void ProcessWindowsetRequestRemoval(AWindowGroup windowGroup)
        {
            List<AWindowset> allowableRemoves = null;
            foreach (AWindowset windowset in windowGroup.WindowSets)
            {
                string warningMessage;
                // Every flagged windowset is checked against the arrangement before any deletion
                // happens. The warning text is not used here.
                if (windowset.RequestRemoval && CanDeleteWindowset(windowGroup, windowset, out warningMessage))
                {
                    // The list is created only when there is a first candidate. A null list means
                    // there is nothing to delete.
                    if (allowableRemoves == null)
                    {
                        allowableRemoves = new System.Collections.Generic.List<AWindowset>();
                    }

                    allowableRemoves.Add(windowset);
                }
            }

            if (allowableRemoves != null)
            {
                foreach (AWindowset windowset in allowableRemoves)
                {
                    try
                    {
                        BusinessLogicDEC.DeleteUnit(windowGroup, windowset);
                    }
                    finally
                    {
                        // DeletingUnit is cleared whether or not DeleteUnit throws. A thrown
                        // exception still ends the loop, so later candidates stay in the group.
                        windowGroup.DeletingUnit = false;
                    }
                }
            }
        }

        /// <summary>
        /// Verifies that the desired windowset can be deleted without causing a windowgroup to become unfulfillable in windows.
        /// </summary>
        /// <param name="windowGroup"></param>
        /// <param name="windowset"></param>
        /// <param name="warning"></param>
        /// <returns></returns>
        public static bool CanDeleteWindowset(AWindowGroup windowGroup, AWindowset windowset, out string warning)
        {
            // Starts as deletable with no warning. Only Version1 start-Y groups or groups in the
            // custom mulling workflow are checked at all.
            bool deletable = true;
            warning = null;

            if (windowGroup.CalculateStartYsVersion == CalculateStartYsVersions.Version1 ||
                windowGroup.MullingWorkflow == MullingWorkflows.CustomMulling)
            {
                // A unit mulled on both the left and the right cannot be deleted.
                if (windowset.LeftMulls.Count != 0 && windowset.RightMulls.Count != 0)
                {
                    warning = Resources.Strings.ThisUnitCannotBeDeletedSinceItIsMulledOnBothTheLeftAndRightSides;
                    deletable = false;
                }

                // Mulling on both top and bottom also blocks deletion. When both rules match, this
                // warning replaces the left/right one. Example: left 1, right 0, top 1, bottom 1
                // gives false with the top/bottom warning.
                if (windowset.TopMulls.Count != 0 && windowset.BottomMulls.Count != 0)
                {
                    warning = Resources.Strings.ThisUnitCannotBeDeletedSinceItIsMulledOnBothTheTopAndBottomSides;
                    deletable = false;
                }
            }
            return deletable;
        }

        /// <summary>
        /// Nomenclature selection is never complete. Otherwise the group must have no stop, and the
        /// loop below sets incomplete on any hard-stop limitation, HardStopE included.
        /// </summary>
        public static bool DetermineIfUnitComplete(System.Collections.ArrayList limitations, CurrentConfiguratorState currentConfiguratorState, AWindowGroup windowGroup)
        {
            if (currentConfiguratorState == CurrentConfiguratorState.NomenclatureSelection)
            {
                return false;
            }

            // Any stop type other than None on the group fails at once. A null limitation list
            // leaves the stop type as the only test, and each item must be a Limitations.
            bool determinedIfUnitComplete = (windowGroup.GetStopType() == StopTypeEnum.TAG_StopType_None);
            if (determinedIfUnitComplete && limitations != null)
            {
                foreach (Limitations limit in limitations)
                {
                    if (limit.IsHardStop || limit.LimitationLevel == LimitationLevels.HardStopE)
                    {
                        determinedIfUnitComplete = false;
                        break;
                    }
                }
            }

            return determinedIfUnitComplete;
        }

        /// <summary>
        /// Unlike the other overload, there is no nomenclature-selection check, and only IsHardStop
        /// fails a limitation, so a HardStopE level alone does not.
        /// </summary>
        public static bool DetermineIfUnitComplete(AWindowGroup unit, ArrayList Limitations)
        {
            bool determinedIfUnitComplete = (unit.GetStopType() == StopTypeEnum.TAG_StopType_None);
            if (determinedIfUnitComplete && Limitations != null)
            {
                foreach (Limitations limit in Limitations)
                {
                    if (limit.IsHardStop)
                    {
                        determinedIfUnitComplete = false;
                        break;
                    }
                }
            }

            return determinedIfUnitComplete;
        }

        /// <summary>
        /// Fills the drawing's prime containers. A special-order drawing for this section takes
        /// precedence and sets Overridden. Either way the result of GetClone is added for each
        /// container, and the drawing is marked up to date.
        /// </summary>
        public static void GetLatestPrimes(DCDrawing dcd, AWindowGroup windowGroup)
        {
            if (windowGroup.HasSpecialOrderDrawing(dcd.DS))
            {
                dcd.Overridden = true;
                dcd.oPCS = new PrimeContainerList();
                ArrayList oPCS = windowGroup.GetSpecialOrderDrawing(dcd.DS);
                // A null special-order list leaves the drawing with an empty container list.
                if (oPCS != null)
                {
                    foreach (PrimeContainer oPC in oPCS)
                        dcd.oPCS.Add(oPC.GetClone());
                }
            }
            else
            {
                dcd.Overridden = false;

                //Need an Array of the Primes
                ArrayList oPCS = windowGroup.GetPrimeContainers(dcd.DS);
                dcd.oPCS = new PrimeContainerList();

                foreach (PrimeContainer oPC in oPCS)
                {
                    dcd.oPCS.Add(oPC.GetClone());
                }

                if (dcd.oPCS == null)
                    dcd.oPCS = new PrimeContainerList();
            }

            dcd.OutOfDate = false;
        }

        /// <summary>
        /// Refreshes layer display names. Entries that are not PrimeContainer and layers that are
        /// not LayerContainer are skipped. A layer keeps its old display name when the lookup by
        /// layer name returns null or empty.
        /// </summary>
        public static void UpdateLayerContainerDisplayName(ArrayList primeContainers, IDataAccess dataAccess)
        {
            // Need to update the description and translations of the Layer Names
            foreach (Object Pc in primeContainers)
            {
                if (Pc != null && Pc is PrimeContainer)
                {
                    foreach (Object LC in ((PrimeContainer)Pc).oLayers)
                    {
                        if (LC is LayerContainer)
                        {
                            LayerContainer Layer = (LayerContainer)LC;

                            string sDescription = dataAccess.GetLayerIDByName(Layer.sLayerName);

                            if (!string.IsNullOrEmpty(sDescription))
                            {
                                Layer.sDisplayName = dataAccess.TranslateMessage(Layer.sLayerName, sDescription, TranslationTables.Description, "DisplayMessage");
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Mutable holder for a list price total, starting at 0. As a class, one instance passed to
        /// several callers is shared, so an update made through any of them is seen by all.
        /// </summary>
        public class PricingTabTotalListPrice
        {
            public double TotalListPrice;


            public PricingTabTotalListPrice()
            {
                TotalListPrice = 0;
            }
        }

        #endregion

        /// <summary>
        /// Collects drawings from the window group when one is given, otherwise from the room.
        /// Passing neither throws ArgumentNullException.
        /// </summary>
        public static DrawingSectionList GetAvailableDrawings(AWindowGroup windowGroup, ARoom room, bool addDefaultDrawing)
        {
            DrawingSectionList availableDrawings = null;
            ParadigmPlusAppConfig appConfig;
            WebConfiguratorContext context;
            if(windowGroup != null)
            {
                availableDrawings = windowGroup.GetAvailableDrawings();
                appConfig = windowGroup.ParadigmPlusAppConfig;
                context = windowGroup.DataAccess.WebContext;
            }
            else if(room != null)
            {
                availableDrawings = room.LibraryObject.GetAvailableRoomDrawings(room);
                appConfig = room.ParadigmPlusAppConfig;
                context = room.DataAccess.WebContext;
            }
            else
            {
                throw new ArgumentNullException();
            }

            // A null result becomes an empty list, so the default-drawing step and the filters
            // always have a list to work on.
            if (availableDrawings == null)
                availableDrawings = new DrawingSectionList(1);

            if (addDefaultDrawing)
            {
                AddDefaultDrawingIfMissing(availableDrawings, appConfig);
            }

            // Web 3D drawings are removed unless the context uses the web API, and parametric 3D
            // drawings are removed unless the config enables them.
            if (!ItemBusinessLogic.ContextUsesWebCpApi(context))
            {
                availableDrawings.RemoveAll(x => x.IsWeb3D == true);
            }

            if (!appConfig.Enable3DParametricDrawings)
            {
                availableDrawings.RemoveAll(x => x.Is3D && x.RunParametric);
            }

            // Returns a new list sorted by DisplayOrder and then DrawMeNumber. Example: (1,5),
            // (1,7), (2,0) come out in that order.
            return new DrawingSectionList(availableDrawings.OrderBy(x => x.DisplayOrder).ThenBy(x => x.DrawMeNumber));
        }

        public static void AddDefaultDrawingIfMissing(DrawingSectionList availableDrawings, ParadigmPlusAppConfig appConfig)
        {
            var zeroDrawingSection = availableDrawings.FindZero();

            // The application default drawing is inserted at the front only when FindZero finds
            // nothing. It becomes the primary line-item drawing only when no existing drawing
            // already is.
            if (zeroDrawingSection == null)
            {
                var theDefaultDrawing = DrawingSection.GetApplicationDefault(appConfig.DefaultDrawingName, appConfig.DefaultDrawingDisplayOrder);
                theDefaultDrawing.PrimaryOnLineItem = !availableDrawings.Any(x => x.PrimaryOnLineItem);
                availableDrawings.Insert(0, theDefaultDrawing);
            }
        }

        public static Dictionary<string, object> Get3DImageParameters(AWindowGroup windowGroup, DrawingSection drawingSection)
        {
            Dictionary<string, object> paramsDictionary = new Dictionary<string, object>();

            // Parameters are requested only for a group with exactly one windowset. Any other
            // group, or null, gets an empty dictionary rather than null.
            if (windowGroup != null && windowGroup.WindowSets != null && windowGroup.WindowSets.Count == 1)
            {
                Get3DImageParametersParam param = new Get3DImageParametersParam(windowGroup, drawingSection);
                paramsDictionary = windowGroup.LibraryObject.Get3DImageParameters(param);
            }

            return paramsDictionary;
        }

        /// <summary>
        /// Applies the same filtering and sorting as GetAvailableDrawings, then narrows the result
        /// to the drawings marked to be shown.
        /// </summary>
        public static DrawingSectionList GetAvailableDrawingsForDEC(AWindowGroup windowGroup, ARoom room, bool addDefaultDrawing)
        {
            var availableDrawings = GetAvailableDrawings(windowGroup, room, addDefaultDrawing);

            return availableDrawings.GetDrawingsToShow();
        }

        /// <summary>
        /// Returns null unless the user holds the ShowVisualizationDrawings right or the config
        /// turns it on. No default drawing is added before the photos are picked out.
        /// </summary>
        public static DrawingSectionList GetProductPhotos(AWindowGroup windowGroup)
        {
            DrawingSectionList availableDrawings = null;
            if ((windowGroup.DataAccess.UserObject != null && windowGroup.DataAccess.UserObject.ValidateSecurity("ShowVisualizationDrawings")) ||
                windowGroup.ParadigmPlusAppConfig.ShowVisualizationDrawings)
            {
                availableDrawings = GetAvailableDrawings(windowGroup, null, false);

                if (availableDrawings != null)
                {
                    availableDrawings = availableDrawings.GetProductPhotos();
                }
            }

            return availableDrawings;
        }

		/// <summary>
		/// Checks group dimensions as well, discards the group-dimension flag and collects no
		/// messages.
		/// </summary>
		public static bool CheckForHardStop(AWindowGroup windowGroup)
		{
			bool IsWindowGroupDimension;
			return CheckForHardStop(windowGroup, true, out IsWindowGroupDimension);
		}

		/// <summary>
		/// Same check without a message builder; AppendHardStopMessage ignores a null builder.
		/// </summary>
		public static bool CheckForHardStop(AWindowGroup windowGroup, bool CheckWindowGroupDimensions, out bool IsWindowGroupDimension)
		{
			return CheckForHardStop(windowGroup, CheckWindowGroupDimensions, out IsWindowGroupDimension, null);
		}

		/// <summary>
		/// Scans everything, without stopping at the first hit, so failureBuilder collects every
		/// hard-stop message. IsWindowGroupDimension turns true only for a group-level dimension.
		/// </summary>
		public static bool CheckForHardStop(AWindowGroup windowGroup, bool CheckWindowGroupDimensions, out bool IsWindowGroupDimension, StringBuilder failureBuilder)
		{
			IsWindowGroupDimension = false;
			bool hadHardStop = false;
			if (CheckWindowGroupDimensions)
			{
				foreach (Dimension oDim in windowGroup.Dimensions)
				{
					if (oDim.StopType == StopTypeEnum.TAG_StopType_Hard)
					{
						AppendHardStopMessage(failureBuilder, oDim.DisplayName);
						IsWindowGroupDimension = true;
						hadHardStop = true;
                    }
				}
			}

			foreach (AWindowset oWS in windowGroup.WindowSets)
			{
				foreach (Dimension oDim in oWS.Dimensions)
				{
					if (oDim.StopType == StopTypeEnum.TAG_StopType_Hard)
					{
						AppendHardStopMessage(failureBuilder, oDim.DisplayName);
						hadHardStop = true;
					}
				}

				// Each window, including its sub-units through recursion, adds at most one
				// message, because the per-window check returns at its first hard stop.
				foreach (AWindow oWindow in oWS.Windows)
				{
					if (CheckForHardStop(oWindow, failureBuilder))
					{
						hadHardStop = true;
					}
				}

				foreach (AWindow oAIWindow in oWS.SubUnits)
				{
					if (CheckForHardStop(oAIWindow, failureBuilder))
					{
						hadHardStop = true;
					}
				}

				// Windowset-level mulls are checked only when the group does not hold them itself.
				// Group-level mulls are checked further down in every case.
				if (!windowGroup.WSMullsInWindowGroup)
				{
					foreach (Mull oMull in oWS.mulls)
					{
						if (CheckForHardStop(oMull, windowGroup, failureBuilder))
						{
							hadHardStop = true;
						}
					}
				}
			}

			foreach (AMullWindowGroup oMWG in windowGroup.mullWindowGroups)
			{
				// Wrapping questions are checked only for mull window groups that have a
				// WrappingDLL.
				if (oMWG.WrappingDLL != null)
				{
					foreach (QuestionGroup oQG in oMWG.WrappingDLL.QuestionGroups)
					{
						foreach (Question oQuestion in oQG.Questions)
						{
							if (oQuestion.StopType == StopTypeEnum.TAG_StopType_Hard)
							{
								AppendHardStopMessage(failureBuilder, oQuestion.DisplayName);
								hadHardStop = true;
							}
						}
					}
				}
			}

			foreach (Mull oMull in windowGroup.mulls)
			{
				if (CheckForHardStop(oMull, windowGroup, failureBuilder))
				{
					hadHardStop = true;
				}
			}

			return hadHardStop;
		}

		/// <summary>
		/// Checks one window in a fixed order: dimensions, question groups, grille question group,
		/// grille app, grille pattern, glass, then sub-units recursively. It returns at the first
		/// hard stop, so at most one message is written.
		/// </summary>
		private static bool CheckForHardStop(AWindow window, StringBuilder failureBuilder)
		{
			foreach (Dimension oDim in window.Dimensions)
			{
				if (oDim.StopType == StopTypeEnum.TAG_StopType_Hard)
				{
					AppendHardStopMessage(failureBuilder, oDim.DisplayName);
					return true;
				}
			}

			foreach (QuestionGroup oQG in window.QuestionGroups)
			{
				foreach (Question oQuestion in oQG.Questions)
				{
					if (oQuestion.StopType == StopTypeEnum.TAG_StopType_Hard)
					{
						AppendHardStopMessage(failureBuilder, oQuestion.DisplayName);
						return true;
					}
				}
			}

			if (window.GrilleQuestionGroup != null)
			{
				foreach (GrilleQuestion oQuestion in window.GrilleQuestionGroup.GrilleQuestions)
				{
					if (oQuestion.StopType == StopTypeEnum.TAG_StopType_Hard)
					{
						AppendHardStopMessage(failureBuilder, oQuestion.DisplayName);
						return true;
					}
				}
			}

			if (window.Grilleapp != null)
			{
				foreach (Question oQuestion in window.Grilleapp.Questions)
				{
					if (oQuestion.StopType == StopTypeEnum.TAG_StopType_Hard)
					{
						AppendHardStopMessage(failureBuilder, oQuestion.DisplayName);
						return true;
					}
				}
			}
			
			if (window.Grillepattern != null)
			{
				foreach (Question oQuestion in window.Grillepattern.Questions)
				{
					if (oQuestion.StopType == StopTypeEnum.TAG_StopType_Hard)
					{
						AppendHardStopMessage(failureBuilder, oQuestion.DisplayName);
						return true;
					}
				}
			}

			if (window.glass != null)
			{
				foreach (Glass oGlass in window.glass)
				{
					foreach (Question oQuestion in oGlass.Questions)
					{
						if (oQuestion.StopType == StopTypeEnum.TAG_StopType_Hard)
						{
							AppendHardStopMessage(failureBuilder, oQuestion.DisplayName);
							return true;
						}
					}
				}
			}

			foreach (AWindow oSubUnit in window.SubUnits)
			{
				if (CheckForHardStop(oSubUnit, failureBuilder))
				{
					return true;
				}
			}

			return false;
		}

        /// <summary>
        /// Checks the mull's type, value, custom value and option stop types, then the extensible
        /// questions for the selected option. It stops at the first hard stop. Messages use the
        /// configured question names rather than the mull itself.
        /// </summary>
        private static bool CheckForHardStop(Mull mull, AWindowGroup windowGroup, StringBuilder failureBuilder)
        {
            if (mull.MullTypeStopType == StopTypeEnum.TAG_StopType_Hard)
            {
                AppendHardStopMessage(failureBuilder, windowGroup.ParadigmPlusAppConfig.MullTypeQuestionName);
                return true;
            }
            
			if (mull.MullValueStopType == StopTypeEnum.TAG_StopType_Hard)
			{
                string orientationQuestionName, customOrientationQuestionName;
				// The value and custom-value question names depend on the mull's orientation, so
				// they are looked up from the config for that orientation.
				BusinessLogicMulls.GetQuestionNames(mull.MullOrientation, out orientationQuestionName, out customOrientationQuestionName, windowGroup.ParadigmPlusAppConfig);
                AppendHardStopMessage(failureBuilder, orientationQuestionName);

                return true;
            }
            
			if (mull.CustomMullValueStopType == StopTypeEnum.TAG_StopType_Hard)
			{
                string orientationQuestionName, customOrientationQuestionName;
                BusinessLogicMulls.GetQuestionNames(mull.MullOrientation, out orientationQuestionName, out customOrientationQuestionName, windowGroup.ParadigmPlusAppConfig);
                AppendHardStopMessage(failureBuilder, customOrientationQuestionName);

                return true;
            }
            
			if (mull.MullOptionStopType == StopTypeEnum.TAG_StopType_Hard)
			{
                AppendHardStopMessage(failureBuilder, windowGroup.ParadigmPlusAppConfig.MullOptionQuestionName);

				return true;
			}

			foreach (ExtensibleMullQuestion oExtensibleMullQuestion in mull.QuestionsForSelectedOption)
			{
				if (oExtensibleMullQuestion.StopType == StopTypeEnum.TAG_StopType_Hard)
				{
					AppendHardStopMessage(failureBuilder, oExtensibleMullQuestion.DisplayName);
					return true;
				}
			}

			return false;
		}

		/// <summary>
		/// A null builder makes this a no-op, which lets the hard-stop checks run with or without
		/// message collection.
		/// </summary>
		private static void AppendHardStopMessage(StringBuilder failureBuilder, string questionDisplayName)
		{
			if (failureBuilder != null)
			{
				failureBuilder.AppendLine(string.Format(Strings.HardStopQuestionMessage, questionDisplayName));
			}
		}

        /// <summary>
        /// This method takes care of calling the various methods after product selection. This method determines
        /// if any preferences apply and makes the appropriate call to DataAccess to apply them. It also processes
        /// Nomenclature, global changes and special order defaulting as requested.
        /// </summary>
        public static void BetweenInitialProductSelectionAndDEC(
            AWindowGroup windowGroup,
            AWindowGroup nomenclatureToApply,
            out LimitationList nomenclatureMessages,
            bool specialOrderUnitByDefault,
            ref int windowPreferencesUsed,
            ref int grillePreferencesUsed,
            NomenclatureRoles nomenclatureRole,
            GlobalChangeList globalChangesToApply,
            GlobalChangeList preferences,
            bool applyingFavorite = false)
        {
            // Stays null unless nomenclature is applied and something fails to apply.
            nomenclatureMessages = null;

            // Window and grille preferences are applied before any global change, so the changes
            // below can override them.
            windowGroup.DataAccess.ApplyWindowAndGrillePreference(windowGroup, ref windowPreferencesUsed, ref grillePreferencesUsed);

            if (preferences != null && preferences.Count > 0) //not nomenclature applied global change, but need to call. Re: PB-113207 Order Entry error loading quote
            {
                GlobalChangesResultInfoList results = new GlobalChangesResultInfoList();
                AWindowGroup windowGroupBreakoutOverridesClone = null;
                // Only active preferences for the group's current brand are applied. The filtered
                // list can be empty and is still passed on.
                GlobalChangeList changes = new GlobalChangeList(preferences.Where(x => x.PreferenceIsActive && x.BrandID == windowGroup.DataAccess.CurrentBrandID).ToArray() );

                bool windowsetUpdated, mullGroupingsUpdated;

                // The results, update flags and breakout clone from this call are not read
                // afterwards.
                BusinessLogicGlobalChanges.ApplyGlobalChangesToWindowGroup(
                    windowGroup,
                    StopTypeEnum.TAG_StopType_None,
                    changes,
                    true,
                    null,
                    true,
                    out windowsetUpdated,
                    out mullGroupingsUpdated,
                    results,
                    null,
                    true,
                    false,
                    ref windowGroupBreakoutOverridesClone);
            }

            // Explicit global changes, product-list follow-up and nomenclature are all skipped
            // when a favorite is being applied.
            if (globalChangesToApply != null && globalChangesToApply.Count > 0 && !applyingFavorite)
            {
                bool windowsetUpdated, mullGroupingsUpdated;
                GlobalChangesResultInfoList results = new GlobalChangesResultInfoList();
                AWindowGroup windowGroupBreakoutOverridesClone = null;

                BusinessLogicGlobalChanges.ApplyGlobalChangesToWindowGroup(
                    windowGroup,
                    StopTypeEnum.TAG_StopType_None,
                    globalChangesToApply,
                    true,
                    null,
                    true,
                    out windowsetUpdated,
                    out mullGroupingsUpdated,
                    results,
                    null,
                    true,
                    false,
                    ref windowGroupBreakoutOverridesClone);
            }

            if (!applyingFavorite)
            {
                BusinessLogicProductLists.AfterProductSelection(windowGroup, null, false);
            }

            // Nomenclature is applied only from a different group object that has windowsets. Mull
            // window groups are calculated first so the apply step has them.
            if (nomenclatureToApply != null && windowGroup != nomenclatureToApply && nomenclatureToApply.WindowSets.Count > 0 && !applyingFavorite)
            {
                windowGroup.CalcMullWindowGroups();
                QAPairList oFailedAnswers;
                DimensionList oFailedDimensions;
                LimitationList limitations;

                UpdateLayoutQuestionList updateLayoutQuestions = null; // PB-36392: This can be ignored; nomenclature will not recalculate layout.
                BusinessLogicNomenclature.ApplyNomenclature(nomenclatureToApply, windowGroup, false,
                    out oFailedAnswers, out oFailedDimensions, out limitations, ref updateLayoutQuestions, true);

                // A historical nomenclature on a single-windowset group marks that windowset as
                // sourced from order entry.
                if (nomenclatureRole == NomenclatureRoles.historical && windowGroup.WindowSets.Count == 1)
                {
                    windowGroup.WindowSets[0].SourceAssessment = TQWinAssessmentTypes.OrderEntry;
                }

                // Failed dimensions and answers become hard-stop limitations in
                // nomenclatureMessages.
                ConstructFailedNomenclatureLimitations(nomenclatureToApply, oFailedDimensions, oFailedAnswers, ref nomenclatureMessages);


            }

            windowGroup.LoadGrillesTruncations(true);
            // PB-36392: This can be ignored; nomenclature will not recalculate layout.
            CommonQAManagement.Interrogator2Q.UpdateLegacyCommonStructures(windowGroup, true);

            //FS dev 2842 apply specialOrderUnit after global changes and nomenclature so unit gets selected as such [Start]
            if (specialOrderUnitByDefault)
            {
                // Each mull window group's common is marked both as custom process and as
                // user-selected custom process.
                foreach (AMullWindowGroup mwg in windowGroup.GetMullWindowGroups())
                {
                    mwg.CommonDLL.CustomProcess = specialOrderUnitByDefault;
                    mwg.CommonDLL.UserSelectedCustomProcess = specialOrderUnitByDefault;
                }
            }
			//FS dev 2842 apply specialOrderUnit after global changes and nomenclature so unit gets selected as such [End]
        }

        /// <summary>
        /// Creates the list only when there are failures, sized to their total: two dimensions and
        /// three answers give five. With no failures the caller's reference is left as it was.
        /// </summary>
        public static void ConstructFailedNomenclatureLimitations(
            AWindowGroup NomenclatureApplied,
            DimensionList oFailedDimensions,
            QAPairList oFailedNomenclatureAnswers,
            ref LimitationList Limitations)
        {
            int liCount = 0;
            if (oFailedDimensions != null)
            {
                liCount += oFailedDimensions.Count;
            }
            if (oFailedNomenclatureAnswers != null)
            {
                liCount += oFailedNomenclatureAnswers.Count;
            }

            if (liCount > 0)
            {
                Limitations = new LimitationList(liCount);

                if (oFailedDimensions != null)
                {
                    if (oFailedDimensions.Count > 0)
                    {
                        foreach (Dimension d in oFailedDimensions)
                        {
                            Limitations limit = new Limitations();

                            // Each failure becomes a HardStopE reverse-lookup limitation pointing
                            // back at its source. For a dimension, the value shown is the current
                            // answer's display name, or the numeric value when no answer is set.
                            limit.LimitationLevel = LimitationLevels.HardStopE;
                            limit.LimitationType = LimitationTypes.NomenclatureReverseLookup;
                            limit.Message = string.Format(Strings.NomenclatureAnswerWasNotApplied, d.DisplayName, d.CurrentAnswer == null ? d.Value.ToString() : d.CurrentAnswer.DisplayName);
                            limit.ReferenceToSource = d;

                            Limitations.Add(limit);
                        }
                    }
                }

                if (oFailedNomenclatureAnswers != null)
                {
                    if (oFailedNomenclatureAnswers.Count > 0)
                    {
                        // look up the standards used
                        AWindow oWin = NomenclatureApplied.WindowSets[0].Windows[0];
                        foreach (QAPair oFailedAnswer in oFailedNomenclatureAnswers)
                        {
                            QuestionGroup oQG;
                            Question oQ;
                            Answer oA;
                            oFailedAnswer.FindInList(oWin.QuestionGroups, out oQG, out oQ, out oA);

                            Limitations limit = new Limitations();

                            limit.LimitationLevel = LimitationLevels.HardStopE;
                            limit.LimitationType = LimitationTypes.NomenclatureReverseLookup;
                            limit.Message = string.Format(Strings.NomenclatureAnswerWasNotApplied, oQ.DisplayName, oA.DisplayName);
                            limit.ReferenceToSource = oQ;

                            Limitations.Add(limit);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Convenience overload that always builds fresh indicator dictionaries from the current
        /// selection.
        /// </summary>
        public static void CalculateLimitationLocation(
            System.Collections.ArrayList messages,
            AWindowGroup windowGroup,
            bool useRawIndicator)
        {
            Dictionary<Guid, VisualIndicator> mullVisualIndicators = null;
            Dictionary<AWindow, VisualIndicator> windowVisualIndicators = null;
            Dictionary<AWindowset, VisualIndicator> windowsetVisualIndicators = null;

            CalculateLimitationLocation(messages, windowGroup, useRawIndicator, ref mullVisualIndicators, ref windowVisualIndicators, ref windowsetVisualIndicators);
        }

        public static void CalculateLimitationLocation(
            System.Collections.ArrayList messages,
            AWindowGroup windowGroup,
            bool useRawIndicator,
            ref Dictionary<Guid, VisualIndicator> mullVisualIndicators,
            ref Dictionary<AWindow, VisualIndicator> windowVisualIndicators,
            ref Dictionary<AWindowset, VisualIndicator> windowsetVisualIndicators)
        {
            // If any of the three dictionaries is missing, all three are rebuilt. Passing filled
            // dictionaries lets callers reuse them across calls, and the refs return what was
            // built.
            if (windowsetVisualIndicators == null || windowVisualIndicators == null || mullVisualIndicators == null)
            {
                List<Guid> selectedVerticalMullIDs;
                List<Guid> selectedHorizontalMullIDs;
                WindowList selectedWindows;
                List<Guid> selectedWindowsetIDs;
                MullList selectedVerticalMulls;
                List<Guid> selectedWindowIDs;
                MullList selectedHorizontalMulls;

                BusinessLogicQandA.DetermineSelectedObjects(false, windowGroup, null, out selectedVerticalMullIDs, out selectedHorizontalMullIDs, out selectedWindows, out selectedWindowsetIDs, out selectedVerticalMulls, out selectedWindowIDs, out selectedHorizontalMulls);
                BusinessLogicQandA.DetermineVisualIndicators(out mullVisualIndicators, out windowVisualIndicators, out windowsetVisualIndicators, selectedWindows, selectedVerticalMulls, selectedHorizontalMulls);
            }

            // Each item must be a Limitations. Its source is resolved to a mull, window or
            // windowset, and Location is set. Items that cannot be resolved, or that fail the
            // count checks, keep their existing Location.
            foreach (Limitations l in messages)
            {
                object referencedObject = l.ReferenceToSource;
                if (referencedObject != null)
                {
                    LimitationTypes limitationType = l.LimitationType;

                    AWindow window = null;
                    AWindowset windowset = null;

                    // Mull labels need more than one mull indicator. With a single one, a mull
                    // source matches none of the later branches and gets no label.
                    if (referencedObject is Mull && mullVisualIndicators.Count > 1)
                    {
                        Mull mull = (Mull)referencedObject;
                        if (mullVisualIndicators.ContainsKey(mull.MullID))
                        {
                            if (useRawIndicator)
                            {
                                l.Location = mullVisualIndicators[mull.MullID].Indicator;
                            }
                            else
                            {
                                // A default indicator is shown as the indicator followed by ": ".
                                // Otherwise the Mull resource string, a space and the indicator
                                // come before it.
                                l.Location = mullVisualIndicators[mull.MullID].IsDefault ? mullVisualIndicators[mull.MullID] + ": " : Strings.Mull + " " + mullVisualIndicators[mull.MullID] + ": ";
                            }
                        }
                    }
                    else if (referencedObject is Dimension)
                    {
                        Dimension dimension = (Dimension)referencedObject;
                        // For a Window-type limitation on a dimension, a window owner is looked
                        // for first, falling back to the owning windowset. Other limitation types
                        // on a dimension are not located.
                        if (limitationType == LimitationTypes.Window) // PB-99481
                        {
                            window = GetWindowForDimension(dimension, windowGroup);

                            if (window == null)
                            {
                                windowset = GetWindowSetForDimension(dimension, windowGroup);
                            }
                        }
                        else if (limitationType == LimitationTypes.Windowset)
                        {
                            windowset = GetWindowSetForDimension(dimension, windowGroup);
                        }
                    }
                    else if (referencedObject is Question)
                    {
                        // Questions are located only for Window and GrilleTypeQuestion
                        // limitations. For the grille type, the owner is the window whose grille
                        // app holds the question.
                        switch (limitationType)
                        {
                            case LimitationTypes.Window:
                                {
                                    Question question = (Question)referencedObject;
                                    window = GetWindowForQuestion(question, windowGroup);
                                    break;
                                }
                            case LimitationTypes.GrilleTypeQuestion:
                                {
                                    Question question = (Question)referencedObject;
                                    window = GetWindowForGrilleTypeQuestion(question, windowGroup);
                                    break;
                                }
                            default:
                                {
                                    break;
                                }
                        }
                    }
                    else if (referencedObject is AGrilleApp)
                    {
                        window = GetWindowForGrilleType((AGrilleApp)referencedObject, windowGroup);
                    }
                    else if (referencedObject is AGrillePattern)
                    {
                        window = GetWindowForGrillePattern((AGrillePattern)referencedObject, windowGroup);
                    }
                    else if (referencedObject is AWindow)
                    {
                        window = (AWindow)referencedObject;
                    }
                    else if (referencedObject is AWindowset)
                    {
                        windowset = (AWindowset)referencedObject;
                    }
                    else if (referencedObject is Glass)
                    {
                        window = GetWindowForGlass((Glass)referencedObject, windowGroup);
                    }

                    // A non-sub-unit window is labelled only when more than one non-sub-unit
                    // window has an indicator. Example: one main window and two sub-units give
                    // three indicators, but a main-window limitation gets no label while sub-unit
                    // ones do.
                    if (window != null && windowVisualIndicators.Count > 1)
                    {
                        bool includeWindowIndicators = true;

                        if (!window.IsSubUnit)
                        {
                            int primaryWindows = 0;
                            foreach (AWindow primaryWindow in windowVisualIndicators.Keys)
                            {
                                if (!primaryWindow.IsSubUnit)
                                {
                                    primaryWindows++;
                                }
                            }
                            includeWindowIndicators = primaryWindows > 1;
                        }
                        if (includeWindowIndicators)
                        {
                            if (windowVisualIndicators.ContainsKey(window))
                            {
                                if (useRawIndicator)
                                {
                                    l.Location = windowVisualIndicators[window].Indicator;
                                }
                                else
                                {
                                    l.Location = windowVisualIndicators[window].IsDefault ? windowVisualIndicators[window] + ": " : Strings.Unit + " " + windowVisualIndicators[window] + ": ";
                                }
                            }
                        }
                    }
                    else if (windowset != null && windowsetVisualIndicators.Count > 1 && windowsetVisualIndicators.ContainsKey(windowset))
                    {
                        if (useRawIndicator)
                        {
                            l.Location = windowsetVisualIndicators[windowset].Indicator;
                        }
                        else
                        {
                            l.Location = windowsetVisualIndicators[windowset].IsDefault ? windowsetVisualIndicators[windowset] + ": " : Strings.Windowset + " " + windowsetVisualIndicators[windowset] + ": ";
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Searches only the windows directly in each windowset, not sub-units. The break leaves
        /// just the inner loop, so a match in a later windowset replaces an earlier one.
        /// </summary>
        public static WeltaRia.AWindow GetWindowForGrilleType(WeltaRia.AGrilleApp grilleApp, WeltaRia.AWindowGroup windowGroup)
        {
            WeltaRia.AWindow window = null;
            foreach (WeltaRia.AWindowset windowset in windowGroup.WindowSets)
            {
                foreach (WeltaRia.AWindow possibleWindow in windowset.Windows)
                {
                    if (possibleWindow.Grilleapp == grilleApp)
                    {
                        window = possibleWindow;
                        break;
                    }
                }
            }
            return window;
        }

        /// <summary>
        /// Same search as GetWindowForGrilleType, matching on the grille pattern instead, with the
        /// same later-windowset-wins behaviour.
        /// </summary>
        public static WeltaRia.AWindow GetWindowForGrillePattern(WeltaRia.AGrillePattern grillePattern, WeltaRia.AWindowGroup windowGroup)
        {
            WeltaRia.AWindow window = null;
            foreach (WeltaRia.AWindowset windowset in windowGroup.WindowSets)
            {
                foreach (WeltaRia.AWindow possibleWindow in windowset.Windows)
                {
                    if (possibleWindow.Grillepattern == grillePattern)
                    {
                        window = possibleWindow;
                        break;
                    }
                }
            }
            return window;
        }

        /// <summary>
        /// Matches the window whose glass list contains this glass, searching only the windows
        /// directly in each windowset.
        /// </summary>
        public static WeltaRia.AWindow GetWindowForGlass(Glass gl, WeltaRia.AWindowGroup windowGroup)
        {
            WeltaRia.AWindow window = null;
            foreach (WeltaRia.AWindowset windowset in windowGroup.WindowSets)
            {
                foreach (WeltaRia.AWindow possibleWindow in windowset.Windows)
                {
                    if (possibleWindow.glass.Contains(gl))
                    {
                        window = possibleWindow;
                        break;
                    }
                }
            }
            return window;
        }

        /// <summary>
        /// Unlike the grille searches, this one includes sub-units and returns the first window
        /// whose dimensions contain d.
        /// </summary>
        public static WeltaRia.AWindow GetWindowForDimension(Dimension d, WeltaRia.AWindowGroup windowGroup)
        {
            foreach (WeltaRia.AWindow w in windowGroup.GetAllWindowsAndSubunits())
            {
                if (w.Dimensions.Contains(d))
                {
                    return w;
                }
            }
            return null;
        }

        public static WeltaRia.AWindow GetWindowForQuestion(WeltaRia.Question q, WeltaRia.AWindowGroup windowGroup)
		{
			return GetWindowForQuestion(q, windowGroup, out _);
		}

		/// <summary>
		/// Returns the first window, sub-units included, whose question groups contain q, and
		/// reports the owning group. Both results are null when nothing is found.
		/// </summary>
		internal static WeltaRia.AWindow GetWindowForQuestion(WeltaRia.Question q, WeltaRia.AWindowGroup windowGroup, out QuestionGroup foundGroup)
		{
			foundGroup = null;
			foreach (WeltaRia.AWindow w in windowGroup.GetAllWindowsAndSubunits())
			{
				foreach (QuestionGroup oQG in w.QuestionGroups)
				{
					if (oQG.Questions.Contains(q))
					{
						foundGroup = oQG;
						return w;
					}
				}
			}
			return null;
		}

        /// <summary>
        /// Looks only at each windowset's own dimensions; dimensions held by windows are not
        /// considered.
        /// </summary>
        public static WeltaRia.AWindowset GetWindowSetForDimension(WeltaRia.Dimension d, WeltaRia.AWindowGroup windowGroup)
        {
            WeltaRia.AWindowset windowset = null;

            foreach (WeltaRia.AWindowset ws in windowGroup.WindowSets)
            {
                if (ws.Dimensions.Contains(d))
                {
                    windowset = ws;
                    break;
                }
            }

            return windowset;
        }

        /// <summary>
        /// Finds the window whose grille app questions contain q, skipping windows with no grille
        /// app. A later windowset's match replaces an earlier one.
        /// </summary>
        public static WeltaRia.AWindow GetWindowForGrilleTypeQuestion(WeltaRia.Question q, WeltaRia.AWindowGroup windowGroup)
        {
            WeltaRia.AWindow window = null;
            foreach (WeltaRia.AWindowset windowset in windowGroup.WindowSets)
            {
                foreach (WeltaRia.AWindow possibleWindow in windowset.Windows)
                {
                    if (possibleWindow.Grilleapp != null && possibleWindow.Grilleapp.Questions.Contains(q))
                    {
                        window = possibleWindow;
                        break;
                    }
                }

            }
            return window;
        }

        /// <summary>
        /// Returns at most one question for the limitation's source. The list is empty for a null
        /// source or for source types without a lookup, such as windows, windowsets or glass.
        /// </summary>
        public static List<QuestionInformation> FindLimitationSourceQuestions(
            Limitations limit,
            AWindowGroup windowGroup,
            List<BusinessLogic.QuestionSectionInformation> sections)
        {
            var sourceQuestions = new List<QuestionInformation>();

            if (limit.ReferenceToSource != null)
            {
                if (limit.ReferenceToSource is AGrilleApp)
                {
                    // Filter down to only the grille questions
                    QuestionInformation sourceQuestion = FindLimitationSourceQuestion((AGrilleApp)limit.ReferenceToSource, windowGroup, sections);
                    if (sourceQuestion != null)
                    {
                        sourceQuestions.Add(sourceQuestion);
                    }
                }
                else if (limit.ReferenceToSource is AGrillePattern)
                {
                    QuestionInformation sourceQuestion = FindLimitationSourceQuestion((AGrillePattern)limit.ReferenceToSource, windowGroup, sections);
                    if (sourceQuestion != null)
                    {
                        sourceQuestions.Add(sourceQuestion);
                    }
                }
                else if (limit.ReferenceToSource is Mull)
                {
                    QuestionInformation sourceQuestion = FindLimitationSourceQuestion((Mull)limit.ReferenceToSource, windowGroup, sections);
                    if (sourceQuestion != null)
                    {
                        sourceQuestions.Add(sourceQuestion);
                    }
                }
                else if (limit.ReferenceToSource is Dimension)
                {
                    QuestionInformation sourceQuestion = FindLimitationSourceQuestion((Dimension)limit.ReferenceToSource, windowGroup, sections);
                    if (sourceQuestion != null)
                    {
                        sourceQuestions.Add(sourceQuestion);
                    }
                }
                else if (limit.ReferenceToSource is Question)
                {
                    QuestionInformation sourceQuestion = FindLimitationSourceQuestion((Question)limit.ReferenceToSource, windowGroup, sections);
                    if (sourceQuestion != null)
                    {
                        sourceQuestions.Add(sourceQuestion);
                    }
                }
            }

            return sourceQuestions;
        }

        private static QuestionInformation FindLimitationSourceQuestion(
            AGrilleApp referenceToSource,
            AWindowGroup windowGroup,
            List<QuestionSectionInformation> sections)
        {
            // Filter down to only the grille questions
            var gridSections = sections.Where(x => (x.SectionType == QuestionSectionType.Grilles)).ToList();

            QuestionInformation foundQuestionSourceLimitation = null;
            QuestionInformation firstQuestionSourceLimitation = null;

            // Among grille-type questions in grille sections, the first one seen is the fallback.
            // A breakout question targeting the grille app's window is returned at once. Otherwise
            // the last non-breakout targeting question wins. Example: Q1 targets nothing, Q2 and
            // Q3 target the window, and the result is Q3.
            var expectedParentWindow = GetWindowForGrilleType(referenceToSource, windowGroup);

            foreach (var question in QuestionSectionInformation.EnumerateQuestions(gridSections))
            {
                if (question.QuestionClass == QuestionClass.CommonGrilleType || question.QuestionClass == QuestionClass.WindowGrilleType)
                {
                    if (firstQuestionSourceLimitation == null)
                    {
                        firstQuestionSourceLimitation = question;
                    }

                    if (expectedParentWindow != null)
                    {
                        if (question.TargetWindows != null && question.TargetWindows[expectedParentWindow.ID] != null)
                        {
                            if (question.IsDiffersBreakoutQuestion)
                            {
                                return question;
                            }
                            else
                            {
                                foundQuestionSourceLimitation = question;
                            }
                        }
                    }
                }
            }

            return foundQuestionSourceLimitation ?? firstQuestionSourceLimitation;
        }

        private static QuestionInformation FindLimitationSourceQuestion(
            AGrillePattern referenceToSource,
            AWindowGroup windowGroup,
            List<QuestionSectionInformation> sections)
        {
            // Filter down to only the grille questions
            var gridSections = sections.Where(x => (x.SectionType == QuestionSectionType.Grilles)).ToList();

            QuestionInformation foundQuestionSourceLimitation = null;
            QuestionInformation firstQuestionSourceLimitation = null;

            // Same selection as the grille app version, applied to grille pattern questions and
            // the window that owns the pattern.
            var expectedParentWindow = GetWindowForGrillePattern(referenceToSource, windowGroup);

            foreach (var question in QuestionSectionInformation.EnumerateQuestions(gridSections))
            {
                if (question.QuestionClass == QuestionClass.CommonGrillePattern || question.QuestionClass == QuestionClass.WindowGrillePattern)
                {
                    if (firstQuestionSourceLimitation == null)
                    {
                        firstQuestionSourceLimitation = question;
                    }

                    if (expectedParentWindow != null)
                    {
                        if (question.TargetWindows != null && question.TargetWindows[expectedParentWindow.ID] != null)
                        {
                            if (question.IsDiffersBreakoutQuestion)
                            {
                                return question;
                            }
                            else
                            {
                                foundQuestionSourceLimitation = question;
                            }
                        }
                    }
                }
            }

            return foundQuestionSourceLimitation ?? firstQuestionSourceLimitation;
        }

        private static QuestionInformation FindLimitationSourceQuestion(
            Mull referenceToSource,
            AWindowGroup windowGroup,
            List<QuestionSectionInformation> sections)
        {
            QuestionSectionType sectionType;
            // Only vertical and horizontal mulls map to a question section; any other orientation
            // returns null.
            switch (referenceToSource.MullOrientation)
            {
                case MullOrientations.Vertical:
                    sectionType = QuestionSectionType.VerticalMull;
                    break;
                case MullOrientations.Horizontal:
                    sectionType = QuestionSectionType.HorizontalMull;
                    break;
                default:
                    return null;
            }

            // Filter down to only the questions that match the correct orientation
            var matchingSections = sections.Where(x => (x.SectionType == sectionType)).ToList();

            QuestionInformation foundQuestionSourceLimitation = null;
            QuestionInformation firstQuestionSourceLimitation = null;

            foreach (var question in QuestionSectionInformation.EnumerateQuestions(matchingSections))
            {
                switch (question.QuestionClass)
                {
                    case BusinessLogic.QuestionClass.MullValue:
                    case BusinessLogic.QuestionClass.MullCustomValue:
                        if (firstQuestionSourceLimitation == null)
                        {
                            firstQuestionSourceLimitation = question;
                        }

                        // Questions are matched on the source mull's ID. A breakout match returns
                        // at once, otherwise the first non-breakout match is kept, unlike the
                        // grille lookups, which keep the last.
                        if (question.SourceMulls != null && question.SourceMulls[referenceToSource.MullID] != null)
                        {
                            if (question.IsDiffersBreakoutQuestion)
                            {
                                return question;
                            }
                            else
                            {
                                if (foundQuestionSourceLimitation == null)
                                {
                                    foundQuestionSourceLimitation = question;
                                }
                            }
                        }
                        break;
                    default:
                        // This limitation type is not a sensible reference back to a mull.
                        break;
                }
            }

            return foundQuestionSourceLimitation ?? firstQuestionSourceLimitation;
        }

        private static QuestionInformation FindLimitationSourceQuestion(
            Dimension referenceToSource,
            AWindowGroup windowGroup,
            List<QuestionSectionInformation> sections)
        {
            // Filter down to only the dimensions
            var dimensionSections = sections.Where(x => (x.SectionType == QuestionSectionType.Dimensions)).ToList();

            // The first try is an exact match on the same Dimension object anywhere in the
            // dimension sections.
            foreach (var question in QuestionSectionInformation.EnumerateQuestions(dimensionSections))
            {
                if (question.Dimension == referenceToSource)
                {
                    return question;
                }
            }

            var expectedParentWindow = GetWindowForDimension(referenceToSource, windowGroup);
            if(expectedParentWindow != null)
            {
                var upperMostWindow = expectedParentWindow;
                // Climbs to the highest ancestor while the window is not shown separately.
                // Example: a sub-unit S that is not shown separately, under a top window W,
                // resolves to W; if S is shown separately, S itself is used.
                while (upperMostWindow.SubUnitShownSeparate == false && upperMostWindow.ParentWindow != null)
                {
                    upperMostWindow = upperMostWindow.ParentWindow;
                }

                QuestionInformation firstQuestion = null;
                foreach (var question in QuestionSectionInformation.EnumerateQuestions(dimensionSections))
                {
                    // Next, a question matches when its dimension shares the CommonDescriptor and
                    // it targets that ancestor window. A breakout question wins, otherwise the
                    // first match.
                    if (question.Dimension != null &&
                        question.Dimension.CommonDescriptor == referenceToSource.CommonDescriptor &&
                        question.TargetWindows != null &&
                        question.TargetWindows[upperMostWindow.ID] != null)
                    {
                        if (question.IsDiffersBreakoutQuestion)
                        {
                            return question;
                        }
                        else
                        {
                            if (firstQuestion == null)
                            {
                                firstQuestion = question;
                            }
                        }
                    }
                }

                if (firstQuestion != null)
                {
                    return firstQuestion;
                }
            }

            // Dimensions are unlikely to be common dimensions, this is the last check just in case
            foreach (var question in QuestionSectionInformation.EnumerateQuestions(dimensionSections))
            {
                // The last resort is matching on DimensionID alone, ignoring the window.
                if (question.Dimension != null &&
                    question.Dimension.DimensionID == referenceToSource.DimensionID)
                {
                    return question;
                }
            }

            return null;
        }

        private static QuestionInformation FindLimitationSourceQuestion(
            Question referenceToSource,
            AWindowGroup windowGroup,
            List<QuestionSectionInformation> sections)
        {
            // Filter down to only the questions
            var matchingSections = sections.Where(x => (x.SectionType == QuestionSectionType.Questions ||
                                                        x.SectionType == QuestionSectionType.Grilles ||
                                                        x.SectionType == QuestionSectionType.Wrapping)).ToList();

            // Searches the question, grille and wrapping sections for the same Question object
            // first.
            foreach (var question in QuestionSectionInformation.EnumerateQuestions(matchingSections))
            {
                if (question.Question == referenceToSource)
                {
                    return question;
                }
            }

			QuestionGroup foundGroup;
			// foundGroup is non-null whenever a window is returned, which the BackendName
			// comparison below relies on.
			var expectedParentWindow = GetWindowForQuestion(referenceToSource, windowGroup, out foundGroup);
			if (expectedParentWindow != null)
            {
                var upperMostWindow = expectedParentWindow;
                while(upperMostWindow.SubUnitShownSeparate == false && upperMostWindow.ParentWindow != null)
                {
                    upperMostWindow = upperMostWindow.ParentWindow;
                }

                QuestionInformation firstQuestion = null;
                foreach (var question in QuestionSectionInformation.EnumerateQuestions(matchingSections.Where(x => x.SectionType == QuestionSectionType.Questions).ToList()))
                {
                    // Only common, window-common and window questions in the question sections are
                    // considered. They must share the CommonDescriptor and the group's BackendName
                    // and must target the ancestor window.
                    if (question.QuestionClass == QuestionClass.CommonQuestion || question.QuestionClass == QuestionClass.WindowCommonQuestion || question.QuestionClass == QuestionClass.WindowQuestion)
                    {
                        if (question.Question != null &&
                            question.Question.CommonDescriptor == referenceToSource.CommonDescriptor &&
                            question.QuestionGroup != null &&
                            question.QuestionGroup.BackendName == foundGroup.BackendName &&
                            question.TargetWindows != null &&
                            question.TargetWindows[upperMostWindow.ID] != null)
                        {
                            if (question.IsDiffersBreakoutQuestion)
                            {
                                return question;
                            }
                            else
                            {
                                if (firstQuestion == null)
                                {
                                    firstQuestion = question;
                                }
                            }
                        }
                    }
                }

                if (firstQuestion != null)
                {
                    return firstQuestion;
                }
            }

            // Grille-type questions are tried next, against the window whose grille app holds the
            // question, with no ancestor climb.
            expectedParentWindow = GetWindowForGrilleTypeQuestion(referenceToSource, windowGroup);
            if(expectedParentWindow != null)
            {
                QuestionInformation firstQuestion = null;
                foreach (var question in QuestionSectionInformation.EnumerateQuestions(matchingSections.Where(x => x.SectionType == QuestionSectionType.Grilles).ToList()))
                {
                    if (question.QuestionClass == QuestionClass.WindowGrilleTypeQuestion || question.QuestionClass == QuestionClass.CommonGrilleTypeQuestion)
                    {
                        if (question.Question != null &&
                            question.Question.CommonDescriptor == referenceToSource.CommonDescriptor &&
                            question.TargetWindows != null &&
                            question.TargetWindows[expectedParentWindow.ID] != null)
                        {
                            if (question.IsDiffersBreakoutQuestion)
                            {
                                return question;
                            }
                            else
                            {
                                if (firstQuestion == null)
                                {
                                    firstQuestion = question;
                                }
                            }
                        }
                    }
                }

                if (firstQuestion != null)
                {
                    return firstQuestion;
                }
            }

            // Questions are unlikely to be common questions, this is the last check just in case
            foreach (var question in QuestionSectionInformation.EnumerateQuestions(matchingSections))
            {
                // The final fallback matches on QuestionID across all three section types.
                if (question.Question != null &&
                    question.Question.QuestionID == referenceToSource.QuestionID)
                {
                    return question;
                }
            }

            return null;
		}

		public static void CalculateInitalQuestionMetrics(int brandID, int? productSelectionCount, List<BusinessLogic.QuestionSectionInformation> questionSections, bool includePreferences)
		{
			// Nothing is counted or recorded unless a performance recorder is set.
			if (ZALDETIA.CommonLibrary.PerformanceData.AddPerformanceDataStatic.AddPerformanceDataObject != null)
			{
				var calculatedMetrics = CountQuestions(questionSections);

				// The product-selection count is recorded only when the caller supplies it, and
				// the preference-match count only when includePreferences is true.
				if (productSelectionCount != null)
				{
                    ZALDETIA.CommonLibrary.PerformanceData.AddPerformanceDataStatic.AddPerformanceDataObject.InsertPerformanceOperationAverage(productSelectionCount.Value, OperationAverageType.ProductSelectionQuestionCount, true, ConfiguratorTypes.TK, true, brandID);
                }

                ZALDETIA.CommonLibrary.PerformanceData.AddPerformanceDataStatic.AddPerformanceDataObject.InsertPerformanceOperationAverage(calculatedMetrics.Unlocked, OperationAverageType.VisibleUnlockedQuestionCount, true, ConfiguratorTypes.TK, true, brandID);
                ZALDETIA.CommonLibrary.PerformanceData.AddPerformanceDataStatic.AddPerformanceDataObject.InsertPerformanceOperationAverage(calculatedMetrics.Defaulted, OperationAverageType.QuestionDefaultedByPK, true, ConfiguratorTypes.TK, true, brandID);

                if(includePreferences == true)
				{
                    ZALDETIA.CommonLibrary.PerformanceData.AddPerformanceDataStatic.AddPerformanceDataObject.InsertPerformanceOperationAverage(calculatedMetrics.MatchesPreference, OperationAverageType.QuestionsMatchPref, true, ConfiguratorTypes.TK, true, brandID);
                }

                ZALDETIA.CommonLibrary.PerformanceData.AddPerformanceDataStatic.AddPerformanceDataObject.InsertPerformanceOperationAverage(calculatedMetrics.UnAnswered, OperationAverageType.QuestionsUnanswered, true, ConfiguratorTypes.TK, true, brandID);
                ZALDETIA.CommonLibrary.PerformanceData.AddPerformanceDataStatic.AddPerformanceDataObject.InsertPerformanceOperationAverage(calculatedMetrics.Total, OperationAverageType.VisibleQuestionCount, true, ConfiguratorTypes.TK, true, brandID);
			}
		}

		/// <summary>
		/// Running totals for question metrics. Total counts every question; Unlocked equals
		/// MatchesPreference plus UnAnswered plus Defaulted. Merge adds each field.
		/// </summary>
		private class QuestionMetrics
		{
			public int Unlocked { get; set; }
			public int Total { get; set; }
			public int MatchesPreference { get; set; }
			public int UnAnswered { get; set; }
			public int Defaulted { get; set; }

			public void Merge(QuestionMetrics source)
			{
				this.Defaulted += source.Defaulted;
				this.Total += source.Total;
				this.MatchesPreference += source.MatchesPreference;
				this.UnAnswered += source.UnAnswered;
				this.Unlocked += source.Unlocked;
			}
		}

		/// <summary>
		/// Sums the metrics of every section.
		/// </summary>
		private static QuestionMetrics CountQuestions(List<BusinessLogic.QuestionSectionInformation> questionSections)
		{
			var newMetrics = new QuestionMetrics();
			foreach (var section in questionSections)
            {
				newMetrics.Merge(CountQuestions(section));
			}
			return newMetrics;
		}

		/// <summary>
		/// Counts all questions in the question sections and subsections to gather metrics.
		/// If a question is locked no metrics are gathered.
		/// </summary>
		/// <param name="SectionInfo">The gathered questions from a product assessment.</param>
		private static QuestionMetrics CountQuestions(BusinessLogic.QuestionSectionInformation SectionInfo)
		{
			QuestionMetrics sectionCount = new QuestionMetrics();

			if (SectionInfo.SubQuestions != null && SectionInfo.SubQuestions.Count > 0)
			{
				sectionCount.Merge(CountQuestions(SectionInfo.SubQuestions));
			}

			if (SectionInfo.SubSections != null && SectionInfo.SubSections.Count > 0)
			{
				sectionCount.Merge(CountQuestions(SectionInfo.SubSections));
			}

			return sectionCount;
		}

		/// <summary>
		/// Counts all of the questions returned and their subquestions.
		/// If a question is locked no metrics are gathered.
		/// </summary>
		/// <param name="questions"></param>
		private static QuestionMetrics CountQuestions(List<BusinessLogic.QuestionInformation> questions)
		{
			QuestionMetrics QCount = new QuestionMetrics();
			foreach (var currentQuestion in questions)
			{
				QCount.Total++;
				if (currentQuestion.IsLocked == false)
				{
					if (currentQuestion.MatchesPreference)
					{
						QCount.MatchesPreference++;
					}
					else if (currentQuestion.IsUnanswered())
					{
						QCount.UnAnswered++;
					}
					else
					{
						QCount.Defaulted++;
					}

					QCount.Unlocked++;
				}

				// Sub-questions are counted recursively even under a locked parent.
				if (currentQuestion.SubQuestions != null && currentQuestion.SubQuestions.Count > 0)
				{
					QCount.Merge(CountQuestions(currentQuestion.SubQuestions));
				}
			}

			return QCount;
		}
	}
}
