using System;
using WeltaRia.Data;
using System.Collections;
using System.Collections.Generic;



namespace WeltaRia
{
    /// <summary>
    /// Summary description for WindowGroup.
    /// </summary>
    public partial class WindowGroup : AWindowGroup
    {
        /// <summary>
        /// Calculates the settings for the mull on the right edge of the specified windowset.
        /// </summary>
        /// <param name="ws">The windowset that has the right mull.</param>
        /// <param name="rightmull">The right mull of the specified windowset.</param>
        private void CalculateRightMullsSettings(AWindowset ws, Mull rightmull)
        {
            // The mull's X sits on the right edge of ws, e.g. StartX 10 and Width 40 give 50.
            ws.RightMull.StartX = ws.StartX + ws.Width;

            // Two spans are gathered in one pass: the windowsets with this mull on their right,
            // and those with it on their left.
            bool bLeftMullFound = false;
            // These start inverted so the first windowset on the left side replaces both values.
            float fLeftMullStartY = float.MaxValue;
            float fLeftMullEndY = float.MinValue;

            // The right-side span starts from ws itself, so it is never empty even if ws does not
            // list the mull.
            float fminStartY = ws.StartY;
            float fmaxEndY = ws.EndY;
            foreach(AWindowset wsTemp in windowSets)
            {
                // A windowset is counted on one side only; the right-side test wins when it lists
                // the mull both ways.
                if(wsTemp.RightMulls.Contains(rightmull))
                {
                    if(wsTemp.StartY < fminStartY)
                        fminStartY = wsTemp.StartY;
                    float fWSEndY = wsTemp.EndY;
                    if(fWSEndY > fmaxEndY)
                        fmaxEndY = fWSEndY;
                }
                else if(wsTemp.LeftMulls.Contains(rightmull))
                {
                    bLeftMullFound = true;
                    if(wsTemp.StartY < fLeftMullStartY)
                        fLeftMullStartY = wsTemp.StartY;
                    float fWSEndY = wsTemp.EndY;
                    if(fWSEndY > fLeftMullEndY)
                        fLeftMullEndY = fWSEndY;
                }
            }
            // When windowsets sit on both sides, the mull spans only the overlap of the two spans.
            // For example, right side 0..100 and left side 20..120 give StartY 20 and EndY 100.
            if(bLeftMullFound)
            {
                float fTheEndY = 0;
                if(fLeftMullEndY < fmaxEndY)
                {
                    fTheEndY = fLeftMullEndY;
                }
                else
                {
                    fTheEndY = fmaxEndY;
                }

                float fTheStartY = 0;
                if(fLeftMullStartY > fminStartY)
                {
                    fTheStartY = fLeftMullStartY;
                }
                else
                {
                    fTheStartY = fminStartY;
                }

                fminStartY = fTheStartY;
                fmaxEndY = fTheEndY;
            }

            // With no left-side windowsets, the mull covers the whole right-side span.
            rightmull.StartY = fminStartY;
            rightmull.Height = fmaxEndY - fminStartY;
            // If the two sides do not overlap (left side 120..200 against right side 0..100), the
            // difference is negative, so it is clamped to a zero-height mull.
            if(rightmull.Height < 0)
            {
                rightmull.Height = 0;
            }
        }

