/*
 * Finds the gaps ("mulls") between rectangular windows drawn from several window sets: vertical
 * mulls between side-by-side windows, and horizontal mulls between stacked ones. Each generator
 * sweeps a line across every distinct window edge coordinate and keeps the windows crossing that
 * line sorted along the other axis. Each new pair of neighbours gets a Mull built by
 * GenerateVMullSegment or GenerateHMullSegment, whose length grows until the pair stops being
 * adjacent. Afterwards, zero-length mulls are dropped. A mull is also dropped when chains of other
 * mulls from the same starting window reach its far window from both sides.
 */
using System;
using System.Collections.Generic;
using ZALDETIA.CommonLibrary;
using WeltaRia;
using WeltaRia.Data;

namespace WeltaRia
{
    public static class MullCreationHelper
    {
        /// <summary>
        /// Returns the vertical mulls for all windows in windowSets. The sweep line moves upward
        /// through every distinct StartY and EndY, and each mull's Height is the span over which
        /// its two windows stayed horizontal neighbours. Example: A spans x 0-10 and y 0-20, and B
        /// spans x 12-22 and y 0-20. At y=0 the mull A|B starts with Value 2. At y=20 both windows
        /// end, so its Height becomes 20 and it is returned.
        /// </summary>
        public static MullList GenerateVMullSegments(WindowSetList windowSets)
        {
            //Init values.
            int maxW = 0;
            // maxW is the total window count across all sets. It sets the list capacities and
            // drives the early exit below.
            foreach (AWindowset ws in windowSets)
            {
                maxW += ws.Windows.Count;
            }
            if (maxW < 2) //Need at least two windows for this algorithm to function.
            {
                return new MullList(0);
            }
            float tol;
            // The tolerance depends only on the first window set's backend measurement type. A
            // metric backend uses the looser 0.01. It is later used for edge comparisons and for
            // the zero-length filter.
            if (windowSets[0].DataAccess.BackendMeasurementType == ManufacturerMeasurementTypes.Metric)
            {
                tol = 0.01f;
            }
            else
            {
                tol = 0.00001f;
            }
            // Sorted, exact-value-distinct Y stops for the sweep. Each window contributes its
            // bottom and top edge.
            List<float> yForSweep = new List<float>(maxW * 2);
            Dictionary<float, List<IMulled>> winStartsAtY = new Dictionary<float, List<IMulled>>(maxW);
            //Create lists of startPoints.
            foreach (AWindowset ws in windowSets)
            {
                foreach (AWindow win in ws.Windows)
                {
                    InsertInOrder(yForSweep, win.StartY);
                    InsertInOrder(yForSweep, win.EndY);
                    List<IMulled> windowsAtPoint;
                    // Windows sharing an exact StartY are grouped under one key, so they enter the
                    // active list together at that stop.
                    if (!winStartsAtY.TryGetValue(win.StartY, out windowsAtPoint))
                    {
                        windowsAtPoint = new List<IMulled>(maxW);
                        winStartsAtY.Add(win.StartY, windowsAtPoint);
                    }
                    windowsAtPoint.Add(win);
                }
            }

            //Create lists to count windows and generate Mulls.
            List<IMulled> winList = new List<IMulled>(maxW);
            // Sorting the active windows by StartX makes index neighbours i-1 and i the left and
            // right windows of a candidate mull.
            IMulledStartXComparer winListComparer = new IMulledStartXComparer();
            // pendingMulls holds mulls whose pair is still adjacent and whose Height is still
            // growing. lastSegments keeps every mull ever created and is the list returned.
            MullList pendingMulls = new MullList(maxW - 1);
            MullList lastSegments = new MullList(maxW - 1);
            // Keyed by a mull's left window, listing the mulls that lead rightward from it. It
            // forms the graph that VSegmentHasRightWindow walks during duplicate removal.
            Dictionary<IMulled, MullList> rightWindowsVSegs = new Dictionary<IMulled, MullList>(maxW);

            //Sweep sweepline.
            foreach (float sweepLine in yForSweep)
            {
                //Remove ended segments & Windows.
                for (int i = winList.Count - 1; i >= 0; i--)
                {
                    // Removal runs before additions, so a window ending exactly where another
                    // starts (within tol) is never active alongside it at that stop.
                    if (GeneralMath.LessThanOrEqualWithinTolerance(winList[i].EndY, sweepLine, tol))
                    {
                        winList.RemoveAt(i);
                    }
                }
                //Add new Windows.
                if (winStartsAtY.ContainsKey(sweepLine))
                {
                    // The sweep values are the same floats used as keys, so an exact key lookup
                    // finds the windows starting here.
                    List<IMulled> winToAdd = winStartsAtY[sweepLine];
                    winList.AddRange(winToAdd);
                    winList.Sort(winListComparer);
                }
                // Every pending mull stretches to the current stop before the adjacency check. A
                // mull dropped next keeps this Height as its final length.
                foreach (Mull item in pendingMulls)
                {
                    item.Height = sweepLine - item.StartY;
                }
                for (int i = pendingMulls.Count - 1; i >= 0; i--)
                {
                    Mull seg = pendingMulls[i];
                    int winLeft = winList.IndexOf(seg.LeftWindows[0]);
                    int winRight = winList.IndexOf(seg.RightWindows[0]);
                    // A pending mull is dropped once either window has left the active list or
                    // another window now sits between them in StartX order.
                    if (winLeft < 0 || winRight < 0 || winLeft + 1 != winRight)
                    {
                        pendingMulls.RemoveAt(i);
                    }
                }

                //Find and add any new pairs.
                for (int i = 1; i < winList.Count; i++)
                {
                    IMulled rightMost = winList[i];
                    IMulled leftMost = winList[i - 1];
                    // bFoundPair stays true only when this neighbour pair has no pending mull yet,
                    // so a continuing pair is not duplicated.
                    bool bFoundPair = true;
                    foreach (Mull item in pendingMulls)
                    {
                        if (item.LeftWindows[0] == leftMost && item.RightWindows[0] == rightMost)
                        {
                            bFoundPair = false;
                            break;
                        }
                    }
                    if (bFoundPair)
                    {
                        // The casts hold because winList is filled only from AWindowset.Windows.
                        Mull vSeg = GenerateVMullSegment(windowSets, (AWindow)leftMost, (AWindow)rightMost, windowSets[0].DataAccess);
                        // GenerateVMullSegment does not set StartY, so the mull starts at the stop
                        // where the pair first became adjacent.
                        vSeg.StartY = sweepLine;
                        pendingMulls.Add(vSeg);
                        lastSegments.Add(vSeg);
                        MullList hSegWithRWin;
                        if (!rightWindowsVSegs.TryGetValue(leftMost, out hSegWithRWin))
                        {
                            hSegWithRWin = new MullList(maxW - 1);
                            rightWindowsVSegs.Add(leftMost, hSegWithRWin);
                        }
                        hSegWithRWin.Add(vSeg);
                    }
                }
            }
            ///Remove Null length segments.
            for (int i = lastSegments.Count - 1; i >= 0; i--)
            {
                // Drops mulls whose pair became adjacent and then separated at stops closer than
                // tol.
                if (Math.Abs(lastSegments[i].Height) < tol)
                {
                    lastSegments.RemoveAt(i);
                }
            }

            //Remove duplicate sets
            for (int i = lastSegments.Count - 1; i >= 0; i--)
            {
                Mull vSeg = lastSegments[i];
                IMulled leftMost = vSeg.LeftWindows[0];
                IMulled rightMost = vSeg.RightWindows[0];
                bool bAbove = false;
                bool bBelow = false;
                // This key is always present, because every mull in lastSegments was registered
                // under its left window when created.
                foreach (Mull rightWindowSeg in rightWindowsVSegs[leftMost])
                {
                    if (rightWindowSeg.RightWindows[0] != rightMost)
                    {
                        // Checks whether another mull leaving the same left window reaches
                        // rightMost through a rightward chain. Its first right window is then
                        // classed below or above this mull by StartY.
                        if (VSegmentHasRightWindow(rightWindowSeg, rightMost, rightWindowsVSegs))
                        {
                            if (rightWindowSeg.RightWindows[0].StartY < vSeg.StartY)
                            {
                                bBelow = true;
                            }
                            else
                            {
                                bAbove = true;
                            }
                            if (bBelow && bAbove)
                            {
                                break;
                            }
                        }
                    }
                }
                // Removed only when such chains exist on both sides, below and above.
                if (bBelow && bAbove)
                {
                    lastSegments.RemoveAt(i);
                }
            }
            return lastSegments;
        }

