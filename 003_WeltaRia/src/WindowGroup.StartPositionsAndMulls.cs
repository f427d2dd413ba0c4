/*
 * Lays out the window sets, windows, glass and mulls of a window group. It centers stacked sets
 * over the set below them and rebuilds which mulls belong to each set and window. It shifts a set
 * and everything inside it by a delta, and picks the vertical or horizontal mull that separates
 * two sets, together with their order. The PushStartX and PushStartY overloads call each other in
 * turn, set then mull then set, to carry a move to the right or upward, and shared visited lists
 * end the walk. CalculateStartYsV0 stacks the sets that are not custom-mulled and hands
 * custom-mulled sets to CalculateStartYsCustom, which places a set from its X reference and the
 * sets below it and then sizes its bottom mulls from the windows that touch them.
 */
using System;
using System.Collections;
using System.Collections.Generic;

namespace WeltaRia
{

    public partial class WindowGroup : AWindowGroup
    {
        /// <summary>
        /// Gathers the center-stacked sets that have a lower set and moves each one so its middle
        /// lines up with the middle of that lower set. Returns true if any StartX changed. Example:
        /// the lower set has StartX 10 and width 100, and the stacked set has width 60, so its new
        /// StartX is 10 + (100 - 60) / 2 = 30. A stacked set wider than its lower set overhangs it
        /// equally on both sides: with widths 60 below and 100 above, StartX becomes the lower
        /// StartX minus 20.
        /// </summary>
        private bool ApplyCenterStack()
        {
            WindowSetList lCenterStackWSs = new WindowSetList(this.windowSets.Count);
            // Holds the lower set found for each center-stacked set, so the second pass does not
            // have to call GetLowerWindowsetForCenterStack again.
            Dictionary<AWindowset, AWindowset> dLowerWSs = new Dictionary<AWindowset, AWindowset>(this.windowSets.Count);

            foreach (AWindowset lWs in this.windowSets)
            {
                if (lWs.CenterStacked)
                {
                    AWindowset lowerWs = this.GetLowerWindowsetForCenterStack(lWs);
                    if (lowerWs != null)
                    {
                        lCenterStackWSs.Add(lWs);
                        dLowerWSs.Add(lWs, lowerWs);
                    }
                }
            }

            // With no center-stacked set that has a lower set, nothing can move, so the method
            // reports no change.
            if (lCenterStackWSs.Count == 0)
                return false;

            bool changed = false;
            // Sorting by the comparer fixes the order in which sets are centered. That order
            // matters when one stacked set is the lower set of another, because the later set
            // reads the StartX that the earlier one has just been given.
            lCenterStackWSs.Sort(new IMulledStartYComparer());
            foreach (AWindowset lWs in lCenterStackWSs)
            {
                AWindowset lowerWs = dLowerWSs[lWs];
                float lowerWidth = lowerWs.Width;
                // A negative width is treated as 0 on both sides, so the centering offset comes
                // only from the width that is not negative.
                if (lowerWidth < 0f)
                    lowerWidth = 0f;
                float width = lWs.Width;
                if (width < 0f)
                    width = 0f;
                float newStartX = lowerWs.StartX + (lowerWidth - width) / 2f;
                if (newStartX != lWs.StartX)
                {
                    changed = true;
                    lWs.StartX = newStartX;
                }
            }
            return changed;
        }
        
        /// <summary>
        /// Removes all the existing mulls from all the window sets and
        /// adds them to the window group level mull list then reassigns
        /// them to window sets. Will put window group level mulls into 
        /// window sets since the window group level mull list will
        /// be empty.
        /// </summary>
        private void ReplaceAllMulls(MullList NewVMulls, MullList NewHMulls) 
        {
            
            // Clears the group list and every attachment list on each set and window first, so
            // that afterwards they hold only mulls taken from NewVMulls and NewHMulls.
            mulls.Clear();

            foreach (AWindowset ws in windowSets)
            {
                ws.mulls.Clear();
                ws.HmullsCustom.Clear();
                ws.LeftMulls.Clear();
                ws.RightMulls.Clear();


                foreach (AWindow win in ws.Windows)
                {
                    win.TopMulls.Clear();
                    win.BottomMulls.Clear();
                    win.LeftMulls.Clear();
                    win.RightMulls.Clear();
                }
            }


            // Every new mull starts out in the group list. A mull that is later taken into a set's
            // own list is removed again, unless WSMullsInWindowGroup is set.
            mulls.AddRange(NewHMulls);
            mulls.AddRange(NewVMulls);

            foreach (AWindowset wset in windowSets)
            {
                foreach (Mull vMull in NewVMulls)
                {
                    // A set that lies to the left of a vertical mull gets that mull as a right
                    // mull. Because of the else-if, a set listed on both sides of the mull only
                    // gets it as a right mull.
                    if (vMull.LeftWindowSets.Contains(wset))
                    {
                        wset.RightMulls.Add(vMull);
                    }

                    else if (vMull.RightWindowSets.Contains(wset))
                    {
                        wset.LeftMulls.Add(vMull);
                    }
                    

                }


                foreach (AWindow win in wset.Windows)
                {
                    foreach (Mull vMull in NewVMulls)
                    {
                        // Vertical mulls are attached at window level only when the mull has no
                        // set on either side, or when CalculateStartYsVersion is not 0.
                        if ((vMull.RightWindowSets.Count == 0 && vMull.LeftWindowSets.Count == 0) || this.CalculateStartYsVersion != 0)
                        {
                            if (vMull.LeftWindows.Contains(win))
                            {
                                win.RightMulls.Add(vMull);
                            }
                            else if (vMull.RightWindows.Contains(win))
                            {
                                win.LeftMulls.Add(vMull);
                                // A vertical mull on a window's left goes into the set's own list
                                // unless the window is in column zero. AddUnique keeps one entry
                                // per mull even when several windows share it.
                                if (!win.GridPositions.InColumnZero())
                                {
                                    wset.mulls.AddUnique(vMull);                                
                                    if(!WSMullsInWindowGroup)
                                        mulls.Remove(vMull);
                                }
                            }
                        }
                    }

                    foreach (Mull hMull in NewHMulls)
                    {
                        // Horizontal mulls attach the opposite way round: a window listed in the
                        // mull's BottomWindows gets it as a top mull, and a window in TopWindows
                        // gets it as a bottom mull.
                        if (hMull.BottomWindows.Contains(win))
                        {
                            win.TopMulls.Add(hMull);

                        }
                        else if (hMull.TopWindows.Contains(win))
                        {
                            win.BottomMulls.Add(hMull);
                            // Only the bottom mulls of windows outside row zero are moved into the
                            // set's list.
                            if (!win.GridPositions.InRowZero())
                            {
                                wset.mulls.AddUnique(hMull);                         
                                
                                if(!WSMullsInWindowGroup)
                                    mulls.Remove(hMull);
                            }
                        }
                    }
                }
            }
        }