        /// <summary>
        /// Calculates the starting Y position of the right mull of the specified windowset.
        /// </summary>
        /// <param name="ws">The windowset being examined.</param>
        /// <returns>The calculated starting Y position.</returns>
        private float CalculateRightMullStartY(AWindowset ws)
        {
            // MaxValue means no candidate was found; it is replaced by ws.StartY at the end.
            float minStartY = float.MaxValue;

            // These are the windowsets in the next column to the right that share a row with ws.
            ArrayList aWindowSetsWithLeftMull = GetRightWindowSets(ws.GridPositions.GetRows(), ws.GridPositions.GetMaxColumn());

            // The windowset in row-1 over the same columns, or null.
            AWindowset TempWSInBelowRow = GetWindowSetInBelowRow(ws, ws.GridPositions.GetFirstRow(), ws.GridPositions.GetColumns());

            foreach (AWindowset w in aWindowSetsWithLeftMull)
            {
                // The start is the smallest StartY among right-hand windowsets that begin at or
                // below ws.StartY in Y.
                if (w.StartY >= ws.StartY && w.StartY < minStartY)
                {
                    minStartY = w.StartY;
                }
                else if (TempWSInBelowRow != null)
                {
                    if (TempWSInBelowRow.GridPositions.GetMaxColumn() == ws.GridPositions.GetMaxColumn())
                    {
                        if (w.StartY < ws.StartY)
                        {
                            // This overwrites minStartY instead of taking the minimum, so a later
                            // windowset in the list can still replace it.
                            minStartY = CalculateRightMullStartY(TempWSInBelowRow);
                        }
                    }
                }
            }
            // With no right-hand neighbour, the mull starts level with ws.
            if (minStartY == float.MaxValue)
            {
                minStartY = ws.StartY;
            }

            return minStartY;
        }
        /// <summary>
        /// Calculates the height of the right mull of the specified windowset.
        /// </summary>
        /// <param name="ws">The windowset being examined.</param>
        /// <param name="rightmull">The right mull of the specified windowset that ws is attached to.</param>
        /// <returns>The calculated height.</returns>
        private float CalculateRightMullHeight(AWindowset ws, Mull rightmull)
        {
            
            // A result of zero after the checks below means no height was found yet. The fallback
            // at 169 handles that case.
            float maxHeight = 0;
            ArrayList aWindowSetsWithLeftMull = GetRightWindowSets(ws.GridPositions.GetRows(), ws.GridPositions.GetMaxColumn());
            foreach (AWindowset w in aWindowSetsWithLeftMull)
            {
                // The guard compares maxHeight with ws.Height, not with w's extent. Once maxHeight
                // reaches ws.Height, later right-hand windowsets are ignored.
                if (w.StartY >= ws.StartY && maxHeight < ws.Height)
                {
                    maxHeight = (w.StartY + w.Height) - ws.StartY;
                }
            }


            // This walks upward through windowsets whose right-hand neighbour also borders ws's
            // column. Each one stretches the mull to its own bottom edge.
            AWindowset aboveWindowSet = GetAboveWindowSet(ws);
            AWindowset nextWindowSet = GetNextWindowSet(ws);
            while (aboveWindowSet != null && aWindowSetsWithLeftMull.Contains(GetNextWindowSet(aboveWindowSet)))
            {
                maxHeight = aboveWindowSet.StartY + aboveWindowSet.Height - rightmull.StartY;
                // This call has side effects. Each qualifying windowset above is linked to the
                // mull at the front of its RightMulls and added to the mull's LeftWindowSets, so
                // later passes see the link. The Contains check keeps repeated calls from adding
                // the link twice.
                if (!aboveWindowSet.RightMulls.Contains(rightmull))
                {
                    aboveWindowSet.RightMulls.Insert(0,rightmull);
                    rightmull.LeftWindowSets.Add(aboveWindowSet);
                }
                aboveWindowSet = GetAboveWindowSet(aboveWindowSet);
            }

            // This climbs from the right-hand neighbour to the highest windowset above it that
            // still starts before ws's bottom edge. The mull is then capped against that one.
            if (nextWindowSet != null)
            {
                AWindowset aboveUnit = GetAboveWindowSet(nextWindowSet);
                while (aboveUnit != null && aboveUnit.StartY < ws.StartY + ws.Height)
                {
                    nextWindowSet = aboveUnit;
                    aboveUnit = GetAboveWindowSet(nextWindowSet);
                }
            }

            // Fallback: the mull runs from its own StartY to ws's bottom. For example, ws.StartY
            // 10, Height 50 and mull StartY 0 give 60.
            if (maxHeight == 0)
            {
                maxHeight = ws.Height + ws.StartY - rightmull.StartY;
            }


            // The mull is cut back to the neighbour's bottom only when it overshoots both that
            // neighbour and ws.
            if (nextWindowSet != null && ((maxHeight + rightmull.StartY) > (nextWindowSet.StartY + nextWindowSet.Height)) && ((maxHeight + rightmull.StartY) > (ws.StartY + ws.Height)))
            {
                maxHeight = nextWindowSet.StartY + nextWindowSet.Height - rightmull.StartY;
            }

            // When nothing sits above ws, a mull taller than ws is limited to ws.EndY.
            if (maxHeight > ws.Height && GetAboveWindowSet(ws) == null)
                maxHeight = ws.EndY - rightmull.StartY;


            return maxHeight;
        }
        /// <summary>
        /// Calculates the start x position for the specified column.
        /// </summary>
        /// <param name="w">The windowset that contains the column.</param>
        /// <param name="Column">The column being calculated.</param>
        /// <returns>The start x position for the specified window.</returns>
        private float GetColumnStartX(AWindowset w, int Column)
        {
            // ws.StartX is the result whenever the window cannot be resolved: a single window, or
            // a column outside this windowset.
            float xpos = 0;
            xpos = w.StartX;
            if (w.Windows.Count > 1)
            {
                // Column is a group-wide index. Subtracting the windows counted to the left turns
                // it into an index into w.Windows. For example, Column 5 with 3 windows to the
                // left gives index 2.
                int column = Column - GetLeftWindowCount(w);
                if (w.Windows.Count > column && column >= 0)
                    xpos = w.Windows[column].StartX;
            }
            return xpos;
        }
        /// <summary>
        /// Gets the total number of columns in all windowsets to the left of the specified windowset.
        /// </summary>
        /// <param name="w">The windowset to examine for the number of columns.</param>
        /// <returns>The number of columns in all windowsets to the left of the specified windowset.</returns>
        public sealed override int GetLeftWindowCount(AWindowset w)
        {
            // Each windowset to the left adds its window count. The sum assumes one window per
            // column in those windowsets.
            int count = 0;
            ArrayList awindowsetstemp = GetLeftWindowSets(w.GridPositions.GetFirstRow(), w.GridPositions.GetFirstColumn());
            foreach (AWindowset wsTemp in awindowsetstemp)
            {
                // w can come back from its own query when it spans columns left of its first
                // column, so it is skipped.
                if (!w.Equals(wsTemp))
                    count += wsTemp.Windows.Count;
            }
            return count;
        }
        /// <summary>
        /// Returns a collection of windowsets that are to the right of the specified grid positions.
        /// </summary>
        /// <param name="Rows">The specified rows.</param>
        /// <param name="Column">The specified column.</param>
        /// <returns>A collection of windowsets that are to the right of the specified grid positions.</returns>
        public sealed override ArrayList GetRightWindowSets(ArrayList Rows, int Column)
        {
            ArrayList aRightWSS = new ArrayList();

            foreach (AWindowset wsCur in windowSets)
            {
                // Only the column directly right of Column is matched, not every column beyond it.
                if (wsCur.GridPositions.HasRow(Rows) && wsCur.GridPositions.HasColumn(Column + 1))
                {
                    aRightWSS.Add(wsCur);
                }
            }

            return aRightWSS;
        }
        /// <summary>
        /// Gets the collection of windowsets to the left of the specified position.
        /// </summary>
        /// <param name="row">The specified row.</param>
        ///<param name="Column">The specified column.</param>
        /// <returns>The collection of windowsets to the left of the specified position.</returns>
        public sealed override ArrayList GetLeftWindowSets(int row, int Column)
        {
            ArrayList aLeftWSS = new ArrayList();

            foreach (AWindowset wsCur in windowSets)
            {
                // Only the first row given is checked; windowsets touching other rows of a tall
                // windowset are not included.
                if (wsCur.GridPositions.HasRow(row) && wsCur.GridPositions.HasColumnLessThan(Column))
                {
                    aLeftWSS.Add(wsCur);
                }
            }

            return aLeftWSS;
        }
        /// <summary>
        /// Determines if the specified window set is below the reference window set.
        /// </summary>
        /// <param name="w">The windowset being examined.</param>
        /// <param name="xRef"> The windowset being compared.</param>
        /// <returns>True if the specified windowset is below, false otherwise.</returns>
        public sealed override bool IsBelowWindowSet(AWindowset w, AWindowset xRef)
        {
            bool bIsBelow = false;
            // Only w's first row and first column are used, so a windowset below some other column
            // of w is not detected.
            AWindowset xBelowUnit = GetBelowUnit(w.GridPositions.GetFirstRow(), w.GridPositions.GetFirstColumn(), w);
            if (xBelowUnit != null && xBelowUnit.Equals(xRef))
                bIsBelow = true;
            return bIsBelow;
        }
        /// <summary>
        /// Determines if the specified window set is left of the reference window set.
        /// </summary>
        /// <param name="w">The windowset being examined.</param>
        /// <param name="xRef">The windowset being compared.</param>
        /// <returns>True if the specified windowset is to the left, false otherwise.</returns>
        public sealed override bool IsLeftWindowSet(AWindowset w, AWindowset xRef)
        {
            bool bIsLeft = false;
            AWindowset xLeftUnit = GetLeftUnit(w.GridPositions.GetFirstRow(), w.GridPositions.GetFirstColumn(), w);
            if (xLeftUnit != null && xLeftUnit.Equals(xRef))
                bIsLeft = true;

            return bIsLeft;
        }
        /// <summary>
        /// Gets the windowsets in the next lower row relative to the specified position.
        /// </summary>
        /// <param name="Row">The specified row.</param>
        /// <param name="Columns">The collection of columns for the specified row.</param>
        /// <param name="aSource">The windowset being examined.</param>
        /// <returns>The windowsets found.</returns>
        private ArrayList GetBelowUnits(int Row, ArrayList Columns, AWindowset aSource)
        {
            ArrayList aBelowWSS = new ArrayList();

            foreach (AWindowset wsCur in windowSets)
            {
                // "Below" is row - 1 throughout this class. All matches are returned, in
                // windowSets order.
                if (wsCur.GridPositions.HasRow(Row - 1) && wsCur.GridPositions.HasColumn(Columns) && !aSource.Equals(wsCur))
                {
                    aBelowWSS.Add(wsCur);
                }
            }
            return aBelowWSS;
        }
        /// <summary>
        /// Gets the windowset in the next lower row relative to the specified position.
        /// </summary>
        /// <param name="row">The specified row.</param>
        /// <param name="column">The specified column.</param>
        /// <param name="aSource">The windowset being examined.</param>
        /// <returns>The windowset found, or null.</returns>
        public sealed override AWindowset GetBelowUnit(int row, int column, AWindowset aSource)
        {
            AWindowset returnValue = null;
            foreach (AWindowset wsCur in windowSets)
            {
                // Returns the first match in windowSets order; later matches in the same row are
                // ignored.
                if (wsCur.GridPositions.HasRow(row - 1) && wsCur.GridPositions.HasColumn(column) && !aSource.Equals(wsCur))
                {
                    returnValue = wsCur;
                    break;
                }
            }
            return returnValue;
        }

