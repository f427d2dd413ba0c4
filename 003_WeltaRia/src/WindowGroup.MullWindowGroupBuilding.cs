/*
 * Groups the windows of the window sets into mull window groups, which are kept in the shared
 * mullwindowgroup list, so that windows joined by a common mull share one group. The add-to-right,
 * left, lower and upper methods look for a neighbouring window on the far side of a mull. They
 * join that window's group or make a new one through CreateNewMullWindowGroup, and fill its mull
 * list through AddMulls, AddWindowMulls and AddWindowSetMulls, which filter by mull type and the
 * wrap-separately flags. CreateNewMullWindowGroup does not register the group, so each creating
 * caller appends it to mullwindowgroup itself. MergeMullWindowGroups later folds one group that
 * shares a mull into another and reports how many groups it removed.
 */
using WeltaRia.Data;
using System;
using System.Collections;

namespace WeltaRia
{
   public partial class WindowGroup : AWindowGroup
   {
      #region MergeMullWindowGroups
      /// <summary>
      /// Mull window groups should not hae any overlapping mulls
      /// </summary>
      private int MergeMullWindowGroups()
      {
         // Holds the group picked for removal; the removal waits until the enumeration of
         // mullwindowgroup has finished.
         ArrayList deleteList = new ArrayList();
         foreach (AMullWindowGroup mg in mullwindowgroup)
         {
            // The target is the first other group in list order that holds any of mg's mulls; null
            // means mg overlaps nobody and stays as it is.
            AMullWindowGroup mgToMergeMullsWith = GetTargetMullWindowGroup(mg);
            if (mgToMergeMullsWith != null)
            {
               // mg is absorbed into the target: its windows, mulls and window sets are moved
               // over, and mg itself is removed after the loop.
               deleteList.Add(mg);

               foreach (AWindow w in mg.Windows)
               {
                  // A window the target lacks is appended. One it already holds only has its
                  // parent common and wrapping objects repointed to the target's, so those links
                  // match the group that survives.
                  if (!mgToMergeMullsWith.Windows.Contains(w))
                  {
                     mgToMergeMullsWith.Windows.Add(w);
                  }
                  else
                  {
                     w.ParentCommon = mgToMergeMullsWith.CommonDLL;
                     w.ParentWrapping = mgToMergeMullsWith.WrappingDLL;
                  }
               }

               // Mulls are copied without duplicates, so a mull shared by both groups appears once
               // in the target.
               foreach (Mull m in mg.Mulls)
               {
                  if (!mgToMergeMullsWith.Mulls.Contains(m))
                  {
                     mgToMergeMullsWith.Mulls.Add(m);
                  }

               }

               // Each window set of mg drops its links to mg's common and wrapping objects and is
               // listed in both of the target's, so no window set still points at the discarded
               // group.
               foreach (AWindowset aw in mg.CommonDLL.WindowSets)
               {
                  aw.ParentCommon.Remove(mg.CommonDLL);
                  aw.ParentWrapping.Remove(mg.WrappingDLL);
                  mgToMergeMullsWith.WrappingDLL.WindowSets.Add(aw);
                  mgToMergeMullsWith.CommonDLL.WindowSets.Add(aw);

               }
               // Stops after the first merge, so one call merges at most one pair of groups.
               break;

            }
         }
         foreach (AMullWindowGroup deletemg in deleteList)
         {
            mullwindowgroup.Remove(deletemg);
         }
         // Because of the break the count is only 0 or 1; 0 means no two groups shared a mull when
         // the call ran.
         return deleteList.Count;
      }
      #endregion MergeMullWindowGroups

      #region GetTargetMullWindowGroup
      /// <summary>
      /// Searches mullwindowgroup for a group other than mg that has at least one mull in common
      /// with mg. It returns the first such group, or null if mg shares nothing or is the only
      /// group.
      /// </summary>
      private AMullWindowGroup GetTargetMullWindowGroup(AMullWindowGroup mg)
      {
         AMullWindowGroup temp = null;
         foreach (AMullWindowGroup target in mullwindowgroup)
         {
            // Equals keeps mg from matching itself, since every group trivially shares its own
            // mulls.
            if (!target.Equals(mg))
            {
               foreach (Mull m in target.Mulls)
               {
                  if (mg.Mulls.Contains(m))
                  {
                     temp = target;
                     break;
                  }
               }
               if (temp != null)
                  break;
            }
         }
         return temp;
      }
      #endregion GetTargetMullWindowGroup