        public sealed override AWindowset GetParentWindowSet(AWindow Win)
        {
            //Use the window's parent window set if it is defined, otherwise
            //look through the window sets in the window group for the given window
            if (Win.ParentWindowset != null)
                return Win.ParentWindowset;
            else
            {
                foreach (AWindowset WS in windowSets)
                    if (WS.Windows.Contains(Win))
                        return WS;
                // Returns null when the window has no ParentWindowset and no set lists it, so
                // callers must handle null.
                return null;
            }
        }

        /// <summary>
        /// Moves a set to NewStartX and shifts its windows, sub-units, glass and stacking
        /// connection points by the same amount. Example: StartX goes from 20 to 50, so Diff is 30
        /// and every contained item's X grows by 30. If the value is unchanged, nothing happens.
        /// </summary>
        private void SetStartX(AWindowset WS, float NewStartX)
        {
            if (WS.StartX != NewStartX)
            {
                float Diff = NewStartX - WS.StartX;

                WS.StartX = NewStartX;

                // Each call gets its own empty GlassList. The once-per-glass guard therefore works
                // inside the Windows walk and inside the SubUnits walk separately.
                AdjustStartX(WS.Windows, Diff, new GlassList());
                AdjustStartX(WS.SubUnits, Diff, new GlassList());
                

                foreach (Point p in WS.StackingConnectionPoints)
                {
                    p.X += Diff;
                }

            }
        }
        
        /// <summary>
        /// The Y counterpart of SetStartX. It writes StartY first and then shifts the windows,
        /// sub-units and connection points by the difference.
        /// </summary>
        private void SetStartY(AWindowset WS, float NewStartY)
        {
            if (WS.StartY != NewStartY)
            {
                float Diff = NewStartY - WS.StartY;

                WS.StartY = NewStartY;

                AdjustStartY(WS.Windows, Diff);
                AdjustStartY(WS.SubUnits, Diff);

                foreach (Point p in WS.StackingConnectionPoints)
                {
                    p.Y += Diff;
                }

            }
        }
        
        /// <summary>
        /// Adds Diff to each window and to each glass of that window, then recurses into the
        /// window's sub-units. No visited list is kept here.
        /// </summary>
        private void AdjustStartY(WindowList Windows, float Diff)
        {
            foreach (AWindow win in Windows)
            {
                win.StartY += Diff;

                foreach (Glass g in win.glass)
                {
                    g.StartY += Diff;
                }

                AdjustStartY(win.SubUnits, Diff);
            }
        }

        /// <summary>
        /// AlreadyAdjusted is passed down through the recursion, so a glass reachable from several
        /// windows or sub-units is moved only once. Windows themselves are not checked against any
        /// list.
        /// </summary>
        private void AdjustStartX(WindowList Windows, float Diff, GlassList AlreadyAdjusted)
        {
            foreach (AWindow win in Windows)
            {
                win.StartX += Diff;

                foreach (Glass g in win.glass)
                {
                    if (!AlreadyAdjusted.Contains(g))
                    {
                        AlreadyAdjusted.Add(g);
                        g.StartX += Diff;
                    }
                }

                AdjustStartX(win.SubUnits, Diff, AlreadyAdjusted);
            }
        }
        
        /// <summary>
        /// Chooses the vertical mull between two sets, with the left set first in the returned
        /// pair. It tries a mull attached to both sets, then FindClosestVMull. If neither finds
        /// one, it builds a pair with no mull, ordered by StartX.
        /// </summary>
        private WSPairVMull GetVMullBetween(AWindowset WS1, AWindowset WS2, 
                                          bool AnyVMullChangedWidth, List<AWindowset> lWSMovedX)
        {
            WSPairVMull DesiredVMull = FindSharedVMull(WS1, WS2);

            if (DesiredVMull == null)
            {            
                DesiredVMull = FindClosestVMull(WS1, WS2);
                
                if (DesiredVMull == null)
                {
                    bool ShouldBeReversed = false;

                    // When both sets share a StartX, their previous positions decide the order. If
                    // either PreviousBox is null, WS1 stays on the left.
                    if (WS1.StartX == WS2.StartX)
                    {
                        if (WS1.PreviousBox != null && WS2.PreviousBox != null)
                        {
                            if (WS2.PreviousBox.StartX < WS1.PreviousBox.StartX)
                            {
                                ShouldBeReversed = true;
                            }
                        }
                    }
                    else
                    {
                        if (WS2.StartX < WS1.StartX)
                            ShouldBeReversed = true;
                    }

                    if (ShouldBeReversed)
                    {
                        DesiredVMull = new WSPairVMull(WS2, WS1, null);
                    }
                    else
                    {
                        DesiredVMull = new WSPairVMull(WS1, WS2, null);
                    }
                }
            }

            // P065QN - Center stacked WS not having widths updated
            if (DesiredVMull.Mull != null)
            {
                // The mull's current width is kept fixed only when the mull is not custom or was
                // not answered by the user, and only when neither set is in lWSMovedX.
                if ((!DesiredVMull.Mull.IsCustom || DesiredVMull.Mull.AnsweredBy != AnsweredBy.User)
                    && !lWSMovedX.Contains(WS1) && !lWSMovedX.Contains(WS2))
                {
                    // Example: AnyVMullChangedWidth is true and the mull's width equals its
                    // previous width of 2, so no fixed width is set. If the width were 3 against a
                    // previous 2, FixedWidth would become 3.
                    if (!AnyVMullChangedWidth || DesiredVMull.Mull.PreviousBox == null
                        || DesiredVMull.Mull.Width != DesiredVMull.Mull.PreviousBox.Width)
                    {
                        DesiredVMull.FixedWidth = DesiredVMull.Mull.Width;
                    }
                }
            }

            return DesiredVMull;
        }

