/*
 * Splits the window sets of a window group into mull window groups (wrap units), each built from
 * windows joined by mulls that do not split wrapping, and then carries IDs and settings over from
 * an earlier list. GenerateMullWindowGroups walks each window set's grid in order.
 * MullSplitsWrapping and the WrapUnitSeparately flag decide whether a window starts a new group,
 * joins the current group or joins an earlier group below it. When joints or separately wrapped
 * windows are present, it first calls itself to build an alternative list that treats them as
 * splits, and keeps that list in m_oMWGListIfListenToWrapSeparately. It then applies wrap
 * preferences, syncs with the old list, runs the optional second pass and child syncs, and sets
 * discounts, drawing IDs and positions. The sync helpers pair old and new groups by index or by
 * shared window IDs; the debug helpers only tally mull orientations and types for verbose logging.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using WeltaRia.Data;
using System.Linq;

namespace WeltaRia
{
    public partial class WindowGroup : AWindowGroup
    {
        #region Methods

        /// <summary>
        /// Rebuilds mullwindowgroup from windowSets. With LookAtWrapUnitSeparately true, joints and
        /// WrapUnitSeparately windows start new groups. With CreatingAlternativeMWGL true the call
        /// builds a list only for adoption: it skips wrap preferences, question tracking, the
        /// second pass, drawing IDs and the generated event, and syncs only from
        /// AlternativeOldMullWindowGroups. It reads and writes the shared fields mullwindowgroup,
        /// m_oMWGListIfListenToWrapSeparately and m_iWrapPrefsUsed, so a nested call leaves them
        /// changed for its caller.
        /// </summary>
        private void GenerateMullWindowGroups(bool LookAtWrapUnitSeparately, bool CreatingAlternativeMWGL = false, MullWindowGroupList AlternativeOldMullWindowGroups = null)
        {
            // Reset before ApplyWrapPreferences updates it through its ref parameter; a nested
            // alternative call resets it too, but that call never applies preferences.
            m_iWrapPrefsUsed = 0;
            // These only feed the verbose log; each stays null when there is no list to count, and
            // a null int? prints as an empty string.
            int? debugNumMWGsBeforeGenMWGsCall = null, debugNumMWGsAfterGenMWGsCall = null;
            // Maps orientation to type to a count of distinct mulls; it is filled only under
            // VerboseDebugging.
            Dictionary<MullOrientations, Dictionary<MullTypes, int>> mullCombos = new Dictionary<MullOrientations, Dictionary<MullTypes, int>>();

            // Both exits, the early return for empty sets and the end of the method, call
            // EndDebugTrace to close this trace.
            WindowClassLibTraceHelper.AddDebugTrace(this, "WindowGroup GenerateMullWindowGroups");

            // Stays true only if IsWindowSetEmpty holds for every set; the loop stops at the first
            // set with content.
            bool anywindowsetsareempty = true;
            foreach (AWindowset ws in windowSets)
            {
                if (!IsWindowSetEmpty(ws))
                {
                    anywindowsetsareempty = false;
                    break;
                }
            }
            // With nothing to group, callers still get a non-null list; an existing list is kept
            // unchanged, and no sync, discount or event step runs.
            if (anywindowsetsareempty)
            {
                if (mullwindowgroup == null)
                    mullwindowgroup = new MullWindowGroupList();
                WindowClassLibTraceHelper.EndDebugTrace(this);
                return;
            }

            // Taken before the nested call below replaces mullwindowgroup, so it reports the count
            // left by the previous generate.
            if (this.mullwindowgroup != null) debugNumMWGsBeforeGenMWGsCall = mullwindowgroup.Count;
            // Tallies come from the mulls as they are before grouping, so they do not depend on
            // the groups built here.
            if (base.VerboseDebugging)
                BuildUniqueDictionarysOfMullTypesAndOrientations(mullCombos);

            // winNum counts window sets so only set 0 takes the seeding branch; linenum numbers
            // new groups 1, 2, 3 in creation order; FirstGroupOfSet is never set back to true, so
            // only the first window of the first set seeds a group through it.
            int winNum = 0;
            int winNumOfSet;
            int linenum = 1;
            bool FirstGroupOfSet = true;
            // Set again after the nested call below, because that call sets it to true for itself.
            m_bLookAtWrapUnitSeparatelyForLastGenerate = LookAtWrapUnitSeparately;
            
            // The list whose IDs and settings the new groups adopt; it must be captured here,
            // before the nested call overwrites the mullwindowgroup field.
            MullWindowGroupList OldMullWindowGroups = null;
            // An alternative build syncs only from the list it was handed; a primary build syncs
            // from its own previous list when there is one.
            if (CreatingAlternativeMWGL && AlternativeOldMullWindowGroups != null)
            {
                OldMullWindowGroups = AlternativeOldMullWindowGroups;
            }
            else
            {
                // CAD doesn't call this function for this instance, but needs the Mull Window Group List and doesn't
                // want to clear out it's alternative since that one might be in use to try to cascade MWG changes
                // into the next instance of MWGL instances.
                if (!CreatingAlternativeMWGL && mullwindowgroup != null)
                    OldMullWindowGroups = mullwindowgroup;
            }

            // True when this call already ran the nested alternative build; that build's list then
            // becomes the fallback old list and ModifyHMulls is not run again here.
            bool genNewMulWindowGroupsWithNextPass = false;
            
            // Only a non-separate call builds the alternative list, and the nested call passes
            // true, so the recursion is one level deep.
            if (!LookAtWrapUnitSeparately)
            {
                // Debugged in Fix 4342
                // Changed this to look at m_oOriginalMWGsDuringBrandChange is the case where we are converting (we do NOT need to hit the db to do this).
                // This makes it so we can adopt joints in the event the user needs to convert mulls yet we didn't want to preserve IDs, etc. Adoption is based
                // on the MWGs window length and width.
                if (m_oMWGListIfListenToWrapSeparately != null)
                {
                    // Rebuilds the separate-wrap list adopting from the stored one, then stores
                    // the fresh result; mullwindowgroup holds that result until it is replaced by
                    // a new list further down.
                    GenerateMullWindowGroups(true, true, m_oMWGListIfListenToWrapSeparately);
                    m_oMWGListIfListenToWrapSeparately = mullwindowgroup;
                    genNewMulWindowGroupsWithNextPass = true;
                }
                else
                {
                    // With no stored separate-wrap list, the nested pass runs only if some mull or
                    // window would group differently when looked at separately; it adopts from the
                    // previous list or, failing that, the brand-change originals, either of which
                    // may be null.
                    if (AnyFieldOrWrapSeparate())
                    {
                        GenerateMullWindowGroups(true, true, mullwindowgroup ?? m_oOriginalMWGsDuringBrandChange);
                        m_oMWGListIfListenToWrapSeparately = mullwindowgroup;
                        genNewMulWindowGroupsWithNextPass = true;
                    }
                }
            }

            // Fallback order when no previous list was captured: the nested pass's list, then the
            // brand-change originals; hasOldMWGs then decides whether SyncMullGroups runs.
            bool hasOldMWGs = false;
            if (OldMullWindowGroups == null)
            {
                if (genNewMulWindowGroupsWithNextPass)
                {
                    OldMullWindowGroups = m_oMWGListIfListenToWrapSeparately;
                }
                else if (m_oOriginalMWGsDuringBrandChange != null)
                {
                    OldMullWindowGroups = m_oOriginalMWGsDuringBrandChange;
                }
            }
            hasOldMWGs = OldMullWindowGroups != null;

            // When the nested pass ran, ModifyHMulls was already offered inside it with true, so
            // it is not run a second time here with false.
            if (!genNewMulWindowGroupsWithNextPass)
            {
                // Fix 4000: The height and width of windows would change during the MWG generation.
                // Thus, we want to go through the mull list and ensure we account for this.
                if (AllWindowsHaveHeightAndWidth())
                {
                    ModifyHMulls(LookAtWrapUnitSeparately);
                }
            }
                      
            // The group currently being extended; the first set seeds it, and later sets fall back
            // to it when neither a found group nor a new group takes a window.
            AMullWindowGroup mullwindowgrp = null;
            // A fresh list, so groups from the previous generate live on only through
            // OldMullWindowGroups.
            mullwindowgroup = new MullWindowGroupList();
            m_bLookAtWrapUnitSeparatelyForLastGenerate = LookAtWrapUnitSeparately;

            // Custom mull units or a non-original start-Y calculation hand grouping to
            // GenerateMullWindowGroupsCustom; the loop below handles only the original layout.
            if (HasCustomMullUnits() || CalculateStartYsVersion != CalculateStartYsVersions.Original)
            {
                GenerateMullWindowGroupsCustom(LookAtWrapUnitSeparately);
            }
            else
            {
                // Windows are visited set by set in WindowsGrid order, and that order decides
                // which group is current when a window falls back to it.
                foreach (AWindowset ws in windowSets)
                {
                    ws.ParentCommon.Clear();
                    ws.ParentWrapping.Clear();

                    // The first set only grows groups left to right: a window starts a group or
                    // joins the current one, never an earlier group.
                    if (winNum == 0)
                    {
                        winNumOfSet = 0;
                        foreach (AWindow win in ws.WindowsGrid.Windows)
                        {

                            // The first window of the first set seeds group 1 and fixes its StartX
                            // and StartY.
                            if (winNumOfSet == 0)
                            {
                                if (FirstGroupOfSet)
                                {
                                    // Calculates width/height/etc of mullwindowgroup.  Also retrieves DLLs associated with mullwindowgroup and others accordingly.
                                    mullwindowgrp = (AMullWindowGroup)this.odataaccess.GetMullWindowGroup(win.WrapID, win.WID, ws.WSID);
                                    mullwindowgrp.LineNumber = linenum;
                                    // Every group takes the window group's rotation angle when it
                                    // is created.
                                    mullwindowgrp.CommonDLL.RotationAngle = this.RotationAngle;
                                    linenum++;
                                    this.mullwindowgroup.Add(mullwindowgrp);
                                    FirstGroupOfSet = false;
                                }
                                // Each placed window is added to the group's Windows, and its set
                                // to the group's DLL window-set lists.
                                mullwindowgrp.Windows.Add(win);
                                mullwindowgrp.WrappingDLL.WindowSets.Add(ws);
                                mullwindowgrp.CommonDLL.WindowSets.Add(ws);
                                // Start is the first window's top-left; End is overwritten by each
                                // window added, so it ends as the far corner of the last window
                                // added, e.g. a window at StartX 48 with Width 36 gives EndX 84.
                                mullwindowgrp.StartX = win.StartX;
                                mullwindowgrp.StartY = win.StartY;
                                mullwindowgrp.EndX = win.StartX + win.Width;
                                mullwindowgrp.EndY = win.StartY + win.Height;
                            }
                            else if (win.LeftMull != null)
                            {
                                // A splitting left mull (any type but Horizontal or Vertical, or a
                                // Joint when looking separately) or a separately wrapped window in
                                // a separate pass ends the current group.
                                if (MullSplitsWrapping(win.LeftMull, LookAtWrapUnitSeparately) || (win.WrapUnitSeparately && LookAtWrapUnitSeparately))
                                {
                                    // starts new mullwindowgroup
                                    mullwindowgrp = (AMullWindowGroup)this.odataaccess.GetMullWindowGroup(win.WrapID, win.WID, ws.WSID);
                                    mullwindowgrp.LineNumber = linenum;
                                    mullwindowgrp.CommonDLL.RotationAngle = this.RotationAngle;
                                    linenum++;
                                    this.mullwindowgroup.Add(mullwindowgrp);
                                    mullwindowgrp.Windows.Add(win);
                                    mullwindowgrp.WrappingDLL.WindowSets.Add(ws);
                                    mullwindowgrp.CommonDLL.WindowSets.Add(ws);
                                    mullwindowgrp.StartX = win.StartX;
                                    mullwindowgrp.StartY = win.StartY;
                                    mullwindowgrp.EndX = win.StartX + win.Width;
                                    mullwindowgrp.EndY = win.StartY + win.Height;
                                }
                                else
                                {
                                    // A non-splitting left mull joins the window to the current
                                    // group and becomes one of its mulls.
                                    mullwindowgrp.Windows.Add(win);
                                    mullwindowgrp.CommonDLL.WindowSets.Add(ws);
                                    mullwindowgrp.EndX = win.StartX + win.Width;
                                    mullwindowgrp.EndY = win.StartY + win.Height;
                                    mullwindowgrp.Mulls.Add(win.LeftMull);
                                }
                            }
                            else
                            {
                                // A later window with no left mull joins the current group and
                                // adds no mull.
                                mullwindowgrp.Windows.Add(win);
                                mullwindowgrp.WrappingDLL.WindowSets.Add(ws);
                                mullwindowgrp.CommonDLL.WindowSets.Add(ws);
                                mullwindowgrp.EndX = win.StartX + win.Width;
                                mullwindowgrp.EndY = win.StartY + win.Height;
                            }
                            winNumOfSet++;
                        }
                    }
                    else
                    {
                        // Later sets can attach a window to an earlier group lying below it, so a
                        // group can span sets vertically.
                        winNumOfSet = 0;
                        foreach (AWindow win in ws.WindowsGrid.Windows)
                        {
                            if (win.LeftMull != null)
                            {
                                // The left mull does not split: the window belongs with its left
                                // neighbour unless a non-splitting bottom mull ties it to a group
                                // below.
                                if (!MullSplitsWrapping(win.LeftMull, LookAtWrapUnitSeparately) && !(win.WrapUnitSeparately && LookAtWrapUnitSeparately))
                                {
                                    bool sharesFieldUnitBelow = false;
                                    // The bottom mull counts as shared only if it too does not
                                    // split and the window is not wrapped separately in this pass.
                                    if (win.BottomMull != null)
                                    {
                                        if (!MullSplitsWrapping(win.BottomMull, LookAtWrapUnitSeparately) && !(win.WrapUnitSeparately && LookAtWrapUnitSeparately))
                                        {
                                            sharesFieldUnitBelow = true;
                                        }
                                    }

                                    if (sharesFieldUnitBelow)
                                    {
                                        // Look for an existing field unit that this window can be added to
                                        AMullWindowGroup foundwindowgroup = null;
                                        // Searches from the newest group back, so the most
                                        // recently created group that WindowFits accepts wins.
                                        for (int i = mullwindowgroup.Count - 1; i > -1; i--)
                                        {
                                            AMullWindowGroup fw = mullwindowgroup[i];
                                            // WindowFits decides whether the window can join that
                                            // group; the first hit ends the search.
                                            if (WindowFits(fw, win))
                                            {
                                                foundwindowgroup = fw;
                                                break;
                                            }
                                        }

                                        // Found a field unit to add the window to OR didn't find a field unit to add it to
                                        if (foundwindowgroup != null)
                                        {
                                            foundwindowgroup.Windows.Add(win);
                                            foundwindowgroup.WrappingDLL.WindowSets.Add(ws);
                                            foundwindowgroup.CommonDLL.WindowSets.Add(ws);
                                            foundwindowgroup.EndX = win.StartX + win.Width;
                                            foundwindowgroup.EndY = win.StartY + win.Height;
                                            foundwindowgroup.Mulls.Add(win.LeftMull);
                                            // A window may have several bottom mulls; each one is
                                            // added to the group at most once.
                                            foreach (Mull bottomMull in win.BottomMulls)
                                            {
                                                if (!foundwindowgroup.Mulls.Contains(bottomMull))  // needed for staggered mulls
                                                    foundwindowgroup.Mulls.Add(bottomMull);
                                            }
                                        }
                                        else
                                        {
                                            // No fitting group below, so the window falls back to
                                            // the current group and keeps its left-mull link.
                                            mullwindowgrp.Windows.Add(win);
                                            mullwindowgrp.WrappingDLL.WindowSets.Add(ws);
                                            mullwindowgrp.CommonDLL.WindowSets.Add(ws);
                                            mullwindowgrp.EndX = win.StartX + win.Width;
                                            mullwindowgrp.EndY = win.StartY + win.Height;
                                            mullwindowgrp.Mulls.Add(win.LeftMull);
                                        }
                                    }
                                    else
                                    {
                                        // just add this window to the one we were working with.
                                        mullwindowgrp.Windows.Add(win);
                                        mullwindowgrp.EndX = win.StartX + win.Width;
                                        mullwindowgrp.EndY = win.StartY + win.Height;
                                        mullwindowgrp.Mulls.Add(win.LeftMull);
                                    }
                                }
                                else
                                {
                                    // The left mull splits, so the current group is ruled out;
                                    // only a group below, reached through a non-splitting bottom
                                    // mull, can take the window.
                                    bool sharesFieldUnitBelow = false;
                                    if (win.BottomMull != null)
                                    {
                                        if (!MullSplitsWrapping(win.BottomMull, LookAtWrapUnitSeparately) && !(win.WrapUnitSeparately && LookAtWrapUnitSeparately))
                                        {
                                            sharesFieldUnitBelow = true;
                                        }
                                    }

                                    AMullWindowGroup foundwindowgroup = null;
                                    if (sharesFieldUnitBelow)
                                    {
                                        for (int i = mullwindowgroup.Count - 1; i > -1; i--)
                                        {
                                            AMullWindowGroup fw = mullwindowgroup[i];
                                            if (WindowFits(fw, win))
                                            {
                                                foundwindowgroup = fw;
                                                break;
                                            }
                                        }
                                    }

                                    // When no group below fits, the window starts a new group,
                                    // since its left mull splits it from the group being built.
                                    if (foundwindowgroup != null)
                                    {
                                        // The left mull is not recorded, because it separates this
                                        // window from the group on its left.
                                        foundwindowgroup.Windows.Add(win);
                                        foundwindowgroup.WrappingDLL.WindowSets.Add(ws);
                                        foundwindowgroup.CommonDLL.WindowSets.Add(ws);
                                        foundwindowgroup.EndX = win.StartX + win.Width;
                                        foundwindowgroup.EndY = win.StartY + win.Height;
                                        foreach (Mull m in win.BottomMulls)
                                        {
                                            if (!foundwindowgroup.Mulls.Contains(m))
                                                foundwindowgroup.Mulls.Add(m);
                                        }
                                    }
                                    else
                                    {
                                        // starts new mullwindowgroup
                                        mullwindowgrp = (AMullWindowGroup)this.odataaccess.GetMullWindowGroup(win.WrapID, win.WID, ws.WSID);
                                        mullwindowgrp.LineNumber = linenum;
                                        mullwindowgrp.CommonDLL.RotationAngle = this.RotationAngle;
                                        linenum++;
                                        this.mullwindowgroup.Add(mullwindowgrp);
                                        mullwindowgrp.Windows.Add(win);
                                        mullwindowgrp.WrappingDLL.WindowSets.Add(ws);
                                        mullwindowgrp.CommonDLL.WindowSets.Add(ws);
                                        mullwindowgrp.StartX = win.StartX;
                                        mullwindowgrp.StartY = win.StartY;
                                        mullwindowgrp.EndX = win.StartX + win.Width;
                                        mullwindowgrp.EndY = win.StartY + win.Height;
                                    }
                                }
                            }
                            else
                            {
                                // No left mull: a non-splitting bottom mull ties the window to a
                                // group below; otherwise the window starts its own group.
                                if (win.BottomMull != null && !MullSplitsWrapping(win.BottomMull, LookAtWrapUnitSeparately) && !(win.WrapUnitSeparately && LookAtWrapUnitSeparately))
                                {
                                    AMullWindowGroup foundwindowgroup = null;
                                    for (int i = mullwindowgroup.Count - 1; i > -1; i--)
                                    {
                                        AMullWindowGroup fw = mullwindowgroup[i];
                                        if (WindowFits(fw, win))
                                        {
                                            foundwindowgroup = fw;
                                            break;
                                        }
                                    }

                                    if (foundwindowgroup != null)
                                    {
                                        foundwindowgroup.Windows.Add(win);
                                        foundwindowgroup.WrappingDLL.WindowSets.Add(ws);
                                        foundwindowgroup.CommonDLL.WindowSets.Add(ws);
                                        foundwindowgroup.EndX = win.StartX + win.Width;
                                        foundwindowgroup.EndY = win.StartY + win.Height;
                                        foreach (Mull m in win.BottomMulls)
                                        {
                                            if (!foundwindowgroup.Mulls.Contains(m))
                                                foundwindowgroup.Mulls.Add(m);
                                        }
                                    }
                                    else
                                    {
                                        // Without a fitting group below, the window joins the
                                        // current group, and its bottom mull is recorded there
                                        // once.
                                        mullwindowgrp.Windows.Add(win);
                                        mullwindowgrp.WrappingDLL.WindowSets.Add(ws);
                                        mullwindowgrp.CommonDLL.WindowSets.Add(ws);
                                        mullwindowgrp.EndX = win.StartX + win.Width;
                                        mullwindowgrp.EndY = win.StartY + win.Height;
                                        if (win.BottomMull != null)
                                        {
                                            if (!mullwindowgrp.Mulls.Contains(win.BottomMull))
                                                mullwindowgrp.Mulls.Add(win.BottomMull);
                                        }
                                    }
                                }
                                else
                                {
                                    // starts new mullwindowgroup
                                    mullwindowgrp = (AMullWindowGroup)this.odataaccess.GetMullWindowGroup(win.WrapID, win.WID, ws.WSID);
                                    mullwindowgrp.LineNumber = linenum;
                                    mullwindowgrp.CommonDLL.RotationAngle = this.RotationAngle;
                                    linenum++;
                                    this.mullwindowgroup.Add(mullwindowgrp);
                                    mullwindowgrp.Windows.Add(win);
                                    mullwindowgrp.WrappingDLL.WindowSets.Add(ws);
                                    mullwindowgrp.CommonDLL.WindowSets.Add(ws);
                                    mullwindowgrp.StartX = win.StartX;
                                    mullwindowgrp.StartY = win.StartY;
                                    mullwindowgrp.EndX = win.StartX + win.Width;
                                    mullwindowgrp.EndY = win.StartY + win.Height;
                                }
                            }
                        }
                    }
                    winNum++;
                }
            }

            // Counted before syncing and the second pass, so the log shows the first-pass result.
            if (this.mullwindowgroup != null) debugNumMWGsAfterGenMWGsCall = mullwindowgroup.Count;

            if (base.VerboseDebugging && WriteVerboseDebugMessage != null)
            {
                // THIS WILL ONLY PRINT OUT UNIQUE MULL OBJECTS (NOT ALL MULLS ON WINDOW GROUP BASED ON IF CALLING WindowSet.Mulls)
                System.Text.StringBuilder logMessage = new System.Text.StringBuilder("GenerateMullWindowGroups information:" + System.Environment.NewLine);
                {
                    logMessage.AppendLine("     LookAtWrapUnitSeparately param: " + LookAtWrapUnitSeparately.ToString());
                    logMessage.AppendLine("     CreatingAlternativeMWGL param: " + CreatingAlternativeMWGL.ToString());
                    logMessage.AppendLine("     Initial mullwindowgroup count: " + debugNumMWGsBeforeGenMWGsCall.ToString());
                    logMessage.AppendLine("     Final mullwindowgroup count: " + debugNumMWGsAfterGenMWGsCall.ToString());

                    TallyAndBuildMullTypeAndOrientationDebugInfo(mullCombos, logMessage);
                    WriteVerboseDebugMessage(logMessage.ToString());
                }
            }


            // Each group gets its parent link; only primary builds initialise wrapping data and
            // apply wrap preferences, which track their use in m_iWrapPrefsUsed.
            foreach (AMullWindowGroup mwg in this.mullwindowgroup)
            {
                mwg.ParentWindowGroup = this;
                if (!CreatingAlternativeMWGL)
                {
                    mwg.WrappingDLL.Initialize();
                    odataaccess.ApplyWrapPreferences(mwg, ref m_iWrapPrefsUsed);
                }
            }

            // Check the MWGList for the 'WindowGroup' / Parent Wrap Unit that we are now dealing with and apply existing 'wrapping' props for the fields that are the same
            // using the Child Wrap Units ID (which should also be the asoscitated MullWindowGroupList item's ID)
            if (hasOldMWGs == true)
            {
                // A primary build passes true to SyncMullGroups; an alternative build passes
                // false, which is also what the two-argument overload passes.
                if(CreatingAlternativeMWGL == true)
                    SyncMullGroups(OldMullWindowGroups, this.mullwindowgroup, false);
                else
                    SyncMullGroups(OldMullWindowGroups, this.mullwindowgroup, true);
            }

            // Each window's DeleteGlassFlag is false only while TrackQuestionChange runs for its
            // group, then set to true regardless of its earlier value.
            if (!CreatingAlternativeMWGL)
            {
                /* Here we do the framing calculations for the all the Child Wrap Units for the Parent Wrap Unit we are dealing with now ... */
                foreach (AMullWindowGroup mullGroup in this.mullwindowgroup)
                {
                    foreach (AWindow win in mullGroup.Windows)
                    {
                        win.DeleteGlassFlag = false;
                    }
                    mullGroup.WrappingDLL.TrackQuestionChange();
                    foreach (AWindow win in mullGroup.Windows)
                    {
                        win.DeleteGlassFlag = true;
                    }
                }
            }
            // end questions logic

            if (m_oParadigmPlusAppConfig.RunSecondPassForMullingGroups && !CreatingAlternativeMWGL)
            {
                // Runs only for primary builds whose config enables it; the child syncs after it
                // copy IDs and settings onto the children it produced.
                this.GenerateMullWindowGroupsSecondPass();

                // Sync child mulling units instances (middle level of abstract heirarchy representation)
                if (OldMullWindowGroups != null)
                {
                    /* this.GenerateMullWindowGroupsSecondPass() may cause some lower level objects to not get the correct properities so doing additional sync here */
                    if (OldMullWindowGroups.Count != this.mullwindowgroup.Count)
                    {
                        // Pools the old children of every old group, so a new child can adopt one
                        // that came from a different parent.
                        MullWindowGroupList AllOldChildren = GetAllChildrenMullingGroups(OldMullWindowGroups);

                        foreach (AMullWindowGroup newWrapUnit in this.mullwindowgroup)
                        {
                            // Once every old child has been adopted the pool is empty, and the
                            // remaining new children keep their own IDs.
                            if (AllOldChildren.Count > 0)
                            {
                                SyncChildMullingGroupsFromList(ref AllOldChildren, newWrapUnit);
                            }
                        }
                    }
                    else
                    {
                        // Instances of the list are same size
                        int oldMWGI = 0;

                        // iterator through old list
                        foreach (AMullWindowGroup groupOld in OldMullWindowGroups)
                        {
                            // Old group n is paired with new group n; equal counts keep the index
                            // in range.
                            AMullWindowGroup groupNew = this.mullwindowgroup[oldMWGI];

                            // Update child middle level objects and for each those child window level objects (two calls)
                            SyncChildMullingGroups(groupOld, groupNew);

                            oldMWGI++;
                        }
                    }
                }
            }

            foreach (AMullWindowGroup mullGroup in this.mullwindowgroup)
            {
                // Discounts are set for every group, in alternative builds as well.
                this.SetDiscounts(mullGroup);
            }

            if (!CreatingAlternativeMWGL)
            {
                // DrawingReferenceID restarts at 0 in each group and follows the order windows
                // were added, e.g. 0, 1, 2 for a three-window group.
                foreach (AMullWindowGroup mullGroup in this.mullwindowgroup)
                {
                    int i = 0;
                    foreach (AWindow win in mullGroup.Windows)
                    {
                        win.DrawingReferenceID = i++;
                    }
                }
            }

            // Positions are computed for every list, alternative or not, after all syncs, so they
            // reflect the final groups.
            this.CalculateMullWindowGroupXY(this.mullwindowgroup);

            if (!CreatingAlternativeMWGL)
            {
                // A primary separate pass stores its list so that a later non-separate generate
                // passes it as the old list to its nested pass.
                if (LookAtWrapUnitSeparately)
                    m_oMWGListIfListenToWrapSeparately = this.mullwindowgroup;

                // Raised only for primary builds, once the groups are complete.
                base.OnMullGroupsGenerated();
            }
            WindowClassLibTraceHelper.EndDebugTrace(this);
        }

        /// <summary>
        /// Fills mullCombos with how many distinct mulls exist per orientation and type. Mulls are
        /// gathered from the window group, each window set and each window; the HashSet keeps one
        /// entry per mull under Mull's equality, so a mull reachable from several places is counted
        /// once.
        /// </summary>
        private void BuildUniqueDictionarysOfMullTypesAndOrientations(Dictionary<MullOrientations, Dictionary<MullTypes, int>> mullCombos)
        {
            HashSet<Mull> uniqueMulls = new HashSet<Mull>();
            foreach (Mull m in this.mulls)
            {
                uniqueMulls.Add(m);
            }
            foreach (AWindowset ws in this.WindowSets)
            {
                // collect unique mulls for this window group without double counting AdditionalMullIsWrapSeparately/AdditionalMullIsDependant mulls
                // via ws.LeftMulls/ws.RightMulls/ws.TopMulls/ws.BottomMulls
                foreach (Mull m in ws.LeftMulls)
                {
                    uniqueMulls.Add(m);
                }
                foreach (Mull m in ws.RightMulls)
                {
                    uniqueMulls.Add(m);
                }
                foreach (Mull m in ws.TopMulls)
                {
                    uniqueMulls.Add(m);
                }
                foreach (Mull m in ws.BottomMulls)
                {
                    uniqueMulls.Add(m);
                }

                foreach (Mull m in ws.mulls)
                {
                    uniqueMulls.Add(m);
                }

                foreach (AWindow win in ws.Windows)
                {
                    // Repeat loops on windows
                    foreach (Mull m in win.LeftMulls)
                    {
                        uniqueMulls.Add(m);
                    }
                    foreach (Mull m in win.RightMulls)
                    {
                        uniqueMulls.Add(m);
                    }
                    foreach (Mull m in win.TopMulls)
                    {
                        uniqueMulls.Add(m);
                    }
                    foreach (Mull m in win.BottomMulls)
                    {
                        uniqueMulls.Add(m);
                    }
                }
            }

            foreach (Mull m in uniqueMulls)
            {
                // Creates the inner dictionary the first time an orientation is seen, then counts
                // from 1; e.g. three distinct vertical mulls of one type end as a count of 3.
                if (mullCombos.ContainsKey(m.MullOrientation))
                {
                    if (mullCombos[m.MullOrientation].ContainsKey(m.MullType))
                    {
                        mullCombos[m.MullOrientation][m.MullType]++;
                    }
                    else
                    {
                        mullCombos[m.MullOrientation].Add(m.MullType, 1);
                    }
                }
                else
                {
                    mullCombos.Add(m.MullOrientation, new Dictionary<MullTypes, int>());
                    mullCombos[m.MullOrientation].Add(m.MullType, 1);
                }
            }
        }

        /// <summary>
        /// Appends one heading line per orientation and one indented count line per type, in the
        /// dictionaries' enumeration order; with an empty mullCombos only the tally heading is
        /// written.
        /// </summary>
        private void TallyAndBuildMullTypeAndOrientationDebugInfo(Dictionary<MullOrientations, Dictionary<MullTypes, int>> mullCombos, System.Text.StringBuilder debugBuilder)
        {
            // Tally mull orientations and types
            debugBuilder.AppendLine("     Mull Combo Tallies:");
            foreach (KeyValuePair<MullOrientations, Dictionary<MullTypes, int>> pair in mullCombos)
            {
                debugBuilder.AppendLine(DEBUG_SPACER + pair.Key.ToString() + " mulls:");
                foreach (KeyValuePair<MullTypes, int> subpair in pair.Value)
                {
                    debugBuilder.AppendLine("          " + subpair.Value.ToString() + " " + subpair.Key.ToString());
                }
            }
        }

        /// <summary>
        /// Reports whether a separate-wrap pass could group anything differently: true for a mull
        /// that splits only when looking separately, which with the base MullSplitsWrapping is a
        /// Joint, or for any window marked WrapUnitSeparately. It returns at the first match.
        /// </summary>
        private bool AnyFieldOrWrapSeparate()
        {
            // Look at top level mulls (mulls that have no window association)
            foreach (Mull m in mulls)
            {

                if (MullSplitsWrapping(m, true) && !MullSplitsWrapping(m, false))
                {
                    return true;
                }
            }

            // Window-set and window levels are checked only when WSMullsInWindowGroup is false;
            // otherwise top-level mulls alone decide.
            if (!WSMullsInWindowGroup)
            {
                // Look at child levels (window set level mulls and window level mulls)
                foreach (AWindowset ws in windowSets)
                {
                    foreach (Mull m in ws.mulls)
                    {
                        if (MullSplitsWrapping(m, true) && !MullSplitsWrapping(m, false))
                        {
                            return true;
                        }
                    }

                    foreach (AWindow win in ws.Windows)
                    {
                        if (win.WrapUnitSeparately)
                        {
                            return true;
                        }
                    }
                }
            }

            return false;
        }

        /// <summary>
        /// Decides whether a mull ends a wrap unit. A null mull or any type other than Horizontal,
        /// Vertical or Joint splits; Horizontal and Vertical never split; a Joint splits only when
        /// LookAtWrapUnitSeparately is true. An override changes every grouping decision above and
        /// the result of AnyFieldOrWrapSeparate.
        /// </summary>
        protected virtual bool MullSplitsWrapping(Mull mull, bool LookAtWrapUnitSeparately)
        {
            bool ret = true;
            if (mull != null)
            {
                switch (mull.MullType)
                {
                    case MullTypes.Horizontal:
                    case MullTypes.Vertical:
                        ret = false;
                        break;

                    case MullTypes.Joint:
                        ret = LookAtWrapUnitSeparately;
                        break;
                }
            }

            return ret;
        }

        /// <summary>
        /// This function relies on all old MWGs having at least one window existing in multiple new child MWG instances.
        /// </summary>
        private void SyncChildMullingGroupsFromList(ref MullWindowGroupList AllOldChildren, AMullWindowGroup NewGroup)
        {
            // Each new child adopts the first old child in the pool that holds any of its windows,
            // looked up by window ID: its ID and a copy of its AdditionalLinesIDs are taken and
            // SyncMullGroup runs. A new child with no match keeps its own ID.
            foreach (AMullWindowGroup newChildGrp in NewGroup.Children)
            {
                AMullWindowGroup childGrp = null;

                // Both the pool loop and the window loop stop at the first match, so pool order
                // decides ties.
                for (int ix = 0; ix < AllOldChildren.Count; ix++)
                {
                    foreach (AWindow win in newChildGrp.Windows)
                    {
                        if (AllOldChildren[ix].Windows[win.ID] != null)
                        {
                            childGrp = AllOldChildren[ix];
                            break;
                        }
                    }

                    if (childGrp != null)
                        break;
                }

                // Remove the old group from the list to it can't be re-adopted by other new child instances
                if (childGrp != null)
                {
                    // Removing the match also shrinks the pool whose count the caller checks
                    // before each call.
                    AllOldChildren.Remove(childGrp);

                    newChildGrp.ID = childGrp.ID;
                    // The ArrayList is cloned so the new group's list can change without changing
                    // the old group's.
                    newChildGrp.CommonDLL.AdditionalLinesIDs = (ArrayList)childGrp.CommonDLL.AdditionalLinesIDs.Clone();

                    SyncMullGroup(childGrp, newChildGrp, false);
                }
            }
        }

        /// <summary>
        /// Flattens the direct children of every group into one new list, in parent order;
        /// grandchildren are not included.
        /// </summary>
        private MullWindowGroupList GetAllChildrenMullingGroups(MullWindowGroupList ParentsMullWindowGroups)
        {
            MullWindowGroupList AllChildren = new MullWindowGroupList();

            foreach (AMullWindowGroup Wgroup in ParentsMullWindowGroups)
            {
                foreach (AMullWindowGroup child in Wgroup.Children)
                {
                    AllChildren.Add(child);
                }
            }

            return AllChildren;
        }

        private void SyncChildMullingGroups(AMullWindowGroup oldGroup, AMullWindowGroup newGroup)
        {
            // Number of child objects not equal ...
            // Iterate through this and sync where it can in this case.
            if (oldGroup.Children.Count != newGroup.Children.Count)
            {
                int lowerBounds_ChildrenGrpsOldIndex = 0;

                // New tops the old
                foreach (AMullWindowGroup newChildGrp in newGroup.Children)
                {
                    // Fix 4295: IndexOutOfRangeException in WindowGroup.SyncChildMullingGroups
                    // Grab match if available
                    if (oldGroup.Children.Count > lowerBounds_ChildrenGrpsOldIndex)
                    {
                        AMullWindowGroup oldChildGrp = oldGroup.Children[lowerBounds_ChildrenGrpsOldIndex];

                        // The ID and AdditionalLinesIDs are adopted unless
                        // DoNotSyncMWGsWithMullsAndWithoutMulls is set and the window IDs differ;
                        // SyncMullGroup runs in either case.
                        if (m_oParadigmPlusAppConfig == null || m_oParadigmPlusAppConfig.DoNotSyncMWGsWithMullsAndWithoutMulls == false || HaveIdenticalWindowIDs(newChildGrp, oldChildGrp) == true)
                        {
                            newChildGrp.ID = oldChildGrp.ID;
                            newChildGrp.CommonDLL.AdditionalLinesIDs = (ArrayList)oldChildGrp.CommonDLL.AdditionalLinesIDs.Clone();
                        }

                        // Sync second level h mulls to full depth to be consistent with first level sync call here
                        SyncMullGroup(oldChildGrp, newChildGrp, false);
                    }

                    lowerBounds_ChildrenGrpsOldIndex += 1;
                }
            }
            else
            {
                // Equal counts: every new child is paired with the old child at the same index.
                int innerGroup = 0;
                foreach (AMullWindowGroup innerGroupOld in oldGroup.Children)
                {
                    AMullWindowGroup innerGroupNEW = newGroup.Children[innerGroup];

                    if (m_oParadigmPlusAppConfig == null || m_oParadigmPlusAppConfig.DoNotSyncMWGsWithMullsAndWithoutMulls == false || HaveIdenticalWindowIDs(innerGroupNEW, innerGroupOld) == true)
                    {
                        innerGroupNEW.ID = innerGroupOld.ID;
                        innerGroupNEW.CommonDLL.AdditionalLinesIDs = (ArrayList)innerGroupOld.CommonDLL.AdditionalLinesIDs.Clone();
                    }

                    // Sync of child ingroup change groups to full depth to be consistent with first level sync call here
                    SyncMullGroup(innerGroupOld, innerGroupNEW, false);
                    innerGroup += 1;
                }
            }
        }

        private void SyncMullGroups(MullWindowGroupList oldGroups, MullWindowGroupList newGroups)
        {
            // The two-argument overload passes false as the third argument.
            this.SyncMullGroups(oldGroups, newGroups, false);
        }

        #endregion

    }
}