      #region ValidWindowMull
      /// <summary>
      /// True only for a non-windowset mull when the window's bottom mull exists and is FactoryMull
      /// or None, or is Wrap with LookAtWrapUnitSeparately false, and the window is not wrapped
      /// separately while that flag is set. Example: flag true with a Wrap bottom mull gives false;
      /// flag false with a Wrap bottom mull gives true.
      /// </summary>
      private bool ValidBottomMull(AWindow w, Mull m, bool IsWindowsetMull, bool LookAtWrapUnitSeparately)
      {
         bool result = false;
         if (!IsWindowsetMull)//Bottom Mull
         {
            if (
               ((w.BottomMull != null) && (w.BottomMull.MullType == MullTypes.FactoryMull || w.BottomMull.MullType == MullTypes.None)) ||
               ((w.BottomMull != null) && (w.BottomMull.MullType == MullTypes.Wrap && !LookAtWrapUnitSeparately))
               )
            {
               // With LookAtWrapUnitSeparately false this test always passes. With it true, a
               // window marked WrapUnitSeparately is rejected even for a FactoryMull.
               if (!w.WrapUnitSeparately || !LookAtWrapUnitSeparately)
               {
                  result = true;
               }
            }
         }

         return result;
      }

      /// <summary>
      /// Same rules as ValidBottomMull, applied to the window's top mull; a windowset mull always
      /// gives false.
      /// </summary>
      private bool ValidTopMull(AWindow w, Mull m, bool IsWindowsetMull, bool LookAtWrapUnitSeparately)
      {
         bool result = false;
         if (!IsWindowsetMull)//Top Mull
         {
            if (
            ((w.TopMull != null) && (w.TopMull.MullType == MullTypes.FactoryMull || w.TopMull.MullType == MullTypes.None)) ||
            ((w.TopMull != null) && (w.TopMull.MullType == MullTypes.Wrap && !LookAtWrapUnitSeparately))
              )
            {
               if (!w.WrapUnitSeparately || !LookAtWrapUnitSeparately)
               {
                  result = true;
               }
            }
         }
         return result;
      }
      #endregion ValidWindowMull