        /// <summary>
        /// The horizontal mirror of GetVMullBetween. The lower set, the one with the smaller
        /// StartY, comes first in the returned pair, and height stands in for width.
        /// </summary>
        private WSPairHMull GetHMullBetween(AWindowset WS1, AWindowset WS2, 
                                 bool AnyHMullChangedHeight, List<AWindowset> lWSMovedY)
        {
            WSPairHMull DesiredHMull = FindSharedHMull(WS1, WS2);

            if (DesiredHMull == null)
            {
                DesiredHMull = FindClosestHMull(WS1, WS2);

                if (DesiredHMull == null)
                {
                    bool ShouldBeReversed = false;

                    // With equal StartY, the previous boxes decide which set is lower. If either
                    // is null, WS1 is taken as the lower set.
                    if (WS1.StartY == WS2.StartY)
                    {
                        if (WS1.PreviousBox != null && WS2.PreviousBox != null)
                        {
                            if (WS2.PreviousBox.StartY < WS1.PreviousBox.StartY)
                            {
                                ShouldBeReversed = true;
                            }
                        }
                    }
                    else
                    {
                        if (WS2.StartY < WS1.StartY)
                            ShouldBeReversed = true;
                    }

                    if (ShouldBeReversed)
                    {
                        DesiredHMull = new WSPairHMull(WS2, WS1, null);
                    }
                    else
                    {
                        DesiredHMull = new WSPairHMull(WS1, WS2, null);
                    }
                }
            }

            if (DesiredHMull.Mull != null)
            {
                if ((!DesiredHMull.Mull.IsCustom || DesiredHMull.Mull.AnsweredBy != AnsweredBy.User)
                    && !lWSMovedY.Contains(WS1) && !lWSMovedY.Contains(WS2))
                {
                    // Example: AnyHMullChangedHeight is false, so FixedHeight is set whatever the
                    // previous height was, provided the custom and moved-set checks above pass.
                    if (!AnyHMullChangedHeight || DesiredHMull.Mull.PreviousBox == null 
                        || DesiredHMull.Mull.Height != DesiredHMull.Mull.PreviousBox.Height)
                    {
                        DesiredHMull.FixedHeight = DesiredHMull.Mull.Height;
                    }
                }
            }

            return DesiredHMull;
        }
        
        /// <summary>
        /// Looks for a mull that is WS1's top mull and WS2's bottom mull, so WS1 is below WS2.
        /// Failing that, it checks the reverse. The set under the mull always comes first, and
        /// MullAttachedToBoth is set.
        /// </summary>
        private WSPairHMull FindSharedHMull(AWindowset WS1, AWindowset WS2)
        {
            MullList WS1TopMulls = WS1.TopMulls;
            MullList WS2BottomMulls = WS2.BottomMulls;

            foreach (Mull m in WS1TopMulls)
            {
                if (WS2BottomMulls.Contains(m))
                {
                    return new WSPairHMull(WS1, WS2, m) { MullAttachedToBoth = true };
                }
            }

            MullList WS2TopMulls = WS2.TopMulls;
            MullList WS1BottomMulls = WS1.BottomMulls;

            foreach (Mull m in WS2TopMulls)
            {
                if (WS1BottomMulls.Contains(m))
                {
                    return new WSPairHMull(WS2, WS1, m) { MullAttachedToBoth = true };
                }
            }

            return null;
        }
        
        /// <summary>
        /// Checks WS1's right mulls against WS2's left mulls first, then the reverse. The set left
        /// of the mull comes first.
        /// </summary>
        private WSPairVMull FindSharedVMull(AWindowset WS1, AWindowset WS2)
        {
            foreach (Mull m in WS1.RightMulls)
            {
                if (WS2.LeftMulls.Contains(m))
                {
                    return new WSPairVMull(WS1, WS2, m) { MullAttachedToBoth = true };
                }
            }

            foreach (Mull m in WS2.RightMulls)
            {
                if (WS1.LeftMulls.Contains(m))
                {
                    return new WSPairVMull(WS2, WS1, m) { MullAttachedToBoth = true };
                }
            }

            return null;
        }