        /// <summary>
        /// Gets the windowset in the next left-most column relative to the specified positon.
        /// </summary>
        /// <param name="row">The specified row.</param>
        /// <param name="column">The specified column.</param>
        /// <param name="aSource">The windowset being examined.</param>
        /// <returns>The windowset found, or null.</returns>
        public sealed override AWindowset GetLeftUnit(int row, int column, AWindowset aSource)
        {
            AWindowset returnValue = null;
            foreach (AWindowset wsCur in windowSets)
            {
                // Only the column directly left is checked at each step.
                if (wsCur.GridPositions.HasRow(row) && wsCur.GridPositions.HasColumn(column - 1) && !aSource.Equals(wsCur))
                {
                    returnValue = wsCur;
                    break;
                }
            }
            // With no windowset directly left, the search moves one column further left each call
            // until column 0 has been checked, so gaps in the grid are skipped.
            if (returnValue == null && column > 0)
            {
                returnValue = GetLeftUnit(row, column - 1, aSource);
            }
            return returnValue;
        }
        /// <summary>
        /// Gets the width of the right mull in the specified windowset.
        /// </summary>
        /// <param name="w">The windowset to get the right mull width from.</param>
        /// <returns>The width of the right mull in the specified windowset, or 0 if the windowset does not have a right mull.</returns>
        private float GetRightMullWidth(AWindowset w)
        {
            float maxWidth = 0;
            // With several right mulls, the widest one decides. An empty list gives 0.
            foreach (Mull m in w.RightMulls)
            {
                if (m.Value > maxWidth)
                {
                    maxWidth = m.Value;
                }
            }
            return maxWidth;
        }
        /// <summary>
        /// Gets the height of the mull at the top of the specified windowset.
        /// </summary>
        /// <param name="w">The windowset to get the mull height from.</param>
        /// <returns>The height of the mull at the top of the specified windowset, or 0 if the windowset does not have a top mull.</returns>
        private float GetMullHeight(AWindowset w)
        {
            float maxHeight = 0;
            // With several top mulls, the largest value decides. An empty list gives 0.
            foreach (Mull m in w.TopMulls)
            {
                if (m.Value > maxHeight)
                {
                    maxHeight = m.Value;
                }
            }
            return maxHeight;
        }
        /// <summary>
        /// Gets the windowset in the next lower row given the specified row and column range.
        /// </summary>
        /// <param name="ws">The windowset being examined.</param>
        /// <param name="row">The specified row.</param>
        /// <param name="Columns">The specified collection of columns.</param>
        /// <returns>The windowset in the row below the specified position.</returns>
        public sealed override AWindowset GetWindowSetInBelowRow(AWindowset ws, int row, ArrayList Columns)
        {
            AWindowset wstemp = null;
            
            // Row - 1 is the row below, matching GetBelowUnit.
            int tempRow = row - 1;
         
            foreach (AWindowset wsTemp in windowSets)
            {
                // Only the first match in windowSets order is returned.
                if (!wsTemp.Equals(ws) && wsTemp.GridPositions.HasRow(tempRow) && wsTemp.GridPositions.HasColumn(Columns))
                {
                    wstemp = wsTemp;
                    break;
                }
            }

            return wstemp;
        }
        /// <summary>
        /// Gets the windows of the window group with the given IDs.
        /// </summary>
        /// <param name="Windows">The list of window IDs to look for.</param>
        /// <returns>The list of windows found.</returns>
        public sealed override WindowList GetWindows(List<Guid> Windows)
        {
            WindowList returnValue = new WindowList();

            // A null list gives an empty result.
            if (Windows != null)
            {
                foreach (Guid id in Windows)
                {
                    // For each ID, the windowset search stops at the first windowset that contains
                    // the ID directly or as a nested sub-unit.
                    bool found = false;
                    foreach (AWindowset ws in this.WindowSets)
                    {
                        
                        foreach (AWindow w in ws.Windows)
                        {
                            if (w.ID == id)
                            {
                                if (!returnValue.Contains(w))
                                { 
                                    returnValue.Add(w);
                                }
                                found = true;
                                break;
                            }
                            // This recursive search returns at most one match per call, because
                            // GetWindows(Guid, AWindow) stops at its first hit.
                            WindowList subWindows = GetWindows(id, w);
                            if (subWindows.Count > 0)
                            {
                                foreach (AWindow subW in subWindows)
                                {
                                    if (!returnValue.Contains(subW))
                                    {
                                        returnValue.Add(subW);
                                    }
                                }
                                found = true;
                                break;
                            }
                        }
                        foreach (AWindow su in ws.SubUnits)
                        {
                            if (su.ID == id)
                            {
                                if (!returnValue.Contains(su))
                                {
                                    returnValue.Add(su);
                                }
                                found = true;
                                break;
                            }
                            WindowList subWindows = GetWindows(id, su);
                            if (subWindows.Count > 0)
                            {
                                foreach (AWindow subW in subWindows)
                                {
                                    if (!returnValue.Contains(subW))
                                    {
                                        returnValue.Add(subW);
                                    }
                                }
                                found = true;
                                break;
                            }
                        }
                        if (found)
                            break;
                    }
                    // The group-level sub-units are always searched for each ID, even when a
                    // windowset already matched.
                    foreach (AWindow w in this.SubUnits)
                    {
                        if (w.ID == id)
                        {
                            found = true;
                            returnValue.Add(w);
                        }
                        WindowList subWindows = GetWindows(id, w);
                        // The Contains checks keep a window found by several paths from being
                        // listed twice.
                        if (subWindows != null)
                        {
                            foreach (AWindow subW in subWindows)
                            {
                                if (!returnValue.Contains(subW))
                                {
                                    returnValue.Add(subW);
                                }
                            }
                        }
                    }
                }
            }
            return returnValue;
        }