      #region AddMullWindowGroup1
      //Passed in Mull is the windowsetMull
      private AMullWindowGroup AddToRightMullWindowGroup(AWindowset aw, AWindow w, Mull m, bool MullIsWindowsetMull, bool LookAtWrapUnitSeparately, Mull WindowsetMull, Mull WindowsetMullOpp, ref int iLineCounter)
      {
         // For a window whose mull m lies toward another window, this finds the window that has m
         // among its left mulls and puts w in that window's group. Failing that, it places w by
         // its bottom mull, then by its top mull, else in a new group. For windowset mulls it
         // joins the group of the window set owning WindowsetMull or makes a new one. A new
         // group's line number comes from iLineCounter, which is advanced.
         AMullWindowGroup mg = null;
         bool found = false;
         // The window path runs only for a plain mull with no windowset mull. So in this branch
         // MullIsWindowsetMull is false, and the ternaries below always pick w.BottomMull or
         // w.TopMull.
         if (!MullIsWindowsetMull && WindowsetMull == null)
         {
            foreach (AWindowset awTemp in windowSets)
            {
               foreach (AWindow windowtemp in awTemp.Windows)
               {//The for loop will find all windows w/ a left mull
                  // A window listing m as a left mull sits across m from w, so the two belong in
                  // one group.
                  if (windowtemp.LeftMulls.Contains(m))
                  {
                     // If that neighbour is not grouped yet, w is placed by its own bottom or top
                     // mull instead of by m.
                     mg = this.GetMullWindowGroupThatContains(windowtemp);
                     //The mull is not found in a mull window group, so add it to the window startX-CenterY
                     if (mg == null)
                     {
                        //Valid Bottom Mull
                        if (ValidBottomMull(w, m, MullIsWindowsetMull, LookAtWrapUnitSeparately))
                        {
                           // Lower placement is tried before upper. AddToLowerMullWindowGroup
                           // creates a group itself when it finds no match, so it hands back a
                           // group.
                           mg = AddToLowerMullWindowGroup(aw, w, MullIsWindowsetMull ? m : w.BottomMull, MullIsWindowsetMull, LookAtWrapUnitSeparately, ref iLineCounter);
                           if (mg == null)//Could not add in equals mull with lower mull window group
                              //Look to add to the upper mull window group
                           {
                              if (ValidTopMull(w, m, MullIsWindowsetMull, LookAtWrapUnitSeparately))
                              {
                                 mg = AddToUpperMullWindowGroup(aw, w, MullIsWindowsetMull ? m : w.TopMull, MullIsWindowsetMull, LookAtWrapUnitSeparately, ref iLineCounter);
                                 if (mg == null)
                                 {
                                    mg = CreateNewMullWindowGroup(aw, w, ref iLineCounter);
                                    AddMulls(mg, m, false, LookAtWrapUnitSeparately, w);
                                    AddWindowMulls(mg, w, LookAtWrapUnitSeparately);
                                    AddWindowSetMulls(mg, w, aw, LookAtWrapUnitSeparately);
                                    if (WindowsetMull != null && !mg.Mulls.Contains(WindowsetMull)) mg.Mulls.Add(WindowsetMull);
                                    mullwindowgroup.Add(mg);
                                 }
                              }
                           }
                        }
                        else if (ValidTopMull(w, m, MullIsWindowsetMull, LookAtWrapUnitSeparately))
                        {
                           mg = AddToUpperMullWindowGroup(aw, w, MullIsWindowsetMull ? m : w.TopMull, MullIsWindowsetMull, LookAtWrapUnitSeparately, ref iLineCounter);
                           if (mg == null)
                           {
                              mg = CreateNewMullWindowGroup(aw, w, ref iLineCounter);
                              AddMulls(mg, m, false, LookAtWrapUnitSeparately, w);
                              AddWindowMulls(mg, w, LookAtWrapUnitSeparately);
                              AddWindowSetMulls(mg, w, aw, LookAtWrapUnitSeparately);
                              if (WindowsetMull != null && !mg.Mulls.Contains(WindowsetMull)) mg.Mulls.Add(WindowsetMull);
                              mullwindowgroup.Add(mg);
                           }
                        }
                        else
                        {
                           // Neither the bottom nor the top mull qualifies, so w starts its own
                           // group holding m plus its filtered window and windowset mulls.
                           mg = CreateNewMullWindowGroup(aw, w, ref iLineCounter);
                           AddMulls(mg, m, false, LookAtWrapUnitSeparately, w);
                           AddWindowMulls(mg, w, LookAtWrapUnitSeparately);
                           AddWindowSetMulls(mg, w, aw, LookAtWrapUnitSeparately);
                           if (WindowsetMull != null && !mg.Mulls.Contains(WindowsetMull)) mg.Mulls.Add(WindowsetMull);
                           mullwindowgroup.Add(mg);
                        }
                     }
                     else
                     {//The mull is already in a mull group, so add the window to the existing mull 
                        //window group if it has not already been added

                        mg.Windows.Add(w);//Try to add window before adding mulls ...
                        // The neighbour's group now gets w, m and w's filtered mulls. The
                        // windowset mull is added only if present and not listed yet.
                        AddMulls(mg, m, false, LookAtWrapUnitSeparately, w);
                        AddWindowMulls(mg, w, LookAtWrapUnitSeparately);
                        AddWindowSetMulls(mg, w, aw, LookAtWrapUnitSeparately);
                        if (WindowsetMull != null && !mg.Mulls.Contains(WindowsetMull)) mg.Mulls.Add(WindowsetMull);
                     }
                     // found makes the inner loop end at the next window that lacks m.
                     found = true;
                     break;
                  }
                  else if (found)
                     break;
               }
            }
         }
         else// Windowset Mull
         {
            // With no groups yet there is nothing to join, so a new group is made below.
            if (mullwindowgroup.Count == 0)
            {
               found = false;
            }
            else
            {
               foreach (AWindowset awTemp in windowSets)
               {
                  // Joins the group that lists this window set in its common object and has
                  // WindowsetMull among its common mulls. The opposite windowset mull is also
                  // recorded so both sides of the set stay with the group.
                  if (awTemp.LeftMulls.Contains(WindowsetMull))
                  {
                     mg = this.GetMullWindowGroupThatContains(awTemp, WindowsetMull);
                     if (mg != null)
                     {
                        //Since the windowset mull belongs to a MullWindowGroup,
                        //we will just add to that group any new window 
                        //that is valid to go in...

                        mg.Windows.Add(w);
                        AddWindowMulls(mg, w, LookAtWrapUnitSeparately);
                        AddWindowSetMulls(mg, w, aw, LookAtWrapUnitSeparately);
                        if (WindowsetMull != null && !mg.Mulls.Contains(WindowsetMull)) mg.Mulls.Add(WindowsetMull);
                        if (WindowsetMullOpp != null && !mg.Mulls.Contains(WindowsetMullOpp)) mg.Mulls.Add(WindowsetMullOpp);
                        found = true;
                        break;
                     }
                  }
               }
            }
            // No window set's group held the windowset mull. The new group gets w's mulls and both
            // windowset mulls, but not m through AddMulls.
            if (!found)
            {
               mg = CreateNewMullWindowGroup(aw, w, ref iLineCounter);
               AddWindowMulls(mg, w, LookAtWrapUnitSeparately);
               AddWindowSetMulls(mg, w, aw, LookAtWrapUnitSeparately);
               if (WindowsetMull != null && !mg.Mulls.Contains(WindowsetMull)) mg.Mulls.Add(WindowsetMull);
               if (WindowsetMullOpp != null && !mg.Mulls.Contains(WindowsetMullOpp)) mg.Mulls.Add(WindowsetMullOpp);
               mullwindowgroup.Add(mg);
            }
         }
         return mg;
      }
      #endregion AddMullWindowGroup1