        /// <summary>
        /// First walks right from WS1. For each mull, it takes the sets on the mull's right and
        /// then those sets' right mulls. If it reaches one of WS2's left mulls, the two sets are
        /// mulled with at least one set between them.
        /// </summary>
        private WSPairVMull FindClosestVMull(AWindowset WS1, AWindowset WS2)
        {
            //Check if it needs to have two mulls between them
            if (WS2.LeftMulls.Count != 0)
            {
                // The list grows while the index loop runs, so newly found mulls are visited too.
                // AddUnique keeps a mull from being queued twice, which ends the walk on cycles.
                MullList WS1MullsRight = new MullList(WS1.RightMulls);
                for (int i = 0; i < WS1MullsRight.Count; i++ )
                {                   
                    foreach(IMulled im in WS1MullsRight[i].RightWindowSets)
                    {
                        foreach (Mull m in im.RightMulls)
                        {
                            if (WS2.LeftMulls.Contains(m))
                            {                               
                                return new WSPairVMull(WS1, WS2, m) { MulledWithWSInBetween = true };
                            }
                            WS1MullsRight.AddUnique(m);
                        }
                    }
                }
            }

            //Check if it needs to have two mulls between them in the other orientation
            if (WS1.LeftMulls.Count != 0)
            {
                // The same walk starting from WS2, for the case where WS2 is the left-hand set.
                MullList WS2MullsRight = new MullList(WS2.RightMulls);
                for (int i = 0; i < WS2MullsRight.Count; i++)
                {
                    foreach (IMulled im in WS2MullsRight[i].RightWindowSets)
                    {
                        foreach (Mull m in im.RightMulls)
                        {
                            if (WS1.LeftMulls.Contains(m))
                            {                               
                                return new WSPairVMull(WS2, WS1, m) { MulledWithWSInBetween = true };
                            }
                            WS2MullsRight.AddUnique(m);
                        }
                    }
                }
            }
            //P126CL - WS and Single Wall Layouts
            WSPairVMull DesiredMullAndOrientation = null;

            // Fallback ranking. The first candidate is always taken. After that, a mull that
            // overlaps the other set in Y replaces a non-overlapping choice, and among
            // non-overlapping choices the smaller StartY distance wins. Once an overlapping mull
            // is chosen, nothing later replaces it.
            bool DesiredMullOverlapsWS = false;

            double ClosestDistance = 0;

            // When both StartX values are equal, both blocks run, and the second block's
            // candidates compete with the first block's choice.
            bool CheckingWS1Left = WS1.StartX <= WS2.StartX;
            bool CheckingWS2Left = WS2.StartX <= WS1.StartX;

            if (CheckingWS1Left)
            {
                foreach (Mull VMull in WS1.RightMulls)
                {
                    bool CurrentMullOverlapsWS = OverlapYs(VMull, WS2);
                    // Example: candidate A does not overlap and is 10 away, then B does not
                    // overlap and is 4 away, so B is chosen. C overlaps and is 50 away, so C is
                    // chosen. D overlaps and is 0 away, but C stays.
                    double CurrentDistance = Math.Abs(VMull.StartY - WS2.StartY);

                    bool ShouldSetAsDesired = DesiredMullAndOrientation == null;

                    if (!ShouldSetAsDesired)
                        ShouldSetAsDesired = CurrentMullOverlapsWS && !DesiredMullOverlapsWS;

                    if (!ShouldSetAsDesired)
                        ShouldSetAsDesired = !DesiredMullOverlapsWS && CurrentDistance < ClosestDistance;

                    if (ShouldSetAsDesired)
                    {
                        DesiredMullOverlapsWS = CurrentMullOverlapsWS;
                        ClosestDistance = CurrentDistance;
                        DesiredMullAndOrientation = new WSPairVMull(WS1, WS2, VMull);
                    }
                }

                foreach (Mull VMull in WS2.LeftMulls)
                {
                    bool CurrentMullOverlapsWS = OverlapYs(VMull, WS1);
                    double CurrentDistance = Math.Abs(VMull.StartY - WS1.StartY);

                    bool ShouldSetAsDesired = DesiredMullAndOrientation == null;

                    if (!ShouldSetAsDesired)
                        ShouldSetAsDesired = CurrentMullOverlapsWS && !DesiredMullOverlapsWS;

                    if (!ShouldSetAsDesired)
                        ShouldSetAsDesired = !DesiredMullOverlapsWS && CurrentDistance < ClosestDistance;

                    if (ShouldSetAsDesired)
                    {
                        DesiredMullOverlapsWS = CurrentMullOverlapsWS;
                        ClosestDistance = CurrentDistance;
                        DesiredMullAndOrientation = new WSPairVMull(WS1, WS2, VMull);
                    }
                }
            }

            if (CheckingWS2Left)
            {
                foreach (Mull VMull in WS2.RightMulls)
                {
                    bool CurrentMullOverlapsWS = OverlapYs(VMull, WS1);
                    double CurrentDistance = Math.Abs(VMull.StartY - WS1.StartY);

                    bool ShouldSetAsDesired = DesiredMullAndOrientation == null;

                    if (!ShouldSetAsDesired)
                        ShouldSetAsDesired = CurrentMullOverlapsWS && !DesiredMullOverlapsWS;

                    if (!ShouldSetAsDesired)
                        ShouldSetAsDesired = !DesiredMullOverlapsWS && CurrentDistance < ClosestDistance;

                    if (ShouldSetAsDesired)
                    {
                        DesiredMullOverlapsWS = CurrentMullOverlapsWS;
                        ClosestDistance = CurrentDistance;
                        DesiredMullAndOrientation = new WSPairVMull(WS2, WS1, VMull);
                    }
                }

                foreach (Mull VMull in WS1.LeftMulls)
                {
                    bool CurrentMullOverlapsWS = OverlapYs(VMull, WS2);
                    double CurrentDistance = Math.Abs(VMull.StartY - WS2.StartY);

                    bool ShouldSetAsDesired = DesiredMullAndOrientation == null;

                    if (!ShouldSetAsDesired)
                        ShouldSetAsDesired = CurrentMullOverlapsWS && !DesiredMullOverlapsWS;

                    if (!ShouldSetAsDesired)
                        ShouldSetAsDesired = !DesiredMullOverlapsWS && CurrentDistance < ClosestDistance;

                    if (ShouldSetAsDesired)
                    {
                        DesiredMullOverlapsWS = CurrentMullOverlapsWS;
                        ClosestDistance = CurrentDistance;
                        DesiredMullAndOrientation = new WSPairVMull(WS2, WS1, VMull);
                    }
                }
            }

            // Null when neither set has a mull on the sides that were checked.
            return DesiredMullAndOrientation;
        }