        /// <summary>
        /// Gets an list of windows that are on the specified group
        /// </summary>
        /// <param name="ID">List of Window ids to search for</param>
        /// <param name="w">The window to look in</param>
        /// <returns>List of Windows that contians the parent.</returns>
        private WindowList GetWindows(List<Guid> ID, AWindow w)
        {
            // Sub-units are searched depth-first. A sub-unit that matches is still searched below,
            // so nested matches are collected too.
            WindowList returnValue = new WindowList();
            foreach (AWindow w2 in w.SubUnits)
            {
                if (ID.Contains(w2.ID))
                {
                    if (!returnValue.Contains(w2))
                    {
                        returnValue.Add(w2);
                    }
                }
                WindowList subWindows = GetWindows(ID, w2);
                if (subWindows.Count > 0)
                {
                    foreach (AWindow subW in subWindows)
                    {
                        if (!returnValue.Contains(subW))
                        {
                            returnValue.Add(subW);
                        }
                    }
                }
            }
            return returnValue;
        }
        /// <summary>
        /// Depth-first search for one ID. It returns at most one window and stops at the first
        /// branch that yields a hit.
        /// </summary>
        private WindowList GetWindows(Guid ID, AWindow w)
        {
            WindowList returnValue = new WindowList();
            foreach (AWindow w2 in w.SubUnits)
            {
                if (w2.ID == ID)
                {
                    returnValue.Add(w2);
                    break;
                }
                WindowList subWindows = GetWindows(ID, w2);
                if (subWindows.Count > 0)
                {
                    foreach (AWindow subW in subWindows)
                    {
                        if (!returnValue.Contains(subW))
                        {
                            returnValue.Add(subW);
                        }
                    }
                    break;
                }
            }
            return returnValue;
        }