      #region AddToLeftMullWindowGroup
      //Passed in mull is the windowsetMull
      private AMullWindowGroup AddToLeftMullWindowGroup(AWindowset aw, AWindow w, Mull m, bool MullIsWindowsetMull, bool LookAtWrapUnitSeparately, Mull WindowsetMull, Mull WindowsetMullOpp, ref int iLineCounter)
      {
         // Mirror of AddToRightMullWindowGroup. The neighbour is the window that lists m among its
         // right mulls, and windowset matching uses the window sets' right mulls. Placement order
         // is the same: the neighbour's group, then lower, then upper, then a new group.
         AMullWindowGroup mg = null;
         bool found = false;
         if (!MullIsWindowsetMull && WindowsetMull == null)//WindowStuff
         {
            foreach (AWindowset awTemp in windowSets)
            {
               foreach (AWindow windowtemp in awTemp.Windows)
               {//The for loop will find all windows w/ a right mull
                  // A window listing m as a right mull lies across m from w.
                  if (windowtemp.RightMulls.Contains(m))
                  {
                     mg = this.GetMullWindowGroupThatContains(windowtemp);
                     //The mull is not found in a mull window group, so add it to the window startX-CenterY
                     if (mg == null)
                     {
                        // The neighbour is ungrouped, so w is placed by its own bottom mull if
                        // valid, otherwise by its top mull.
                        if (ValidBottomMull(w, m, MullIsWindowsetMull, LookAtWrapUnitSeparately))
                        {
                           mg = AddToLowerMullWindowGroup(aw, w, MullIsWindowsetMull ? m : w.BottomMull, MullIsWindowsetMull, LookAtWrapUnitSeparately, ref iLineCounter);
                           if (mg == null)
                           {
                              if (ValidTopMull(w, m, MullIsWindowsetMull, LookAtWrapUnitSeparately))
                              {
                                 mg = AddToUpperMullWindowGroup(aw, w, MullIsWindowsetMull ? m : w.TopMull, MullIsWindowsetMull, LookAtWrapUnitSeparately, ref iLineCounter);
                                 if (mg == null)
                                 {
                                    mg = CreateNewMullWindowGroup(aw, w, ref iLineCounter);
                                    AddMulls(mg, m, false, LookAtWrapUnitSeparately, w);
                                    AddWindowMulls(mg, w, LookAtWrapUnitSeparately);
                                    AddWindowSetMulls(mg, w, aw, LookAtWrapUnitSeparately);
                                    if (WindowsetMull != null && !mg.Mulls.Contains(WindowsetMull)) mg.Mulls.Add(WindowsetMull);
                                    mullwindowgroup.Add(mg);
                                 }
                              }
                           }
                        }
                        else if (ValidTopMull(w, m, MullIsWindowsetMull, LookAtWrapUnitSeparately))
                        {
                           mg = AddToUpperMullWindowGroup(aw, w, MullIsWindowsetMull ? m : w.TopMull, MullIsWindowsetMull, LookAtWrapUnitSeparately, ref iLineCounter);
                           if (mg == null)
                           {
                              mg = CreateNewMullWindowGroup(aw, w, ref iLineCounter);
                              AddMulls(mg, m, false, LookAtWrapUnitSeparately, w);
                              AddWindowMulls(mg, w, LookAtWrapUnitSeparately);
                              AddWindowSetMulls(mg, w, aw, LookAtWrapUnitSeparately);
                              if (WindowsetMull != null && !mg.Mulls.Contains(WindowsetMull)) mg.Mulls.Add(WindowsetMull);
                              mullwindowgroup.Add(mg);
                           }
                        }
                        else
                        {
                           // No usable bottom or top mull, so w gets a fresh group numbered from
                           // iLineCounter.
                           mg = CreateNewMullWindowGroup(aw, w, ref iLineCounter);
                           AddMulls(mg, m, false, LookAtWrapUnitSeparately, w);
                           AddWindowMulls(mg, w, LookAtWrapUnitSeparately);
                           AddWindowSetMulls(mg, w, aw, LookAtWrapUnitSeparately);
                           if (WindowsetMull != null && !mg.Mulls.Contains(WindowsetMull)) mg.Mulls.Add(WindowsetMull);
                           mullwindowgroup.Add(mg);
                        }
                     }
                     else
                     {//The mull is already in a mull group, so add the window to the existing mull 
                        //window group if it has not already been added

                        mg.Windows.Add(w);//Try to add window before adding mulls ...
                        // w joins the neighbour's existing group along with m and its filtered
                        // window and windowset mulls.
                        AddMulls(mg, m, false, LookAtWrapUnitSeparately, w);
                        AddWindowMulls(mg, w, LookAtWrapUnitSeparately);
                        AddWindowSetMulls(mg, w, aw, LookAtWrapUnitSeparately);
                        if (WindowsetMull != null && !mg.Mulls.Contains(WindowsetMull)) mg.Mulls.Add(WindowsetMull);
                     }
                     found = true;
                     break;
                  }
                  else if (found)
                     break;
               }
            }
         }
         else//Windowset Mulls
         {
            // An empty group list means no window set can own WindowsetMull yet.
            if (mullwindowgroup.Count == 0)
            {
               found = false;
            }
            else
            {
               foreach (AWindowset awTemp in windowSets)
               {
                  // Only window sets that list WindowsetMull as a right mull are candidates, and
                  // their group must also hold that mull in its common mulls.
                  if (awTemp.RightMulls.Contains(WindowsetMull))
                  {
                     mg = GetMullWindowGroupThatContains(awTemp, WindowsetMull);
                     if (mg != null)
                     {
                        //Since the windowset mull belongs to a MullWindowGroup,
                        //we will just add to that group any new window 
                        //that is valid to go in...

                        mg.Windows.Add(w);
                        AddWindowMulls(mg, w, LookAtWrapUnitSeparately);
                        AddWindowSetMulls(mg, w, aw, LookAtWrapUnitSeparately);
                        if (WindowsetMull != null && !mg.Mulls.Contains(WindowsetMull)) mg.Mulls.Add(WindowsetMull);
                        if (WindowsetMullOpp != null && !mg.Mulls.Contains(WindowsetMullOpp)) mg.Mulls.Add(WindowsetMullOpp);
                        found = true;
                        break;
                     }
                  }
               }
            }


            // Here WindowsetMull is added before the windowset mulls rather than after, so it
            // comes earlier in the new group's mull list.
            if (!found)
            {
               mg = CreateNewMullWindowGroup(aw, w, ref iLineCounter);
               AddWindowMulls(mg, w, LookAtWrapUnitSeparately);
               if (WindowsetMull != null && !mg.Mulls.Contains(WindowsetMull)) mg.Mulls.Add(WindowsetMull);
               AddWindowSetMulls(mg, w, aw, LookAtWrapUnitSeparately);
               if (WindowsetMullOpp != null && !mg.Mulls.Contains(WindowsetMullOpp)) mg.Mulls.Add(WindowsetMullOpp);
               mullwindowgroup.Add(mg);
            }
         }
         return mg;
      }
      #endregion AddToLeftMullWindowGroup