        /// <summary>
        /// Same sweep as GenerateVMullSegments with the axes swapped. The line moves rightward
        /// through StartX and EndX stops, windows are ordered bottom to top by StartY, and each
        /// mull's Width is its horizontal extent.
        /// </summary>
        public static MullList GenerateHMullSegments(WindowSetList windowSets)
        {
            int maxW = 0;
            //Init Helper data structures.
            foreach (AWindowset ws in windowSets)
            {
                maxW += ws.Windows.Count;
            }
            if (maxW < 2) //Need at least two windows for this algorithm to function.
            {
                return new MullList(0);
            }
            float tol;
            if (windowSets[0].DataAccess.BackendMeasurementType == ManufacturerMeasurementTypes.Metric)
            {
                tol = 0.01f;
            }
            else
            {
                tol = 0.00001f;
            }

            List<float> xForSweep = new List<float>(maxW * 2);
            Dictionary<float, List<IMulled>> winStartsAtX = new Dictionary<float, List<IMulled>>(maxW);
            //Create lists of startPoints.
            foreach (AWindowset ws in windowSets)
            {
                foreach (AWindow win in ws.Windows)
                {
                    InsertInOrder(xForSweep, win.StartX);
                    InsertInOrder(xForSweep, win.EndX);
                    List<IMulled> windowsAtPoint;
                    if (!winStartsAtX.TryGetValue(win.StartX, out windowsAtPoint))
                    {
                        windowsAtPoint = new List<IMulled>(maxW);
                        winStartsAtX.Add(win.StartX, windowsAtPoint);
                    }
                    windowsAtPoint.Add(win);
                }
            }

            //Create lists to count windows and generate Mulls.
            List<IMulled> winList = new List<IMulled>(maxW);
            // Sorting by StartY makes index neighbours i-1 and i the bottom and top windows of a
            // candidate mull.
            IMulledStartYComparer winListComparer = new IMulledStartYComparer();
            MullList pendingMulls = new MullList(maxW - 1);
            MullList lastSegments = new MullList(maxW - 1);
            Dictionary<IMulled, MullList> topWindowsHSegs = new Dictionary<IMulled, MullList>(maxW);

            //Sweep sweepline.
            foreach (float sweepLine in xForSweep)
            {
                //Remove ended segments & Windows.
                for (int i = winList.Count - 1; i >= 0; i--)
                {
                    if (GeneralMath.LessThanOrEqualWithinTolerance(winList[i].EndX, sweepLine, tol))
                    {
                        winList.RemoveAt(i);
                    }
                }
                //Add new Windows.
                if (winStartsAtX.ContainsKey(sweepLine))
                {
                    List<IMulled> winToAdd = winStartsAtX[sweepLine];
                    winList.AddRange(winToAdd);
                    winList.Sort(winListComparer);
                }
                foreach (Mull item in pendingMulls)
                {
                    // Width grows to the current stop, mirroring Height in the vertical sweep.
                    item.Width = sweepLine - item.StartX;
                }
                for (int i = pendingMulls.Count - 1; i >= 0; i--)
                {
                    Mull seg = pendingMulls[i];
                    int winBottom = winList.IndexOf(seg.BottomWindows[0]);
                    int winTop = winList.IndexOf(seg.TopWindows[0]);
                    // Dropped when either window ended or another window now lies between them
                    // vertically.
                    if (winBottom < 0 || winTop < 0 || winBottom + 1 != winTop)
                    {
                        pendingMulls.RemoveAt(i);
                    }
                }

                //Find and add any new pairs.
                for (int i = 1; i < winList.Count; i++)
                {
                    IMulled top = winList[i];
                    IMulled bottom = winList[i - 1];
                    bool bFoundPair = true;
                    foreach (Mull item in pendingMulls)
                    {
                        if (item.BottomWindows[0] == bottom && item.TopWindows[0] == top)
                        {
                            bFoundPair = false;
                            break;
                        }
                    }
                    if (bFoundPair)
                    {
                        // GenerateHMullSegment leaves StartX at the lower window's EndX. The next
                        // line replaces it with the stop where adjacency began.
                        Mull hSeg = GenerateHMullSegment(windowSets, (AWindow)bottom, (AWindow)top, windowSets[0].DataAccess);
                        hSeg.StartX = sweepLine;
                        pendingMulls.Add(hSeg);
                        lastSegments.Add(hSeg);
                        MullList hSegWithBWin;
                        if (!topWindowsHSegs.TryGetValue(bottom, out hSegWithBWin))
                        {
                            hSegWithBWin = new MullList(maxW - 1);
                            topWindowsHSegs.Add(bottom, hSegWithBWin);
                        }
                        hSegWithBWin.Add(hSeg);
                    }
                }
            }
            //Remove Null length segments.
            for (int i = lastSegments.Count - 1; i >= 0; i--)
            {
                // Mulls whose adjacency lasted less than tol along X are discarded.
                if (Math.Abs(lastSegments[i].Width) < tol)
                {
                    lastSegments.RemoveAt(i);
                }
            }

            //Remove duplicate sets
            for (int i = lastSegments.Count - 1; i >= 0; i--)
            {
                Mull hSeg = lastSegments[i];
                IMulled bottom = hSeg.BottomWindows[0];
                IMulled top = hSeg.TopWindows[0];
                bool bRight = false;
                bool bLeft = false;
                // Always present, since each created mull was registered under its bottom window.
                foreach (Mull bottomWindowSeg in topWindowsHSegs[bottom])
                {
                    if (bottomWindowSeg.TopWindows[0] != top)
                    {
                        if (HSegmentHasUpperWindow(bottomWindowSeg, top, topWindowsHSegs))
                        {

                            // The intermediate top window's StartX relative to this mull's start
                            // decides whether the chain lies to the left or right.
                            if (bottomWindowSeg.TopWindows[0].StartX < hSeg.StartX)
                            {
                                bLeft = true;
                            }
                            else
                            {
                                bRight = true;
                            }
                            if (bLeft && bRight)
                            {
                                break;
                            }
                        }
                    }
                }
                if (bLeft && bRight)
                {
                    lastSegments.RemoveAt(i);
                }
            }
            return lastSegments;
        }

