/*
 * Typed list of Mull objects that adds lookups, filters and aggregates on top of
 * ZALDETIAArrayList. The query members walk the list in order and return a new MullList, a single
 * mull or a value, so their results keep this list's ordering. Coordinate searches compare floats
 * through GeneralMath.EqualWithinFiveDecimals instead of exact equality, and the closest-value
 * searches return every mull tied for the smallest distance. Window searches match a mull by its
 * orientation and its neighbouring window or window-set lists, and the stop-type members fold each
 * mull's stop type into the strictest one with CommonFunctions.GetStricterStopType.
 */
using System;
using ZALDETIA.CommonLibrary;

namespace WeltaRia
{
    public class MullList : ZALDETIAArrayList
    {
        public MullList()
            : base() { }

        public MullList(int capacity)
            : base(capacity) { }

        public MullList(System.Collections.ICollection collection)
            : base(collection) { }

        //Gets or sets the Mull at the specified index.
        public new Mull this[int indexin]
        {
            // The getter casts, so an element that is not a Mull, stored through the base list,
            // surfaces here as InvalidCastException.
            get
            {
                return (Mull)base[indexin];
            }
            set
            {
                base[indexin] = value;
            }
        }

        /// <summary>
        /// Matches DisplayName with an ordinal, case-insensitive comparison; the getter returns the
        /// first match, or null when none matches.
        /// </summary>
        public Mull this[string name]
        {
            get
            {
                foreach (Mull mull in this)
                {
                    if (mull.DisplayName.Equals(name, StringComparison.OrdinalIgnoreCase))
                    {
                        return mull;
                    }
                }
                return null;
            }
            // The setter replaces every element whose DisplayName matches, not only the first, and
            // adds nothing when no element matches.
            set
            {
                for (int i = 0; i < this.Count; i++)
                {
                    if (this[i].DisplayName.Equals(name, StringComparison.OrdinalIgnoreCase))
                    {
                        this[i] = value;
                    }
                }
            }
        }

        /// <summary>
        /// Looks mulls up by MullID with a linear scan; the getter returns the first match or null,
        /// and the setter overwrites each matching slot and leaves the list unchanged when the ID
        /// is absent.
        /// </summary>
        public Mull this[Guid ID]
        {
            get
            {
                foreach (Mull mull in this)
                {
                    if (mull.MullID == ID)
                    {
                        return mull;
                    }
                }
                return null;
            }
            set
            {
                for (int i = 0; i < this.Count; i++)
                {
                    if (this[i].MullID == ID)
                    {
                        this[i] = value;
                    }
                }
            }
        }

        public MullList FilterByOrientation(MullOrientations MO)
        {
            // The capacity is sized to the whole list because every mull could match; the FindBy
            // searches below size their results the same way.
            MullList result = new MullList(this.Count);
            foreach (Mull mull in this)
            {
                if (mull.MullOrientation == MO)
                {
                    result.Add(mull);
                }
            }
            return result;
        }

        /// <summary>
        /// Passes the call to each mull's own ClearWindowReferences; the mulls themselves stay in
        /// this list.
        /// </summary>
        public void ClearWindowReferences()
        {
            foreach (Mull mull in this)
                mull.ClearWindowReferences();
        }

        public void AddUnique(Mull Item)
        {
            // Contains scans the list, so each AddUnique takes time in proportion to Count.
            if (!this.Contains(Item))
            {
                this.Add(Item);
            }
        }

        public void AddRangeUnique(MullList Items)
        {
            // Each added mull joins this list before the next check, so duplicates inside Items
            // are added only once as well; for example, Items {a, b, a} added to an empty list
            // gives {a, b}.
            foreach (Mull mull in Items)
            {
                if (!this.Contains(mull))
                {
                    this.Add(mull);
                }
            }
        }

        //returns the mulls that exist both in this list and in the param Set
        public MullList SetIntersection(MullList Set)
        {
            // A null Set gives an empty list instead of throwing.
            if (Set == null)
                return new MullList(0);

            // The intersection cannot be larger than the smaller list, hence this capacity. The
            // result keeps this list's order, and a mull that appears twice here appears twice in
            // it.
            MullList result = new MullList(Math.Min(this.Count, Set.Count));
            foreach (Mull mull in this)
            {
                if (Set.Contains(mull))
                {
                    result.Add(mull);
                }
            }
            return result;
        }