      #region AddToLowerMullWindowGroup
      /// <summary>
      /// Puts w, whose bottom mull is m, into the group of a window whose top mull is m, which is
      /// the window across m from w. If that window is ungrouped, or no window matches, or m is a
      /// windowset mull, it creates, fills and registers a new group. It never returns null,
      /// because CreateNewMullWindowGroup throws rather than return null.
      /// </summary>
      private AMullWindowGroup AddToLowerMullWindowGroup(AWindowset aw, AWindow w, Mull m, bool MullIsWindowsetMull, bool LookAtWrapUnitSeparately, ref int LineNumber)
      {
         AMullWindowGroup mg = null;
         bool found = false;
         if (!MullIsWindowsetMull)
         {
            foreach (AWindowset awTemp in windowSets)
            {
               foreach (AWindow windowtemp in awTemp.Windows)
               {//The for loop will find all windows w/ a top mull
                  // Equals is used, so the match follows Mull's equality, and a null top mull is
                  // skipped.
                  if (windowtemp.TopMull != null && windowtemp.TopMull.Equals(m))
                  {
                     mg = this.GetMullWindowGroupThatContains(windowtemp);
                     //The mull is not found in a mull window group, so add it to the window startX-CenterY
                     if (mg == null)
                     {
                        // The matching window has no group, so the new group holds w, not that
                        // window.
                        mg = CreateNewMullWindowGroup(aw, w, ref LineNumber);
                        AddMulls(mg, m, false, LookAtWrapUnitSeparately, w);
                        AddWindowMulls(mg, w, LookAtWrapUnitSeparately);
                        AddWindowSetMulls(mg, w, aw, LookAtWrapUnitSeparately);
                        mullwindowgroup.Add(mg);
                     }
                     else
                     {//The mull is already in a mull group, so add the window to the existing mull window group if it has not already been added
                        // w joins the other window's group along with m and w's filtered window
                        // and windowset mulls.
                        mg.Windows.Add(w);//Try to add window before adding mulls ...
                        AddMulls(mg, m, false, LookAtWrapUnitSeparately, w);
                        AddWindowMulls(mg, w, LookAtWrapUnitSeparately);
                        AddWindowSetMulls(mg, w, aw, LookAtWrapUnitSeparately);
                     }
                     found = true;
                     break;
                  }
                  else if (found)
                     break;
               }
            }
         }
         //Can only get here if the above for loop didn't find a window w/ the mull in it's' top mull ...
         if (mg == null)
         {
            // Reached when no window had m as its top mull, or when m is a windowset mull.
            mg = CreateNewMullWindowGroup(aw, w, ref LineNumber);
            AddMulls(mg, m, false, LookAtWrapUnitSeparately, w);
            AddWindowMulls(mg, w, LookAtWrapUnitSeparately);
            AddWindowSetMulls(mg, w, aw, LookAtWrapUnitSeparately);
            mullwindowgroup.Add(mg);
         }
         return mg;
      }
      #endregion AddToLowerMullWindowGroup