        /// <summary>
        /// Gets the window grouping given the ID.
        /// </summary>
        /// <param name="ID">The ID of the window grouping to get.</param>
        /// <param name="OldID">The previous ID of the window grouping to get.</param>
        /// <returns>The window grouping with the given ID or null if it can't be found.</returns>
        public sealed override AMullWindowGroup FindWindowGrouping(Guid ID, Guid OldID)
        {
            // Top-level groups are searched first, then their descendants, depth-first in list
            // order.
            AMullWindowGroup returnValue = null;
            foreach (AMullWindowGroup mg in mullwindowgroup)
            {
                if (mg.ID == ID)
                {
                    returnValue = mg;
                    break;
                }
                else
                {
                    returnValue = FindWindowGrouping(mg, ID);
                    if (returnValue != null)
                    {
                        break;
                    }
                }
            }
            // OldID is tried only when the current ID is not found and differs from it, so an
            // equal pair is not searched twice.
            if (returnValue == null && ID != OldID)
            {
                foreach (AMullWindowGroup mg in mullwindowgroup)
                {
                    if (mg.ID == OldID)
                    {
                        returnValue = mg;
                        break;
                    }
                    else
                    {
                        returnValue = FindWindowGrouping(mg, OldID);
                        if (returnValue != null)
                        {
                            break;
                        }
                    }
                }
            }
            return returnValue;
        }
        /// <summary>
        /// Find the Window grouping for a given parent and ID.
        /// </summary>
        /// <param name="parent">The Parent MullWindowGroup</param>
        /// <param name="ID">The given ID of the Window grouping.</param>
        /// <returns>The window grouping found with the right ID.</returns>
        private AMullWindowGroup FindWindowGrouping(AMullWindowGroup parent, Guid ID)
        {
            // Recursive depth-first search through Children. It returns null when no descendant
            // has the ID.
            AMullWindowGroup returnValue = null;
            foreach (AMullWindowGroup mg in parent.Children)
            {
                if (mg.ID == ID)
                {
                    returnValue = mg;
                    break;
                }
                else
                {
                    returnValue = FindWindowGrouping(mg, ID);
                    if (returnValue != null)
                    {
                        break;
                    }
                }
            }
            return returnValue;
        }
        /// <summary>
        /// Gets an window set with assoc windows of the windows set from a group of windows.
        /// </summary>
        /// <param name="Windows">The list of windows to get the assoc windowsets.</param>
        /// <returns>The a list of AWindowSets.</returns>
        public sealed override List<WindowAndWindowset> GetWindowSetGroup(List<Guid> Windows)
        {
            // The result holds one entry per windowset that has at least one requested window or
            // nested sub-unit, in WindowSets order. Windowsets with no match add nothing.
            List<WindowAndWindowset> windowSetGroup = new List<WindowAndWindowset>();
            // A null list gives an empty result.
            if (Windows != null)
            {
                foreach (AWindowset ws in this.WindowSets)
                {
                    WindowAndWindowset wg = null;
                    foreach (AWindow w in ws.Windows)
                    {
                        if (Windows.Contains(w.ID))
                        {
                            // The entry is created lazily, so it exists only once a match is
                            // found.
                            if (wg == null)
                            {
                                wg = new WindowAndWindowset();
                                wg.Windowset = ws;
                            }
                            wg.Windows.Add(w);
                        }
                        WindowList subWindows = GetWindows(Windows, w);
                        if (subWindows.Count > 0)
                        {
                            if (wg == null)
                            {
                                wg = new WindowAndWindowset();
                                wg.Windowset = ws;
                            }
                            wg.Windows.AddRange(subWindows);
                        }
                    }
                    foreach (AWindow su in ws.SubUnits)
                    {
                        if (Windows.Contains(su.ID))
                        {
                            if (wg == null)
                            {
                                wg = new WindowAndWindowset();
                                wg.Windowset = ws;
                            }
                            wg.Windows.Add(su);
                        }
                        WindowList subWindows = GetWindows(Windows, su);
                        if (subWindows.Count > 0)
                        {
                            if (wg == null)
                            {
                                wg = new WindowAndWindowset();
                                wg.Windowset = ws;
                            }
                            wg.Windows.AddRange(subWindows);
                        }
                    }
                    if (wg != null)
                    {
                        windowSetGroup.Add(wg);
                        // Reset so the next windowset starts its own entry.
                        wg = null;
                    }
                }
            }
            return windowSetGroup;
        }

        /// <summary>
        /// Calculates the mull window group.
        /// </summary>
        public sealed override void CalcMullWindowGroups(bool LookAtWrapUnitSeparately)
        {
            // This method only forwards to GenerateMullWindowGroups.
            GenerateMullWindowGroups(LookAtWrapUnitSeparately);
        }