        /// <summary>
        /// Starts from None and folds in each mull's GetStopType, so an empty list yields None.
        /// </summary>
        public StopTypeEnum GetStopType()
        {
            StopTypeEnum eStopType = CommonLibrary.StopTypeEnum.None;

            foreach (Mull mull in this)
            {
                eStopType = CommonFunctions.GetStricterStopType(eStopType, mull.GetStopType());

                // Scanning stops once the running result is HardStop, so GetStopType is not called
                // on the remaining mulls.
                if (eStopType == CommonLibrary.StopTypeEnum.HardStop)
                    break;
            }
            return eStopType;
        }

        public MullList FindByStartX(float TargetStartX)
        {
            MullList result = new MullList(this.Count);
            foreach (Mull mull in this)
            {
                // The comparison is tolerant, done by GeneralMath.EqualWithinFiveDecimals, so a
                // StartX that differs only beyond that precision still matches; the StartY, EndX
                // and EndY searches below work the same way.
                if (GeneralMath.EqualWithinFiveDecimals(TargetStartX, mull.StartX))
                {
                    result.Add(mull);
                }
            }
            return result;
        }

        public MullList FindByStartY(float TargetStartY)
        {
            MullList result = new MullList(this.Count);
            foreach (Mull mull in this)
            {
                if (GeneralMath.EqualWithinFiveDecimals(TargetStartY, mull.StartY))
                {
                    result.Add(mull);
                }
            }
            return result;
        }

        public MullList FindByEndX(float TargetEndX)
        {
            MullList result = new MullList(this.Count);
            foreach (Mull mull in this)
            {
                if (GeneralMath.EqualWithinFiveDecimals(TargetEndX, mull.EndX))
                {
                    result.Add(mull);
                }
            }
            return result;
        }

        public MullList FindByEndY(float TargetEndY)
        {
            MullList result = new MullList(this.Count);
            foreach (Mull mull in this)
            {
                if (GeneralMath.EqualWithinFiveDecimals(TargetEndY, mull.EndY))
                {
                    result.Add(mull);
                }
            }
            return result;
        }

        //returns all mulls whose value is closest to the target value
        public MullList FindClosestValue(float TargetValue)
        {
            bool foundAny = false;
            float closestDistance = 0f;
            // Each mull's distance is Math.Abs(TargetValue - Value). The first mull seeds both the
            // result and closestDistance, a distance equal within five decimals joins the result,
            // and a strictly smaller one clears the result and starts it again. For target 10 and
            // values 9, 12 and 11, the distances are 1, 2 and 1, giving {9, 11}. An empty list
            // returns an empty result.
            MullList result = new MullList(this.Count);
            foreach (Mull mull in this)
            {
                float distance = Math.Abs(TargetValue - mull.Value);
                if (!foundAny)
                {
                    foundAny = true;
                    result.Add(mull);
                    closestDistance = distance;
                }
                else if (GeneralMath.EqualWithinFiveDecimals(distance, closestDistance))
                {
                    // The tie test runs before the less-than test, so a distance that is smaller
                    // by less than the tolerance counts as a tie, and closestDistance is not
                    // lowered.
                    result.Add(mull);
                }
                else if (distance < closestDistance)
                {
                    result.Clear();
                    result.Add(mull);
                    closestDistance = distance;
                }
            }
            return result;
        }

        //returns all mulls whose start x is closest to the target
        public MullList FindClosestStartX(float TargetStartX)
        {
            bool foundAny = false;
            float closestDistance = 0f;
            MullList result = new MullList(this.Count);
            foreach (Mull mull in this)
            {
                // Same closest search as FindClosestValue, measured on StartX; all mulls tied
                // within five decimals are returned.
                float distance = Math.Abs(TargetStartX - mull.StartX);
                if (!foundAny)
                {
                    foundAny = true;
                    result.Add(mull);
                    closestDistance = distance;
                }
                else if (GeneralMath.EqualWithinFiveDecimals(distance, closestDistance))
                {
                    result.Add(mull);
                }
                else if (distance < closestDistance)
                {
                    result.Clear();
                    result.Add(mull);
                    closestDistance = distance;
                }
            }
            return result;
        }