      #region AddToUpperMullWindowGroup
      /// <summary>
      /// Counterpart of AddToLowerMullWindowGroup for a top mull m: it looks for a window whose
      /// bottom mull is m, joins its group or creates one, and never returns null.
      /// </summary>
      private AMullWindowGroup AddToUpperMullWindowGroup(AWindowset aw, AWindow w, Mull m, bool MullIsWindowsetMull, bool LookAtWrapUnitSeparately, ref int iLineCounter)
      {
         AMullWindowGroup mg = null;
         bool found = false;
         if (!MullIsWindowsetMull)
         {
            foreach (AWindowset awTemp in windowSets)
            {
               foreach (AWindow windowtemp in awTemp.Windows)
               {//The for loop will find all windows w/ a bottom mull
                  // A null bottom mull is skipped before Equals is called.
                  if (windowtemp.BottomMull != null && windowtemp.BottomMull.Equals(m))
                  {
                     mg = this.GetMullWindowGroupThatContains(windowtemp);
                     //The mull is not found in a mull window group, so add it to the window startX-CenterY
                     if (mg == null)
                     {
                        mg = CreateNewMullWindowGroup(aw, w, ref iLineCounter);
                        AddMulls(mg, m, false, LookAtWrapUnitSeparately, w);
                        AddWindowMulls(mg, w, LookAtWrapUnitSeparately);
                        AddWindowSetMulls(mg, w, aw, LookAtWrapUnitSeparately);
                        mullwindowgroup.Add(mg);
                     }
                     else
                     {
                        //The mull is already in a mull group, so add the window to the existing mull window group if it has not already been added
                        mg.Windows.Add(w);
                        // Unlike the lower variant, joining an existing group adds only w and m
                        // here, not w's other window mulls or windowset mulls.
                        AddMulls(mg, m, false, LookAtWrapUnitSeparately, w);
                     }
                     found = true;
                     break;
                  }
                  else if (found)
                     break;
               }
            }
         }
         //Can only get here if the above for loop didn't find a window w/ the mull in it's' bottom mull ...
         if (mg == null)
         {
            // Reached when no window had m as its bottom mull, or when m is a windowset mull; the
            // new group gets m and w's filtered mulls.
            mg = CreateNewMullWindowGroup(aw, w, ref iLineCounter);
            AddMulls(mg, m, false, LookAtWrapUnitSeparately, w);
            AddWindowMulls(mg, w, LookAtWrapUnitSeparately);
            AddWindowSetMulls(mg, w, aw, LookAtWrapUnitSeparately);
            mullwindowgroup.Add(mg);
         }
         return mg;
      }
      #endregion AddToUpperMullWindowGroup