        /// <summary>
        /// Builds a blank custom mull with WSID -1, an individually answered custom type, and a
        /// value range of 0 to 25. Both segment generators fall back to it when no window set
        /// supplies a mull.
        /// </summary>
        public static Mull CreateNewCustomMull(MullOrientations or)
        {
            return new Mull(or)
            {
                WSID = -1,
                MullType = MullTypes.Custom,
                MullTypeAnsweredBy = AnsweredBy.Individual,
                QuestionType = MullQuestionTypes.NTypes,
                MinValue = 0,
                MaxValue = 25
            };
        }

        #region Private_Helpers_For_Mull_Generation

        /// <summary>
        /// Inserts NewItem into an ascending list, skipping exact duplicates. Example: inserting 10
        /// into [0, 20] steps past 20, stops at 0, and gives [0, 10, 20]. Inserting 20 changes
        /// nothing, and inserting -5 reaches the final Insert at index 0.
        /// </summary>
        private static void InsertInOrder(List<float> List, float NewItem)
        {
            //Most conditions would have it at the end.
            for (int i = List.Count - 1; i >= 0; i--)
            {
                // Equality here is exact, with no tolerance, so values differing by any amount
                // become separate sweep stops.
                if (List[i] == NewItem)
                {
                    return;
                }
                if (List[i] < NewItem)
                {
                    List.Insert(i + 1, NewItem);
                    return;
                }
            }
            List.Insert(0, NewItem);
        }