        //returns all mulls whose start y is closest to the target
        public MullList FindClosestStartY(float TargetStartY)
        {
            bool foundAny = false;
            float closestDistance = 0f;
            MullList result = new MullList(this.Count);
            foreach (Mull mull in this)
            {
                // Same closest search as FindClosestValue, measured on StartY.
                float distance = Math.Abs(TargetStartY - mull.StartY);
                if (!foundAny)
                {
                    foundAny = true;
                    result.Add(mull);
                    closestDistance = distance;
                }
                else if (GeneralMath.EqualWithinFiveDecimals(distance, closestDistance))
                {
                    result.Add(mull);
                }
                else if (distance < closestDistance)
                {
                    result.Clear();
                    result.Add(mull);
                    closestDistance = distance;
                }
            }
            return result;
        }

        public MullList FindVMullsForLeftWindowSets(MulledList LeftSets)
        {
            // The capacity is only a starting size, four per set and capped at Count; the list
            // grows if more mulls match. LeftSets must not be null because its Count is read
            // first.
            MullList result = new MullList(Math.Min(this.Count, 4 * LeftSets.Count));
            foreach (Mull mull in this)
            {
                // Keeps vertical mulls whose LeftWindowSets share any member with LeftSets
                // according to ContainsAny; horizontal mulls never match here.
                if (mull.MullOrientation == MullOrientations.Vertical && mull.LeftWindowSets.ContainsAny(LeftSets))
                {
                    result.Add(mull);
                }
            }
            return result;
        }

        public MullList FindVMullsForRightWindowSets(MulledList RightSets)
        {
            MullList result = new MullList(Math.Min(this.Count, 4 * RightSets.Count));
            foreach (Mull mull in this)
            {
                if (mull.MullOrientation == MullOrientations.Vertical && mull.RightWindowSets.ContainsAny(RightSets))
                {
                    result.Add(mull);
                }
            }
            return result;
        }

        public MullList FindHMullsForBottomWindowSets(MulledList BottomSets)
        {
            // Horizontal version of the same search: a mull matches when its BottomWindowSets
            // share any member with BottomSets.
            MullList result = new MullList(Math.Min(this.Count, 4 * BottomSets.Count));
            foreach (Mull mull in this)
            {
                if (mull.MullOrientation == MullOrientations.Horizontal && mull.BottomWindowSets.ContainsAny(BottomSets))
                {
                    result.Add(mull);
                }
            }
            return result;
        }

        public MullList FindHMullsForTopWindowSets(MulledList TopSets)
        {
            MullList result = new MullList(Math.Min(this.Count, 4 * TopSets.Count));
            foreach (Mull mull in this)
            {
                if (mull.MullOrientation == MullOrientations.Horizontal && mull.TopWindowSets.ContainsAny(TopSets))
                {
                    result.Add(mull);
                }
            }
            return result;
        }

        public MullList FindVMullsForLeftWindows(MulledList LeftWins)
        {
            // Works like FindVMullsForLeftWindowSets, but tests the mull's LeftWindows list
            // instead of its window sets.
            MullList result = new MullList(Math.Min(this.Count, 4 * LeftWins.Count));
            foreach (Mull mull in this)
            {
                if (mull.MullOrientation == MullOrientations.Vertical && mull.LeftWindows.ContainsAny(LeftWins))
                {
                    result.Add(mull);
                }
            }
            return result;
        }

        public MullList FindVMullsForRightWindows(MulledList RightWins)
        {
            MullList result = new MullList(Math.Min(this.Count, 4 * RightWins.Count));
            foreach (Mull mull in this)
            {
                if (mull.MullOrientation == MullOrientations.Vertical && mull.RightWindows.ContainsAny(RightWins))
                {
                    result.Add(mull);
                }
            }
            return result;
        }

        public MullList FindHMullsForBottomWindows(MulledList BottomWins)
        {
            MullList result = new MullList(Math.Min(this.Count, 4 * BottomWins.Count));
            foreach (Mull mull in this)
            {
                if (mull.MullOrientation == MullOrientations.Horizontal && mull.BottomWindows.ContainsAny(BottomWins))
                {
                    result.Add(mull);
                }
            }
            return result;
        }

        public MullList FindHMullsForTopWindows(MulledList TopWins)
        {
            MullList result = new MullList(Math.Min(this.Count, 4 * TopWins.Count));
            foreach (Mull mull in this)
            {
                if (mull.MullOrientation == MullOrientations.Horizontal && mull.TopWindows.ContainsAny(TopWins))
                {
                    result.Add(mull);
                }
            }
            return result;
        }