        /// <summary>
        /// Generates the mull window group if each window in a window set groups on its own.
        /// </summary>
        private void GenerateMullWindowGroupsSecondPass()
        {
            WindowClassLibTraceHelper.AddDebugTrace(this, "WindowGroup GenerateMullWindowGroupsSecondPass");
            // A group with more than one window is marked "Composite"; a single-window group is
            // "Unit".
            foreach (AMullWindowGroup amg in mullwindowgroup)
            {
                if (amg.Windows.Count > 1)
                {
                    amg.CommonDLL.UnitType = "Composite";
                }
                else
                {
                    amg.CommonDLL.UnitType = "Unit";
                }
            }
            // The child split runs only when the whole group holds more than one window.
            if (WindowCount() > 1)
            {
                foreach (AMullWindowGroup mg in mullwindowgroup)
                {
                    if (mg.Windows.Count > 1)
                    {
                        // Each window of a composite group gets its own "Unit" child group, linked
                        // both ways to the parent: through CommonDLL.ParentCommon and Children.
                        // The child takes copies of the parent's rotation, comments and question
                        // groups.
                        foreach (AWindow w in mg.Windows)
                        {
                            AMullWindowGroup theMullWindowGroup = null;
                            // The query is keyed on the first window's WrapID, WID and WSID on
                            // every pass, not on w.
                            theMullWindowGroup = (AMullWindowGroup)(odataaccess.GetMullWindowGroup(mg.Windows[0].WrapID, (mg.Windows[0].WID), mg.Windows[0].ParentWindowset.WSID));
                          
                            theMullWindowGroup.CommonDLL.RotationAngle = this.RotationAngle;
                            theMullWindowGroup.CommonDLL.UnitType = "Unit"; //change to individual
                            theMullWindowGroup.ParentWindowGroup = this; //since the queries dont have this
                            // Each child gets its own Clone of the question groups. The same list
                            // is then shared by its WrappingDLL and CommonDLL.
                            theMullWindowGroup.WrappingDLL.QuestionGroups = (QuestionGroupList)mg.WrappingDLL.QuestionGroups.Clone();
                            theMullWindowGroup.CommonDLL.WrappingQuestionGroups = theMullWindowGroup.WrappingDLL.QuestionGroups;
                            theMullWindowGroup.CommonDLL.CommentRoomField = mg.CommonDLL.CommentRoomField;
       						theMullWindowGroup.CommonDLL.CommentRoomFieldEdited = mg.CommonDLL.CommentRoomFieldEdited;
                            theMullWindowGroup.Windows.Add(w);
                            theMullWindowGroup.WrappingDLL.WindowSets.Add(w.ParentWindowset);
                            theMullWindowGroup.CommonDLL.WindowSets.Add(w.ParentWindowset);

                            // The child collects every mull on all four sides of its window.
                            theMullWindowGroup.Mulls.AddRange(w.TopMulls);
                            theMullWindowGroup.Mulls.AddRange(w.BottomMulls);
                            theMullWindowGroup.Mulls.AddRange(w.LeftMulls);
                            theMullWindowGroup.Mulls.AddRange(w.RightMulls);
                            theMullWindowGroup.CommonDLL.ParentCommon = mg.CommonDLL;                        
                            mg.CommonDLL.Children.Add(theMullWindowGroup.CommonDLL);
                            mg.Children.Add(theMullWindowGroup);
                        }
                    }
                }
            }
            WindowClassLibTraceHelper.EndDebugTrace(this);
        }
        /// <summary>
        /// Generates the mull window groups.
        /// </summary>
        /// <param name="LookAtWrapUnitSeparately">True to check the wrap unit separately flags.</param> 
        private void GenerateMullWindowGroupsCustom(bool LookAtWrapUnitSeparately)
        {
            WindowClassLibTraceHelper.AddDebugTrace(this, "WindowGroup GenerateMullWindowGroupsCustom");
            // Passed by ref so that every group created below takes the next number. The numbers
            // are reassigned after merging anyway.
            int linenumber = 1;

            for (int indexCurrentUnit = 0; indexCurrentUnit < windowSets.Count; indexCurrentUnit++)
            {
                AWindowset currentWindowSet = windowSets[indexCurrentUnit];
                // The parent links are cleared first, so a rerun does not keep the groups from an
                // earlier pass.
                currentWindowSet.ParentCommon.Clear();
                currentWindowSet.ParentWrapping.Clear();
                for (int j = 0; j < currentWindowSet.Windows.Count; j++)
                {
                    AMullWindowGroup currentMullWindowGroup = null;
                    AWindow currentWindow = currentWindowSet.Windows[j];
                
                    // The checks run in a fixed order of priority. A unit flagged to wrap
                    // separately is taken first (when the flag is honoured). After that come the
                    // window's left mull, the windowset's left edge for a column-zero window, the
                    // window's right mull, the windowset's right edge for the last column, then
                    // the bottom and top mulls. The first mull that does not split wrapping
                    // decides which group the window joins.
                    if (currentWindow.WrapUnitSeparately && LookAtWrapUnitSeparately)
                    {
                        currentMullWindowGroup = CreateNewMullWindowGroup(currentWindowSet, currentWindow, ref linenumber);
                        mullwindowgroup.Add(currentMullWindowGroup);
                    }
                    else if (!MullSplitsWrapping(currentWindow.LeftMull, LookAtWrapUnitSeparately))
                    {
                        currentMullWindowGroup = AddToLeftMullWindowGroup(currentWindowSet, currentWindow, currentWindow.LeftMull, false, LookAtWrapUnitSeparately, null, null, ref linenumber);
                    }
                    else if (!WSMullsInWindowGroup && currentWindow.GridPositions.InColumnZero() && !MullSplitsWrapping(currentWindowSet.LeftMull, LookAtWrapUnitSeparately))
                    {
                        // A single-window or one-wide windowset also joins across its right mull,
                        // provided that mull does not split wrapping.
                        bool bAddRightUnit = (currentWindowSet.Windows.Count == 1 || currentWindowSet.NumberWide == 1) && !MullSplitsWrapping(currentWindowSet.RightMull, LookAtWrapUnitSeparately);
                        currentMullWindowGroup = AddToLeftMullWindowGroup(currentWindowSet, currentWindow, null, true, LookAtWrapUnitSeparately, currentWindowSet.LeftMull, (bAddRightUnit ? currentWindowSet.RightMull : null), ref linenumber);
                    }
                    else if (!MullSplitsWrapping(currentWindow.RightMull, LookAtWrapUnitSeparately))
                    {
                        currentMullWindowGroup = AddToRightMullWindowGroup(currentWindowSet, currentWindow, currentWindow.RightMull, false, LookAtWrapUnitSeparately, null, null, ref linenumber);
                    }
                    else if (!WSMullsInWindowGroup && currentWindow.GridPositions.HasColumn(currentWindowSet.NumberWide - 1) && !MullSplitsWrapping(currentWindowSet.RightMull, LookAtWrapUnitSeparately))
                    {
                        bool bAddLeftUnit = (currentWindowSet.Windows.Count == 1 || currentWindowSet.NumberWide == 1) && !MullSplitsWrapping(currentWindowSet.LeftMull, LookAtWrapUnitSeparately);
                        currentMullWindowGroup = AddToRightMullWindowGroup(currentWindowSet, currentWindow, currentWindow.RightMull, true, LookAtWrapUnitSeparately, currentWindowSet.RightMull, (bAddLeftUnit ? currentWindowSet.LeftMull : null), ref linenumber);
                    }
                    else if (!MullSplitsWrapping(currentWindow.BottomMull, LookAtWrapUnitSeparately))
                    {
                        currentMullWindowGroup = AddToLowerMullWindowGroup(currentWindowSet, currentWindow, currentWindow.BottomMull, false, LookAtWrapUnitSeparately, ref linenumber);
                    }
                    else if (!MullSplitsWrapping(currentWindow.TopMull, LookAtWrapUnitSeparately))
                    {
                        currentMullWindowGroup = AddToUpperMullWindowGroup(currentWindowSet, currentWindow, currentWindow.TopMull, false, LookAtWrapUnitSeparately, ref linenumber);
                    }

                    // If no neighbour could be joined, the window starts a new group together with
                    // its own mulls and its windowset's mulls.
                    if (currentMullWindowGroup == null)
                    {
                        currentMullWindowGroup = CreateNewMullWindowGroup(currentWindowSet, currentWindow, ref linenumber);
                        AddWindowMulls(currentMullWindowGroup, currentWindow, LookAtWrapUnitSeparately);
                        AddWindowSetMulls(currentMullWindowGroup, currentWindow, currentWindowSet, LookAtWrapUnitSeparately);
                        mullwindowgroup.Add(currentMullWindowGroup);
                    }

                    // Every window leaves the loop in a group, so each group records the
                    // windowsets its windows came from. The same windowset may be added more than
                    // once.
                    if (currentMullWindowGroup != null)
                    {
                        currentMullWindowGroup.WrappingDLL.WindowSets.Add(currentWindowSet);
                        currentMullWindowGroup.CommonDLL.WindowSets.Add(currentWindowSet);
                    }
                }
            }

            // Merging repeats until a pass merges nothing, because one merge can make further
            // merges possible.
            do { } while (MergeMullWindowGroups() > 0);
            
            // Groups are renumbered 1, 2, 3 in list order, so the numbers have no gaps after
            // merging.
            int tempct = 1;
            foreach (AMullWindowGroup amg in mullwindowgroup)
            {
                amg.LineNumber = tempct;
                tempct++;
            }
            foreach (AMullWindowGroup amg in mullwindowgroup)
            {
                // Sizes are computed only after merging, so each group is measured with its final
                // members.
                CalculateSize(amg);
            }
            // Grouped positions sort by grid row and column; otherwise the comparer orders by
            // position. In both cases the mulls are sorted last, because SortMulls follows the
            // order of the windowsets and windows already sorted.
            if (m_eCalculateStartYsVersion == CalculateStartYsVersions.GroupedPositions)
            {
                foreach (AMullWindowGroup amg in mullwindowgroup)
                {
                    amg.WrappingDLL.WindowSets = SortWindowSets(amg.WrappingDLL.WindowSets);
                    amg.CommonDLL.WindowSets = SortWindowSets(amg.CommonDLL.WindowSets);
                    amg.Windows = SortWindows(amg.Windows);
                    amg.Mulls = SortMulls(amg.WrappingDLL.WindowSets, amg.Windows, amg.Mulls);
                }
            }
            else
            {
                foreach (AMullWindowGroup amg in mullwindowgroup)
                {
                    IMulledStartYXComparer cmposSorter = new IMulledStartYXComparer();
                    amg.WrappingDLL.WindowSets.Sort(cmposSorter);
                    amg.CommonDLL.WindowSets.Sort(cmposSorter);
                    amg.Windows.Sort(cmposSorter);
                    amg.Mulls = SortMulls(amg.WrappingDLL.WindowSets, amg.Windows, amg.Mulls);
                }
            }

            WindowClassLibTraceHelper.EndDebugTrace(this);
        }