      #region AddMulls
      /// <summary>
      /// Adds m to the group unless it is null, already listed, or reported by MullSplitsWrapping
      /// for this flag.
      /// </summary>
      private void AddMulls(AMullWindowGroup mg, Mull m, bool CheckType, bool LookAtWrapUnitSeparately, AWindow w)
      {//CheckType is used b/c the window LeftMulls and RightMulls can be of any form.  Top and Bottom mulls are one of these types: Straight, Blank, or Wrap
         if (m != null && !mg.Mulls.Contains(m) && !MullSplitsWrapping(m, LookAtWrapUnitSeparately))
         {//This destroys left & right mulls of type particle, diagonal, or image ...
            // Type filtering applies only when CheckType is set and a window is given; otherwise
            // any mull that passed the first test is added.
            if (CheckType && w != null)
            {
               // Allowed types are FactoryMull, None, and Wrap only while LookAtWrapUnitSeparately
               // is false. A window marked WrapUnitSeparately blocks every type when the flag is
               // true. Example: flag true with a Wrap mull is not added; flag false with the same
               // mull is added.
               if ((m.MullType == MullTypes.FactoryMull || m.MullType == MullTypes.None || (m.MullType == MullTypes.Wrap && !LookAtWrapUnitSeparately))
                  && (!w.WrapUnitSeparately || !LookAtWrapUnitSeparately))
               {
                  mg.Mulls.Add(m);
               }
            }
            else
            {
               mg.Mulls.Add(m);
            }
         }
      }
      #endregion AddMulls

      #region AddWindowMulls
      /// <summary>
      /// Adds the window's mulls from all four sides through AddMulls with type checking on. Each
      /// side's collection is read only when that side's single mull property is non-null, so a
      /// side whose single mull is null contributes nothing.
      /// </summary>
      private void AddWindowMulls(AMullWindowGroup mg, AWindow w, bool LookAtWrapUnitSeparately)
      {
         if (w.LeftMull != null)
            foreach (Mull m in w.LeftMulls)
            {
               AddMulls(mg, m, true, LookAtWrapUnitSeparately, w);
            }

         if (w.RightMull != null)
            foreach (Mull m2 in w.RightMulls)
            {
               AddMulls(mg, m2, true, LookAtWrapUnitSeparately, w);
            }

         if (w.TopMull != null)
            foreach (Mull m3 in w.TopMulls)
            {
               AddMulls(mg, m3, true, LookAtWrapUnitSeparately, w);
            }

         if (w.BottomMull != null)
            foreach (Mull m4 in w.BottomMulls)
            {
               AddMulls(mg, m4, true, LookAtWrapUnitSeparately, w);
            }
      }
      #endregion AddWindowMulls

      #region AddWindowSetMulls
      /// <summary>
      /// Adds the window set's left mulls when w is in the set's first column and its right mulls
      /// when w reaches the set's last column. A window spanning every column gets both. AddUnique
      /// keeps the list free of repeats.
      /// </summary>
      private void AddWindowSetMulls(AMullWindowGroup mg, AWindow w, AWindowset aw, bool LookAtWrapUnitSeparately)
      {
         //Don't add here b/c these mulls are displayed on the titles ...
         //for all of these mulls we are calling add because we don't know if the window is the first or the last window ...
         if (WSMullsInWindowGroup)
            return;
         // Columns are judged from grid positions, so order within aw.Windows does not matter.
         if (IsFirstWindow(w, aw))
         {
            foreach (Mull m in aw.LeftMulls)
            {
               if (!MullSplitsWrapping(m, LookAtWrapUnitSeparately))
               {
                  mg.Mulls.AddUnique(m);
               }
            }
         }

         // Not an else: a window can be both first and last and then collects both sides.
         if (IsLastWindow(w, aw))
         {
            foreach (Mull m in aw.RightMulls)
            {
               if (!MullSplitsWrapping(m, LookAtWrapUnitSeparately))
               {
                  mg.Mulls.AddUnique(m);
               }
            }
         }


      }
      #endregion AddWindowSetMulls

      #region LastWindow
      /// <summary>
      /// Takes the highest column over w and every window in aw, then checks whether w occupies it.
      /// Example: windows in columns {0} and {1, 2} give a maximum of 2, so only the second window
      /// is last. If aw has no windows, w is last by its own maximum.
      /// </summary>
      public sealed override bool IsLastWindow(AWindow w, AWindowset aw)
      {
         bool result = false;
         // A window is last when its grid positions include the highest column of any window in
         // the window set.
         var maxColumn = w.GridPositions.GetMaxColumn();
         // The running maximum starts from w's own columns, so a w that is not in aw can still be
         // last.
         foreach (AWindow wTemp in aw.Windows)
         {
            var column = wTemp.GridPositions.GetMaxColumn();
            if (column > maxColumn)
               maxColumn = column;
         }
         if (w.GridPositions.HasColumn(maxColumn))
         {
            result = true;
         }
         return result;
      }
      #endregion LastWindow