        public MullList FindVMullsForWindowPairs(MulledList LeftWins, MulledList RightWins)
        {
            // The starting capacity is twice the product of both counts, capped at Count; with 2
            // left and 3 right windows that is the smaller of Count and 12.
            MullList result = new MullList(Math.Min(this.Count, 2 * LeftWins.Count * RightWins.Count));
            foreach (Mull mull in this)
            {
                // Both sides must match: the mull's LeftWindows must share a member with LeftWins,
                // and its RightWindows must share one with RightWins.
                if (mull.MullOrientation == MullOrientations.Vertical && mull.LeftWindows.ContainsAny(LeftWins) && mull.RightWindows.ContainsAny(RightWins))
                {
                    result.Add(mull);
                }
            }
            return result;
        }

        public MullList FindHMullsForWindowPairs(MulledList BottomWins, MulledList TopWins)
        {
            // Horizontal pair search: BottomWindows must share a member with BottomWins, and
            // TopWindows must share one with TopWins.
            MullList result = new MullList(Math.Min(this.Count, 2 * BottomWins.Count * TopWins.Count));
            foreach (Mull mull in this)
            {
                if (mull.MullOrientation == MullOrientations.Horizontal && mull.BottomWindows.ContainsAny(BottomWins) && mull.TopWindows.ContainsAny(TopWins))
                {
                    result.Add(mull);
                }
            }
            return result;
        }

        public MullList FindVMullsForWindowPair(IMulled LeftWin, IMulled RightWin)
        {
            // Matches one specific window pair with Contains on each side; a capacity of 4 is only
            // a starting size.
            MullList result = new MullList(4);
            foreach (Mull mull in this)
            {
                if (mull.MullOrientation == MullOrientations.Vertical && mull.LeftWindows.Contains(LeftWin) && mull.RightWindows.Contains(RightWin))
                {
                    result.Add(mull);
                }
            }
            return result;
        }

        public MullList FindHMullsForWindowPair(IMulled BottomWin, IMulled TopWin)
        {
            MullList result = new MullList(4);
            foreach (Mull mull in this)
            {
                // A horizontal mull matches when BottomWin is among its BottomWindows and TopWin
                // is among its TopWindows.
                if (mull.MullOrientation == MullOrientations.Horizontal && mull.BottomWindows.Contains(BottomWin) && mull.TopWindows.Contains(TopWin))
                {
                    result.Add(mull);
                }
            }
            return result;
        }

        public bool AllAllowCustomValue
        {
            get
            {
                // Returns true only when every mull allows a custom value; an empty list also
                // gives true.
                foreach (Mull mull in this)
                {
                    if (!mull.AllowsCustomValue)
                        return false;
                }
                return true;
            }
        }

        public bool AnyAllowStandardValue
        {
            get
            {
                // Returns false as soon as one mull does not allow a standard value, so the result
                // is true only when all mulls allow one, and also when the list is empty.
                foreach (Mull mull in this)
                {
                    if (!mull.AllowsStandardValue)
                        return false;
                }
                return true;
            }
        }

        public StopTypeEnum MullTypeStopType
        {
            get
            {
                StopTypeEnum eStopType = CommonLibrary.StopTypeEnum.None;
                // Unlike GetStopType, these aggregates never stop early, so every mull's
                // MullTypeStopType is read; an empty list yields None.
                foreach (Mull mull in this)
                    eStopType = CommonFunctions.GetStricterStopType(eStopType, mull.MullTypeStopType);
                return eStopType;
            }
        }

        public StopTypeEnum MullOptionStopType
        {
            get
            {
                StopTypeEnum eStopType = CommonLibrary.StopTypeEnum.None;
                // The same strictest-of fold, over each mull's MullOptionStopType.
                foreach (Mull mull in this)
                    eStopType = CommonFunctions.GetStricterStopType(eStopType, mull.MullOptionStopType);
                return eStopType;
            }
        }

        public StopTypeEnum MullValueStopType
        {
            get
            {
                StopTypeEnum eStopType = CommonLibrary.StopTypeEnum.None;
                // The same strictest-of fold, over each mull's MullValueStopType.
                foreach (Mull mull in this)
                    eStopType = CommonFunctions.GetStricterStopType(eStopType, mull.MullValueStopType);
                return eStopType;
            }
        }

        public StopTypeEnum CustomMullValueStopType
        {
            get
            {
                StopTypeEnum eStopType = CommonLibrary.StopTypeEnum.None;
                // The same strictest-of fold, over each mull's CustomMullValueStopType.
                foreach (Mull mull in this)
                    eStopType = CommonFunctions.GetStricterStopType(eStopType, mull.CustomMullValueStopType);
                return eStopType;
            }
        }
    }
}