        /// <summary>
        /// Sorts the mulls.
        /// </summary>
        /// <param name="alWindowsets">Collection of windowsets to find the mulls on.</param>
        /// <param name="alWindows">Collection of windows to find the mulls on.</param>
        /// <param name="alMulls">Collection of mulls to put in sorted order.</param>
        /// <returns>The sorted collection of mulls.</returns>
        private MullList SortMulls(WindowSetList alWindowsets, WindowList alWindows, MullList alMulls)
        {
            // Order: for each windowset, its left mulls, then each member window's left and right
            // mulls, then its right mulls. After that, in a second pass, the bottom mulls and then
            // the top mulls of each windowset's windows. Only mulls in alMulls are kept, each
            // once. A mull that is on no listed windowset or window is dropped.
            MullList returnValue = new MullList();

            foreach (AWindowset ws in alWindowsets)
            {
                foreach (Mull m in ws.LeftMulls)
                {
                    if (alMulls.Contains(m) && !returnValue.Contains(m))
                    {
                        returnValue.Add(m);
                    }
                }
                foreach (AWindow w in ws.Windows)
                {
                    if (alWindows.Contains(w))
                    {
                        foreach (Mull m in w.LeftMulls)
                        {
                            if (alMulls.Contains(m) && !returnValue.Contains(m))
                            {
                                returnValue.Add(m);
                            }
                        }
                        foreach (Mull m in w.RightMulls)
                        {
                            if (alMulls.Contains(m) && !returnValue.Contains(m))
                            {
                                returnValue.Add(m);
                            }
                        }
                    }
                }
                foreach (Mull m in ws.RightMulls)
                {
                    if (alMulls.Contains(m) && !returnValue.Contains(m))
                    {
                        returnValue.Add(m);
                    }
                }
            }
            foreach (AWindowset ws in alWindowsets)
            {
                foreach (AWindow w in ws.Windows)
                {
                    if (alWindows.Contains(w))
                    {
                        foreach (Mull m in w.BottomMulls)
                        {
                            if (alMulls.Contains(m) && !returnValue.Contains(m))
                            {
                                returnValue.Add(m);
                            }
                        }
                    }
                }
                foreach (AWindow w in ws.Windows)
                {
                    if (alWindows.Contains(w))
                    {
                        foreach (Mull m in w.TopMulls)
                        {
                            if (alMulls.Contains(m) && !returnValue.Contains(m))
                            {
                                returnValue.Add(m);
                            }
                        }
                    }
                }
            }
            return returnValue;
        }
        /// <summary>
        /// Sorts the windows into top down left right order.
        /// </summary>
        /// <param name="Input">The collection of windows to sort.</param>
        /// <returns>A sorted expanded list of windows.</returns>
        private WindowList SortWindows(WindowList Input)
        {
            // Windows come out by ascending grid row, then ascending column. Within one windowset
            // they follow the windowset's own order. Windows not in Input are skipped, and each is
            // added only once.
            WindowList temp = new WindowList();
            WindowSetList tempWindowSets = GetWindowSets(Input);

            int maxRow = GetMaxRows(tempWindowSets);
            int maxCol = GetMaxColumns(tempWindowSets);

            int minRow = GetMinRows(tempWindowSets);
            int minCol = GetMinCols(tempWindowSets);

            // Empty input leaves minRow at int.MaxValue and maxRow at 0, so the loop does not run
            // and the result is empty.
            for (int i = minRow; i <= maxRow; i++)
            {
                for (int j = minCol; j <= maxCol; j++)
                {
                    foreach (AWindowset ws in tempWindowSets)
                    {
                        foreach (GridPosition g in ws.GridPositions)
                        {
                            if (g.Column == j && g.Row == i)
                            {
                                foreach (AWindow w in ws.Windows)
                                {
                                    if (Input.Contains(w) && !temp.Contains(w))
                                    {
                                        temp.Add(w);
                                    }
                                }
                                // A matching grid position has been handled, so the remaining
                                // positions of this windowset are skipped.
                                break;
                            }
                        }
                    }
                }
            }
            return temp;
        }
        /// <summary>
        /// Gets the window sets given a collection of windows.
        /// </summary>
        /// <param name="alWindows">The windows to look for its window set.</param>
        /// <returns>The collection of window sets that contain the given windows.</returns>
        private WindowSetList GetWindowSets(WindowList alWindows)
        {
            WindowSetList temp = new WindowSetList();
            foreach (AWindowset ws in windowSets)
            {
                // Each windowset that contains any of the windows is listed once, in windowSets
                // order.
                if (ws.ContainsWindow(alWindows))
                {
                    if (!temp.Contains(ws))
                    {
                        temp.Add(ws);
                    }
                }
            }
            return temp;
        }
        /// <summary>
        /// Sorts the WindowSets in a top down left right order.
        /// </summary>
        /// <param name="WindowSets">The collection of WindowSets to get sorted.</param>
        /// <returns>A sorted list of collection of WindowSets.</returns>
        private WindowSetList SortWindowSets(WindowSetList WindowSets)
        {
            // Windowsets are placed at the first grid cell (ascending row, then column) they
            // occupy. Each one is added once even if it spans several cells.
            WindowSetList temp = new WindowSetList(WindowSets.Count);

            int maxRow = GetMaxRows(WindowSets);
            int maxCol = GetMaxColumns(WindowSets);

            int minRow = GetMinRows(WindowSets);
            int minCol = GetMinCols(WindowSets);

            for (int i = minRow; i <= maxRow; i++)
            {
                for (int j = minCol; j <= maxCol; j++)
                {
                    foreach (AWindowset ws in WindowSets)
                    {
                        bool found = false;
                        foreach (GridPosition g in ws.GridPositions)
                        {
                            if (g.Column == j && g.Row == i)
                            {
                                if (!temp.Contains(ws))
                                {
                                    found = true;
                                    temp.Add(ws);
                                }
                                break;
                            }
                        }
                        // A grid cell takes the first windowset not yet placed that covers it,
                        // then moves to the next cell.
                        if (found)
                            break;
                    }
                }
            }
            return temp;
        }