        /// <summary>
        /// The horizontal mirror of FindClosestVMull. It walks upward from the lower set through
        /// its top mulls and the sets above them. The fallback compares X overlap and StartX
        /// distance.
        /// </summary>
        private WSPairHMull FindClosestHMull(AWindowset WS1, AWindowset WS2)
        {
            //Check if it needs to have two mulls between them
            MullList WS2BottomMulls = WS2.BottomMulls;
            if (WS2BottomMulls.Count != 0)
            {
                MullList WS1MullsTop = new MullList(WS1.TopMulls);
                for (int i = 0; i < WS1MullsTop.Count; i++ )
                {                   
                    foreach(IMulled im in WS1MullsTop[i].TopWindowSets)
                    {
                        foreach (Mull m in im.TopMulls)
                        {
                            if (WS2BottomMulls.Contains(m))
                            {                               
                                return new WSPairHMull(WS1, WS2, m) { MulledWithWSInBetween = true };
                            }
                            WS1MullsTop.AddUnique(m);
                        }
                    }
                }
            }

            //Check if it needs to have two mulls between them in the other orientation
            MullList WS1BottomMulls = WS1.BottomMulls;
            if (WS1BottomMulls.Count != 0)
            {
                MullList WS2MullsTop = new MullList(WS2.TopMulls);
                for (int i = 0; i < WS2MullsTop.Count; i++)
                {
                    foreach (IMulled im in WS2MullsTop[i].TopWindowSets)
                    {
                        foreach (Mull m in im.TopMulls)
                        {
                            if (WS1BottomMulls.Contains(m))
                            {                               
                                return new WSPairHMull(WS2, WS1, m) { MulledWithWSInBetween = true };
                            }
                            WS2MullsTop.AddUnique(m);
                        }
                    }
                }
            }

            //P126CL - WS and Single Wall Layouts
            WSPairHMull DesiredMullAndOrientation = null;
            bool DesiredMullOverlapsWS = false;
            double ClosestDistance = 0;

            // Equal StartY values enable both blocks, as in the vertical case.
            bool CheckingWS1Top = WS1.StartY <= WS2.StartY;
            bool CheckingWS2Top = WS2.StartY <= WS1.StartY;

            if (CheckingWS1Top)
            {
                foreach (Mull HMull in WS1.TopMulls)
                {
                    bool CurrentMullOverlapsWS = OverlapXs(HMull, WS2);
                    double CurrentDistance = Math.Abs(HMull.StartX - WS2.StartX);

                    bool ShouldSetAsDesired = DesiredMullAndOrientation == null;

                    if (!ShouldSetAsDesired)
                        ShouldSetAsDesired = CurrentMullOverlapsWS && !DesiredMullOverlapsWS;

                    if (!ShouldSetAsDesired)
                        ShouldSetAsDesired = !DesiredMullOverlapsWS && CurrentDistance < ClosestDistance;

                    if (ShouldSetAsDesired)
                    {
                        DesiredMullOverlapsWS = CurrentMullOverlapsWS;
                        ClosestDistance = CurrentDistance;
                        DesiredMullAndOrientation = new WSPairHMull(WS1, WS2, HMull);
                    }
                }

                foreach (Mull HMull in WS2.BottomMulls)
                {
                    bool CurrentMullOverlapsWS = OverlapXs(HMull, WS1);
                    double CurrentDistance = Math.Abs(HMull.StartX - WS1.StartX);

                    bool ShouldSetAsDesired = DesiredMullAndOrientation == null;

                    if (!ShouldSetAsDesired)
                        ShouldSetAsDesired = CurrentMullOverlapsWS && !DesiredMullOverlapsWS;

                    if (!ShouldSetAsDesired)
                        ShouldSetAsDesired = !DesiredMullOverlapsWS && CurrentDistance < ClosestDistance;

                    if (ShouldSetAsDesired)
                    {
                        DesiredMullOverlapsWS = CurrentMullOverlapsWS;
                        ClosestDistance = CurrentDistance;
                        DesiredMullAndOrientation = new WSPairHMull(WS1, WS2, HMull);
                    }
                }
            }

            if (CheckingWS2Top)
            {
                foreach (Mull HMull in WS2.TopMulls)
                {
                    bool CurrentMullOverlapsWS = OverlapXs(HMull, WS1);
                    double CurrentDistance = Math.Abs(HMull.StartX - WS1.StartX);

                    bool ShouldSetAsDesired = DesiredMullAndOrientation == null;

                    if (!ShouldSetAsDesired)
                        ShouldSetAsDesired = CurrentMullOverlapsWS && !DesiredMullOverlapsWS;

                    if (!ShouldSetAsDesired)
                        ShouldSetAsDesired = !DesiredMullOverlapsWS && CurrentDistance < ClosestDistance;

                    if (ShouldSetAsDesired)
                    {
                        DesiredMullOverlapsWS = CurrentMullOverlapsWS;
                        ClosestDistance = CurrentDistance;
                        DesiredMullAndOrientation = new WSPairHMull(WS2, WS1, HMull);
                    }
                }

                foreach (Mull HMull in WS1.BottomMulls)
                {
                    bool CurrentMullOverlapsWS = OverlapXs(HMull, WS2);
                    double CurrentDistance = Math.Abs(HMull.StartX - WS2.StartX);

                    bool ShouldSetAsDesired = DesiredMullAndOrientation == null;

                    if (!ShouldSetAsDesired)
                        ShouldSetAsDesired = CurrentMullOverlapsWS && !DesiredMullOverlapsWS;

                    if (!ShouldSetAsDesired)
                        ShouldSetAsDesired = !DesiredMullOverlapsWS && CurrentDistance < ClosestDistance;

                    if (ShouldSetAsDesired)
                    {
                        DesiredMullOverlapsWS = CurrentMullOverlapsWS;
                        ClosestDistance = CurrentDistance;
                        DesiredMullAndOrientation = new WSPairHMull(WS2, WS1, HMull);
                    }
                }
            }
            return DesiredMullAndOrientation;
        }
        /// <summary>
        /// Treats both spans as closed intervals, so touching ends count as overlap. Example: a
        /// mull spanning Y 0 to 10 and a set starting at 10 overlap.
        /// </summary>
        private bool OverlapYs(Mull Mull, IMulled WS)
        {
            return (Mull.StartY <= WS.StartY && Mull.EndY >= WS.StartY) ||
                   (WS.StartY <= Mull.StartY && WS.EndY >= Mull.StartY);
        }
        /// <summary>
        /// The X version of OverlapYs, with the same inclusive edges.
        /// </summary>
        private bool OverlapXs(Mull Mull, IMulled WS)
        {
            return (Mull.StartX <= WS.StartX && Mull.EndX >= WS.StartX) ||
                   (WS.StartX <= Mull.StartX && WS.EndX >= Mull.StartX);
        }