        /// <summary>
        /// Depth-first walk that starts at HSeg's top window and follows mulls whose bottom window
        /// is the current window. Returns true as soon as UpperWin is reached.
        /// </summary>
        private static bool HSegmentHasUpperWindow(Mull HSeg, IMulled UpperWin, Dictionary<IMulled, MullList> WindowTopSegs)
        {
            MullList traverse = new MullList();
            traverse.Add(HSeg);
            do
            {
                // traverse is used as a stack: the last entry is popped and its successors are
                // pushed.
                Mull last = traverse[traverse.Count - 1];
                traverse.RemoveAt(traverse.Count - 1);
                IMulled win = last.TopWindows[0];
                if (win == UpperWin)
                {
                    return true;
                }
                MullList nextStep;
                // A window with no upward mulls ends this branch. The loop stops when the stack
                // empties.
                if (WindowTopSegs.TryGetValue(win, out nextStep))
                {
                    traverse.AddRange(nextStep);
                }
            } while (traverse.Count != 0);
            return false;
        }

        /// <summary>
        /// Builds the vertical mull between LeftWindow and RightWindow. It starts from the window
        /// set's stored vertical mull when dataAccess returns one, otherwise from a new custom
        /// mull. The result is filled with the two windows, the gap width and StartX.
        /// </summary>
        private static Mull GenerateVMullSegment(WindowSetList windowSets, AWindow LeftWindow, AWindow RightWindow, IDataAccess dataAccess)
        {
            AWindowset rightHandWindowSet = GetParentWindowSet(windowSets, RightWindow);
            AWindowset leftHandWindowSet = GetParentWindowSet(windowSets, LeftWindow);
            // The right window's set is preferred. The left window's set is used only when the
            // right one has none.
            AWindowset useForThis = rightHandWindowSet ?? leftHandWindowSet;

            Mull result = null;
            if (useForThis != null)
            {
                // Whatever object dataAccess returns is modified directly by the assignments
                // below.
                result = (Mull)dataAccess.GetWindowSetVMull(useForThis.WSID);
            }
            if (result == null)
            {
                result = CreateNewCustomMull(MullOrientations.Vertical);
            }

            // These answer fields are reset whichever source supplied the mull.
            result.MullType = MullTypes.Horizontal;
            result.MullTypeAnsweredBy = AnsweredBy.Individual;
            result.CurrentAnswer = null;
            result.SelectedMullOption = null;

            result.RightWindows.Add(RightWindow);
            result.LeftWindows.Add(LeftWindow);

            // Window sets are recorded only when the two windows belong to different, known sets.
            if (rightHandWindowSet != leftHandWindowSet && rightHandWindowSet != null && leftHandWindowSet != null)
            {
                result.RightWindowSets.Add(rightHandWindowSet);
                result.LeftWindowSets.Add(leftHandWindowSet);
            }

            // The gap is the right window's left edge minus the left window's right edge. Example:
            // EndX 10 and StartX 12 give Value and Width 2, with StartX 10.
            result.Value = RightWindow.StartX - LeftWindow.EndX;
            result.Width = result.Value;
            result.IsCustom = true;
            result.StartX = LeftWindow.EndX;
            return result;
        }