        /// <summary>
        /// Generates the extra lines.
        /// </summary>
        /// <param name="mg">The window grouping to create the extra lines from.</param>
        private void GenerateExtraLines(AMullWindowGroup mg)
        {
            // The parent creates its lines before its children do, recursively down the Children
            // tree.
            mg.CommonDLL.CreateExtraLines();
            foreach (AMullWindowGroup chmg in mg.Children)
            {
                GenerateExtraLines(chmg);
            }
        }

        /// <summary>
        /// Gets the smallest row number from a collection of windowsets.
        /// </summary>
        /// <param name="WindowSets">Collection of windowsets to get the smallest row.</param>
        /// <returns>The smallest row number.</returns>
        private int GetMinRows(WindowSetList WindowSets)
        {
            // An empty collection returns int.MaxValue.
            ArrayList temp = new ArrayList();

            foreach (AWindowset ws in WindowSets)
            {
                foreach (GridPosition g in ws.GridPositions)
                {
                    if (!temp.Contains(g.Row))
                    {
                        temp.Add(g.Row);
                    }
                }
            }
            int minRow = int.MaxValue;
            foreach (int i in temp)
            {
                if (i < minRow)
                {
                    minRow = i;
                }
            }
            return minRow;
        }
        /// <summary>
        /// Gets the Largest row number from a collection of windowsets.
        /// </summary>
        /// <param name="WindowSets">Collection of windowsets to get the Largest row.</param>
        /// <returns>The Largest row number.</returns>
        public sealed override int GetMaxRows(WindowSetList WindowSets)
        {
            ArrayList temp = new ArrayList();
            foreach (AWindowset ws in WindowSets)
            {
                foreach (GridPosition g in ws.GridPositions)
                {
                    if (!temp.Contains(g.Row))
                    {
                        temp.Add(g.Row);
                    }
                }
            }
            // Starting at 0 means an empty collection, or one with only negative rows, returns 0.
            int maxRow = 0;
            foreach (int i in temp)
            {
                if (i > maxRow)
                {
                    maxRow = i;
                }
            }
            return maxRow;
        }
        /// <summary>
        /// Gets the smallest column number from a collection of windowsets.
        /// </summary>
        /// <param name="WindowSets">Collection of windowsets to get the smallest column.</param>
        /// <returns>The smallest column number.</returns>
        public sealed override int GetMinCols(WindowSetList WindowSets)
        {
            ArrayList temp = new ArrayList();

            foreach (AWindowset ws in WindowSets)
            {
                foreach (GridPosition g in ws.GridPositions)
                {
                    if (!temp.Contains(g.Column))
                    {
                        temp.Add(g.Column);
                    }
                }
            }
            // An empty collection returns int.MaxValue.
            int minCol = int.MaxValue;
            foreach (int i in temp)
            {
                if (i < minCol)
                {
                    minCol = i;
                }
            }
            return minCol;
        }
        /// <summary>
        /// Gets the largest column number from a collection of windowsets.
        /// </summary>
        /// <param name="WindowSets">Collection of windowsets to get the largest column.</param>
        /// <returns>The largest column number.</returns>
        public sealed override int GetMaxColumns(WindowSetList WindowSets)
        {
            ArrayList temp = new ArrayList();
            foreach (AWindowset ws in WindowSets)
            {
                foreach (GridPosition g in ws.GridPositions)
                {
                    if (!temp.Contains(g.Column))
                    {
                        temp.Add(g.Column);
                    }
                }
            }
            // Starting at 0 means an empty collection, or one with only negative columns, returns
            // 0.
            int maxCol = 0;
            foreach (int i in temp)
            {
                if (i > maxCol)
                {
                    maxCol = i;
                }
            }
            return maxCol;
        }

    }
}