      #region FirstWindow
      /// <summary>
      /// First means occupying grid column 0; aw plays no part in the test.
      /// </summary>
      public sealed override bool IsFirstWindow(AWindow w, AWindowset aw)
      {
         bool result = false;
         if (w.GridPositions.HasColumn(0))
         {
            result = true;
         }
         return result;
      }
      #endregion FirstWindow

      #region CreateNewMullWindowGroup
      /// <summary>
      /// Obtains a group from odataaccess keyed by the window's WrapID, WID and the set's WSID. It
      /// stamps the group with the current line number and rotation angle and seeds it with w. The
      /// group is not added to mullwindowgroup; every caller does that. Example: LineNumber 3 gives
      /// the group 3 and leaves the caller's counter at 4.
      /// </summary>
      private AMullWindowGroup CreateNewMullWindowGroup(AWindowset aw, AWindow w, ref int LineNumber)
      {
         AMullWindowGroup mg = (AMullWindowGroup)odataaccess.GetMullWindowGroup(w.WrapID, w.WID, aw.WSID);
         mg.LineNumber = LineNumber;
         mg.CommonDLL.RotationAngle = RotationAngle;
         mg.Windows.Add(w);
         // The counter is passed by ref, so the next group created in the same pass gets the next
         // number.
         LineNumber++;
         return mg;
      }
      #endregion CreateNewMullWindowGroup

      #region GetMullWindowGroupThatContains
      /// <summary>
      /// Returns the first group whose common object lists both the window set and the mull, or
      /// null; a group with only one of the two does not match.
      /// </summary>
      private AMullWindowGroup GetMullWindowGroupThatContains(AWindowset aw, Mull mull)
      {
         AMullWindowGroup wGroup = null;
         if (mullwindowgroup.Count > 0)
         {
            foreach (AMullWindowGroup mg in mullwindowgroup)
            {
               if (mg.CommonDLL.WindowSets.Contains(aw))
               {
                  if (mg.CommonDLL.Mulls.Contains(mull))
                  {
                     wGroup = mg;
                     break;
                  }
               }
            }
         }
         return wGroup;
      }

      /// <summary>
      /// Returns the first group in list order whose Windows contains w, or null if w is in no
      /// group yet.
      /// </summary>
      private AMullWindowGroup GetMullWindowGroupThatContains(AWindow w)
      {
         AMullWindowGroup wGroup = null;
         if (mullwindowgroup.Count > 0)
         {
            foreach (AMullWindowGroup mg in mullwindowgroup)
            {
               if (mg.Windows.Contains(w))
               {
                  wGroup = mg;
                  break;
               }
            }
         }
         return wGroup;
      }
      #endregion GetMullWindowGroupThatContains

      /// <summary>
      /// Sets the group's start corner to the smallest StartX and StartY over its windows.
      /// </summary>
      private void CalculateSize(AMullWindowGroup mg)
      {
         mg.StartX = GetSmallestStartX(mg);
         mg.StartY = GetSmallestStartY(mg);
         mg.EndX = GetEndX(mg);
         mg.EndY = GetEndY(mg);
      }

      private float GetEndX(AMullWindowGroup mg)
      {
         float max = 0;
         return max;
      }

      private float GetEndY(AMullWindowGroup mg)
      {
         float max = 0;
         return max;
      }

      /// <summary>
      /// Minimum StartX over the group's windows; an empty group gives float.MaxValue.
      /// </summary>
      private float GetSmallestStartX(AMullWindowGroup mg)
      {
         float min = float.MaxValue;
         foreach (AWindow w in mg.Windows)
         {
            if (w.StartX < min)
            {
               min = w.StartX;
            }
         }
         return min;
      }

      /// <summary>
      /// Minimum StartY over the group's windows; an empty group gives float.MaxValue.
      /// </summary>
      private float GetSmallestStartY(AMullWindowGroup mg)
      {
         float min = float.MaxValue;
         foreach (AWindow w in mg.Windows)
         {
            if (w.StartY < min)
            {
               min = w.StartY;
            }
         }
         return min;
      }

      #region AccessDatabase
      /// <summary>
      /// Plain pass-through to m_ADP: setting it replaces the reference, and nothing here disposes
      /// the old object.
      /// </summary>
      public override System.IDisposable ADP
      {
         get
         {
            return m_ADP;
         }
         set
         {
            m_ADP = value;
         }
      }
      #endregion

      #region GenerateMullWindowGroups
      /// <summary>
      /// Calls the three-argument overload with false and null for its last two parameters.
      /// </summary>
      private void GenerateMullWindowGroups(bool LookAtWrapUnitSeparately)
      {
         GenerateMullWindowGroups(LookAtWrapUnitSeparately, false, null);
      }
      #endregion GenerateMullWindowGroups

   }
}