        /// <summary>
        /// WS must be an AWindowset, because the cast throws otherwise. A set is marked as pushed
        /// even when its StartX already matches. Any later push that reaches it in the same run is
        /// then ignored.
        /// </summary>
        private void PushStartX(IMulled WS, float NewStartX,
                                MulledList PushedWSs, MullList PushedMulls)
        {
            
            if (!PushedWSs.Contains(WS))
            {
                PushedWSs.Add(WS);

                if (WS.StartX != NewStartX)
                {
                    SetStartX((AWindowset)WS, NewStartX);

                    // After the move, each non-custom right mull is pushed to the set's new EndX.
                    // Custom mulls stop the chain on this side.
                    foreach (Mull m in WS.RightMulls)
                    {
                        if (!m.IsCustom)
                        {
                            PushStartX(m, WS.EndX, PushedWSs, PushedMulls);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Moves the mull through SetStartXAndXCenter, then pushes every set on its right to the
        /// mull's new EndX. Example: a set now ends at 120, so its right mull starts at 120, and
        /// the set beyond it starts at that mull's EndX.
        /// </summary>
        private void PushStartX(Mull Mull, float NewStartX, 
                                MulledList PushedWSs, MullList PushedMulls)
        {
            if (!PushedMulls.Contains(Mull))
            {
                PushedMulls.Add(Mull);

                if (Mull.StartX != NewStartX)
                {
                    Mull.SetStartXAndXCenter(NewStartX);

                    foreach (IMulled WS in Mull.RightWindowSets)
                    {
                        PushStartX(WS, Mull.EndX, PushedWSs, PushedMulls);
                    }
                }
            }
        }

        /// <summary>
        /// The upward counterpart of the set overload of PushStartX. It follows non-custom top
        /// mulls to the set's new EndY.
        /// </summary>
        private void PushStartY(IMulled WS, float NewStartY,
                               MulledList PushedWSs, MullList PushedMulls)
        {
            if (!PushedWSs.Contains(WS))
            {
                PushedWSs.Add(WS);

                if (WS.StartY != NewStartY)
                {
                    SetStartY((AWindowset)WS, NewStartY);

                    foreach (Mull m in WS.TopMulls)
                    {
                        if (!m.IsCustom)
                        {
                            PushStartY(m, WS.EndY, PushedWSs, PushedMulls);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Moves the mull's StartY and then pushes the sets above it to the mull's EndY. The shared
        /// lists keep each item to one visit per run.
        /// </summary>
        private void PushStartY(Mull Mull, float NewStartY,
                               MulledList PushedWSs, MullList PushedMulls)
        {
            if (!PushedMulls.Contains(Mull))
            {
                PushedMulls.Add(Mull);
                
                if (Mull.StartY != NewStartY)
                {
                    Mull.SetStartYAndYCenter(NewStartY);

                    foreach (IMulled WS in Mull.TopWindowSets)
                    {
                        PushStartY(WS, Mull.EndY, PushedWSs, PushedMulls);
                    }
                }
            }
        }
        
        #region CalculateStartY

        /// <summary>
        /// When StartYCalculationsPKManaged is false, stacks the sets in list order from Y 0.
        /// Example: two non-custom sets of heights 100 and 80 with mull height 2 start at 0 and
        /// 102, and the running value ends at 184.
        /// </summary>
        private void CalculateStartYsV0()
        {
            float StartY = 0;
            float MullHeight = 0;

            if (!StartYCalculationsPKManaged)
            {
                foreach (AWindowset WS in windowSets)
                {
                    // Custom-mulled sets are placed by CalculateStartYsCustom and do not advance
                    // the running StartY.
                    if(!WS.CustomMulling)
                    {
                        MullHeight = GetMullHeight(WS);

                        // Without AutoCalculateWindowStartY, the set keeps its position but still
                        // adds its height and mull height to the running StartY.
                        if(WS.AutoCalculateWindowStartY)
                        {
                            WS.StartY = StartY;

                            foreach (AWindow W in WS.Windows)
                            {
                                W.StartY = StartY;

                                if ((W.TopMull != null))
                                {
                                    // A window's top mull is put at the window's StartY plus the
                                    // set's height, not the window's own height.
                                    W.TopMull.StartY = W.StartY + WS.Height;
                                }

                            }

                            foreach (Mull M in WS.mulls)
                            {
                                M.SetStartYAndYCenter(StartY);
                            }
                        }                    

                        StartY = StartY + WS.Height + MullHeight;
                    }
                    else
                    {
                        CalculateStartYsCustom(WS);
                    }
                }
            }

            // The trim runs even when StartYCalculationsPKManaged is true, so custom mulls are
            // trimmed whoever placed the sets.
            foreach (AWindowset WS in windowSets)
            {
                if (WS.CustomMulling)
                {
                    TrimCustomMulls(WS);
                }
            }
        }

        /// <summary>
        /// Modifies the width of the right most bottom mulls in the last row
        /// of this window set so that they do not go outside the window set.
        /// </summary>
        /// <param name="aw">A window set with custom mulling</param>
        private void TrimCustomMulls(AWindowset aw)
        {
            // Only sets with no set to their right are trimmed. Example: a mull at StartX 0 with
            // width 130 under a window at StartX 20 with width 100 ends 10 past X 120, so its
            // width becomes 120.
            if (!HasRightWindowSet(aw))
            {
                AWindow WinInLastRow = GetLastWindow(aw);
                // The BottomMull check gates the loop over BottomMulls.
                if (WinInLastRow.BottomMull != null)
                {
                    foreach(Mull CurrMull in WinInLastRow.BottomMulls)
                    { 
                        float MullRight = CurrMull.StartX + CurrMull.Width;
                        float WSRight = WinInLastRow.Width + WinInLastRow.StartX;
                        if(MullRight > WSRight)
                        {
                            float Diff = MullRight - WSRight;
                            CurrMull.Width = CurrMull.Width - Diff;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Gets the last window in a window set.
        /// </summary>
        /// <param name="aw">The window set</param>
        /// <returns>The window in the last position of the window set</returns>
        private AWindow GetLastWindow(AWindowset aw)
        {
            // Returns the window at index NumberWide - 1. NumberWide must be between 1 and the
            // window count, or the indexer throws.
            return aw.Windows[aw.NumberWide - 1];
        }


        private void CalculateStartYsCustom(AWindowset ws)
        {
            //Always Calculate StartX if not over-ridden
            if (!ws.XOffSetOverRide && (ws.XOffSetRef != null))
            {
                //Calculate StartX off of parent
                //only if window set is first row or reference window set
                //is to left of WS which is the only time we know the 
                //reference is to the left
                if(ws.GridPositions.GetFirstRow() == 0 || IsLeftWindowSet(ws, ws.XOffSetRef))
                {
                    // Example: the reference starts at 0, is 100 wide and has a right mull 2 wide,
                    // so this set starts at 102.
                    ws.StartX = ws.XOffSetRef.StartX + ws.XOffSetRef.Width + GetRightMullWidth(ws.XOffSetRef);
                }
                else //if it's not the first row and the ref WS is to the right or above,
                     //then we need to use the startX of the ref WS to line up first column
                {
                     // Otherwise the set takes the X at which the reference's grid has this set's
                     // first column, so the first columns line up.
                     ws.StartX = GetColumnStartX(ws.XOffSetRef, ws.GridPositions.GetFirstColumn());
                }
                    
                
               
            }

            // Sets in row zero sit at Y 0 unless the offset is overridden. Their bottom mulls are
            // not resized in this branch.
            if (ws.GridPositions.InRowZero() && !ws.YOffSetOverRide)
            {
                ws.StartY = 0;
                foreach (AWindow w in ws.Windows)
                {
                    w.StartY = ws.StartY;
                }
            }
            else if (!ws.YOffSetOverRide)
            {
                //Calculate Y offset

                int FirstRow = ws.GridPositions.GetFirstRow();
                //Find the columns the window set touches in grid
                ArrayList Columns = ws.GridPositions.GetColumns();

                float MaxY = float.MinValue;

                //Get the window sets below the first row
                //which holds all of the window sets above this window set
                foreach (AWindowset BelowWS in this.GetLowerWindowSetsCustom(ws, FirstRow, Columns))
                {
                    // Example: the lower sets reach 0 + 100 + 2 = 102 and 0 + 80 + 2 = 82, so this
                    // set starts at 102.
                    float NextY = BelowWS.StartY + BelowWS.Height + GetMullHeight(BelowWS);
                    if (NextY > MaxY)
                        MaxY = NextY;
                }

                // The sentinel still holding means no lower set was found, so the set starts at 0.
                if (MaxY == float.MinValue)
                    MaxY = 0;

                ws.StartY = MaxY;

                foreach (AWindow w in ws.Windows)
                {
                    w.StartY = ws.StartY;
                    
                    if(w.BottomMull != null)
                    {
                        foreach (Mull m in w.BottomMulls)
                        {
                            // In this branch every bottom mull of the window is resized. The
                            // overridden branch below resizes only the single BottomMull.
                            CalculateBottomMullWidth(m, ws);
                        }
                    }
                }
            }
            else
            {
                //YOffset over-ridden
                foreach (AWindow w in ws.Windows)
                {
                    w.StartY = ws.StartY;

                    if (w.BottomMull != null)
                    {
                        CalculateBottomMullWidth(w.BottomMull, ws);
                    }
                }
                
            }

            if (ws.RightMull != null)
            { 
                CalculateRightMullsSettings(ws, ws.RightMull);
            }

            //Fix the wrapping on the last row
            //Some windows have NewWrap set to true when they should
            //not. This checks for it and set it back to false.
            ws.FillWindowsWrap();

            WindowClassLibTraceHelper.EndDebugTrace(this);
        }

        /// <summary>
        /// Created for P178PA Restore Top Mulls for Intermediate Posts of partial width
        /// Calculates the width and start x of a given mull based on 
        /// the window sets below them.
        /// </summary>
        private void CalculateBottomMullWidth(Mull mull, AWindowset ws)
        {
          // Measures the mull from its current StartX out to the right end of the windows above
          // it, which have it as a bottom mull, and of the windows below it, which have it as a
          // top mull. It keeps the shorter result. Example: StartX 10, windows above end at 110
          // and windows below end at 90, so the width is 80 and StartX is the leftmost X of the
          // windows below. A tie uses the lower side.
          float startX = float.MaxValue;
          float width = 0;
          float widthFromTop = this.CalculateMullWidthFromTop(mull);
          float widthFromBottom = this.CalculateMullWidthFromBottom(mull);
          if (widthFromTop < widthFromBottom)
          {
            width = widthFromTop;
            // A zero width means no window on that side reaches past the mull's StartX, so StartX
            // is set to 0.
            startX = width != 0f ? this.CalculateMullStartXFromTop(mull) : 0f;
          }
          else
          {
            width = widthFromBottom;
            startX = width != 0f ? this.CalculateMullStartXFromBottom(mull) : 0f;
          }
          // Puts the mull directly under the set: its top edge meets the set's StartY.
          mull.StartY = ws.StartY - mull.Height;
          mull.StartX = startX;
          mull.Width = width;
        }

        /// <summary>
        /// Returns the smallest StartX of the windows that have the mull among their BottomMulls.
        /// The caller asks only after finding a nonzero width over the same windows, so the
        /// MaxValue sentinel never reaches the mull.
        /// </summary>
        private float CalculateMullStartXFromTop(Mull mull)
        {
            float startX = float.MaxValue;

            foreach (AWindowset WS in GetAllWindowsetsTouchingBottomMull(mull))
            {
                foreach (AWindow win in WS.Windows)
                {
                    if (!(win.BottomMull is null) && win.BottomMulls.Contains(mull))
                    {
                        if (win.StartX < startX)
                            startX = win.StartX;
                    }
                }
            }

            return startX;
        }

        /// <summary>
        /// The same minimum, taken over the windows that have the mull among their TopMulls.
        /// </summary>
        private float CalculateMullStartXFromBottom(Mull mull)
        {
            float startX = float.MaxValue;

            foreach (AWindowset WS in GetAllWindowsetsTouchingTopMull(mull))
            {
                foreach (AWindow win in WS.Windows)
                {
                    if (!(win.TopMull is null) && win.TopMulls.Contains(mull))
                    {
                        if (win.StartX < startX)
                            startX = win.StartX;
                    }
                }
            }

            return startX;
        }

        /// <summary>
        /// Returns the largest EndX of the windows that have the mull as a bottom mull, minus the
        /// mull's StartX. The result is 0 when there is no such window or none reaches past StartX.
        /// Example: windows end at 60 and 110 and StartX is 10, so the width is 100.
        /// </summary>
        private float CalculateMullWidthFromTop(Mull mull)
        {
            float width = 0;
            float maxEndX = float.MinValue;

            foreach (AWindowset WS in GetAllWindowsetsTouchingBottomMull(mull))
            {                
                foreach (AWindow win in WS.Windows)
                {
                    if (!(win.BottomMull is null) && win.BottomMulls.Contains(mull))
                    {
                        if (maxEndX < win.EndX)
                            maxEndX = win.EndX;
                    }
                }
            }

            if (maxEndX > mull.StartX)
                width = maxEndX - mull.StartX;

            return width;
        }

        /// <summary>
        /// The same measure, taken over the windows that have the mull as a top mull.
        /// </summary>
        private float CalculateMullWidthFromBottom(Mull mull)
        {
            float width = 0;
            float maxEndX = float.MinValue;

            foreach (AWindowset WS in GetAllWindowsetsTouchingTopMull(mull))
            {
                foreach (AWindow win in WS.Windows)
                {
                    if (!(win.TopMull is null) && win.TopMulls.Contains(mull))
                    {
                        if (maxEndX < win.EndX)
                            maxEndX = win.EndX;
                    }
                }
            }

            if (maxEndX > mull.StartX)
                width = maxEndX - mull.StartX;

            return width;
        }

        /// <summary>
        /// Returns each set at most once, in windowSets order, when any of its windows has m among
        /// its BottomMulls. A null m gives an empty list.
        /// </summary>
        public sealed override ArrayList GetAllWindowsetsTouchingBottomMull(Mull m)
        {
            ArrayList WSs = new ArrayList();

            foreach (AWindowset WS in this.windowSets)
            {

                foreach (AWindow win in WS.Windows)
                {
                    if (!(m is null) && !(win.BottomMull is null) && win.BottomMulls.Contains(m))
                    {
                        if (!WSs.Contains(WS))
                            WSs.Add(WS);

                    }
                }
            }

            return WSs;
        }

        /// <summary>
        /// The top-mull counterpart. A window's TopMulls is searched only when its TopMull is not
        /// null.
        /// </summary>
        public sealed override ArrayList GetAllWindowsetsTouchingTopMull(Mull m)
        {
            ArrayList WSs = new ArrayList();

            foreach (AWindowset WS in this.windowSets)
            {

                foreach (AWindow win in WS.Windows)
                {
                    if (!(win.TopMull is null) && win.TopMulls.Contains(m))
                    {
                        if (!WSs.Contains(WS))
                            WSs.Add(WS);

                    }
                }
            }

            return WSs;
        }

        
        /// <summary>
        /// Looks through the units returned by GetBelowUnits for this set's first row and columns.
        /// The result is true for the first window whose span covers the mull's StartX, with the
        /// start included and the end excluded. Example: a window from 0 to 100 does not cover a
        /// mull at X 100.
        /// </summary>
        public sealed override bool HaveWindowBelowMe(Mull m, AWindowset ws)
        {
            bool haveWindowBelow = false;

            foreach (AWindowset belowWS in GetBelowUnits(ws.GridPositions.GetFirstRow(), ws.GridPositions.GetColumns(), ws))
            {                
                foreach (AWindow window in belowWS.Windows)
                {
                    if (window.StartX <= m.StartX && (window.StartX + window.Width) > m.StartX)
                    {
                        haveWindowBelow = true;
                        break;
                    }
                }

                if (haveWindowBelow)
                    break;

            }

            return haveWindowBelow;
        }

        //D118HB, Modify mullion flips to reflect a complete flip, then revert
        //otherwise, there are missing restore mulls which throws off the offsets
        public sealed override bool HasBottomMull(AWindowset aw, Mull mull)
        {
            // Compares only each window's single BottomMull, not its BottomMulls list. The mull
            // must not be null, since Equals is called on it.
            bool contains = false;
            foreach (AWindow w in aw.Windows)
            {
                if (mull.Equals(w.BottomMull))
                {
                    contains = true;
                    break;
                }
            }

            return contains;
        }

        //D138OO - Mullion window group ids are not recalculated correctly, fix determining closest mulls
        public sealed override bool BothMullInSameGroup(Mull m1, Mull m2)
        {
            // Returns true when any entry of mullwindowgroup holds both mulls, and false when that
            // list is null. Passing the same mull twice returns true if any group holds it.
            bool bInGrp = false;
            if (mullwindowgroup != null)
            {
                foreach (AMullWindowGroup item in mullwindowgroup)
                { 
                    if(item.Mulls.Contains(m1) && item.Mulls.Contains(m2))
                    {
                        bInGrp = true;
                        break;
                    }
                }
            }

            return bInGrp;
        }

        #endregion
    }
}