        /// <summary>
        /// Mirror of HSegmentHasUpperWindow for vertical mulls. It follows right windows through
        /// WindowRightSegs until RightWin is found or the stack empties.
        /// </summary>
        private static bool VSegmentHasRightWindow(Mull VSeg, IMulled RightWin, Dictionary<IMulled, MullList> WindowRightSegs)
        {
            MullList traverse = new MullList();
            traverse.Add(VSeg);
            do
            {
                Mull last = traverse[traverse.Count - 1];
                traverse.RemoveAt(traverse.Count - 1);
                IMulled win = last.RightWindows[0];
                if (win == RightWin)
                {
                    return true;
                }
                MullList nextStep;
                if (WindowRightSegs.TryGetValue(win, out nextStep))
                {
                    traverse.AddRange(nextStep);
                }
            } while (traverse.Count != 0);
            return false;
        }

        /// <summary>
        /// Uses the window's own ParentWindowset when set. Otherwise it returns the first set whose
        /// Windows contains it, or null if none does.
        /// </summary>
        private static AWindowset GetParentWindowSet(WindowSetList windowSets, AWindow Win)
        {
            if (Win.ParentWindowset != null)
            {
                return Win.ParentWindowset;
            }
            foreach (AWindowset item in windowSets)
            {
                if (item.Windows.Contains(Win))
                {
                    return item;
                }
            }
            return null;
        }

        /// <summary>
        /// Horizontal counterpart of GenerateVMullSegment. It prefers the upper window's set and
        /// measures the vertical gap between the two windows.
        /// </summary>
        private static Mull GenerateHMullSegment(WindowSetList windowSets, AWindow LowerWindow, AWindow UpperWindow, IDataAccess dataAccess)
        {
            AWindowset topHandWindowSet = GetParentWindowSet(windowSets, UpperWindow);
            AWindowset bottomHandWindowSet = GetParentWindowSet(windowSets, LowerWindow);
            AWindowset useForThis = topHandWindowSet ?? bottomHandWindowSet;

            Mull result = null;
            if (useForThis != null)
            {
                result = (Mull)dataAccess.GetWindowSetHMull(useForThis.WSID);
            }
            if (result == null)
            {
                result = CreateNewCustomMull(MullOrientations.Horizontal);
            }

            result.MullType = MullTypes.Horizontal;
            result.MullTypeAnsweredBy = AnsweredBy.Individual;
            result.CurrentAnswer = null;
            result.SelectedMullOption = null;

            result.TopWindows.Add(UpperWindow);
            result.BottomWindows.Add(LowerWindow);

            if (topHandWindowSet != bottomHandWindowSet && topHandWindowSet != null && bottomHandWindowSet != null)
            {
                result.TopWindowSets.Add(topHandWindowSet);
                result.BottomWindowSets.Add(bottomHandWindowSet);
            }

            // Example: a lower window with EndY 30 and an upper window with StartY 33 give Value
            // and Height 3.
            result.Value = UpperWindow.StartY - LowerWindow.EndY;
            result.Height = result.Value;
            result.IsCustom = true;
            // StartY sits at the lower window's top edge. StartX is assigned by
            // GenerateHMullSegments.
            result.StartY = LowerWindow.EndY;
            return result;
        }

        #endregion
    }
}
