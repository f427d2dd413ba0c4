using System;
using System.Collections.Generic;
using System.Linq;

using WeltaRia.WebCommon;
using ZALDETIA.CommonLibrary.NameValue;

namespace ZALDETIA.CommonLibrary.StockUnits
{
    public class StockUnitPriceModActionList : List<StockUnitPriceModAction>
    {
        public StockUnitPriceModActionList()
            : base()
        { }

        public StockUnitPriceModActionList(int capacity)
            : base(capacity)
        { }

        public StockUnitPriceModActionList(IEnumerable<StockUnitPriceModAction> collection)
            : base(collection)
        { }


        /// <summary>
        /// Returns same list of actions, but only for named mod actions that match the mod name using the given comparison.
        /// </summary>
        public StockUnitPriceModActionList GetByModName(string ModName, StringComparison ComparisonType)
        {
            StockUnitPriceModActionList returnList = new StockUnitPriceModActionList(this.Count);
            foreach (StockUnitPriceModAction spmaObj in this)
            {
                // A null ModName on any action throws here; the comparison type is chosen by the
                // caller.
                if (spmaObj.ModName.Equals(ModName, ComparisonType))
                    returnList.Add(spmaObj);
            }// end of foreach( StockUnitPriceModAction spmaObj in this )
            return returnList;
        }// end of GetByModName( string ModName, StringComparison ComparisonType )


        /// <summary>
        /// Get's the first mod action object that matches this criteria (matched action criteria by name)
        /// </summary>
        public StockUnitPriceModAction GetFirstByModName(string ModName, StringComparison ComparisonType)
        {
            foreach (StockUnitPriceModAction spmaObj in this)
            {
                if (spmaObj.ModName.Equals(ModName, ComparisonType))
                    return spmaObj;
            }// end of foreach( StockUnitPriceModAction spmaObj in this )
            return null;
        }// end of GetFirstByModName( string ModName, StringComparison ComparisonType )

		public void ApplyActions(clsNameValueVisibleList Modifiers)
		{
			if (this.Count == 0)
				return;
			// Tracks modifiers already changed so two actions with the same name hit different
			// modifiers, not the same one twice.
			clsNameValueVisibleList appliedModifiers = new clsNameValueVisibleList(Modifiers.Count);
			//For each mod action, check for a Modifier with same name...apply action to it.
			//Each modifier gets at most one action applied.
			foreach (StockUnitPriceModAction spmaObj in this)
			{
				foreach (clsNameValueVisible nvvObj in Modifiers)
				{
					// Names match ignoring case here, unlike GetByModName where the caller picks
					// the comparison.
					if (nvvObj.Name.Equals(spmaObj.ModName, StringComparison.InvariantCultureIgnoreCase) && (!appliedModifiers.Contains(nvvObj)))
					{
						appliedModifiers.Add(nvvObj);
						spmaObj.ApplyAction(nvvObj);
						break;
					}
				}// end of foreach( clsNameValueVisible nvvObj in Modifiers )
			}// end of foreach( StockUnitPriceModAction spmaObj in this )
		}// end of ApplyActions( clsNameValueVisibleList Modifiers )

		/// <summary>
		/// Sort the list - key is ModOrder.
		/// </summary>
		public void SortByOrder()
		{
			this.Sort(new StockUnitPriceModActionList.StockUnitPriceModActionComparerByOrder());
		}// end of SortByOrder()

        /// <summary>
        /// Sort the list - keys are ModName (i.e. same within "name", then sort by order).
        /// </summary>
		public void SortByNameOrder()
		{
			this.Sort(new StockUnitPriceModActionList.StockUnitPriceModActionComparerByNameOrder());
		}// end of SortByNameOrder()


		/// <summary>
		/// IComparer for use with sorting a list of mod actions.
		/// </summary>
		private class StockUnitPriceModActionComparerByOrder : IComparer<StockUnitPriceModAction>
		{
			/// <summary>
			/// Sort by mod order.
			/// </summary>
			public int Compare(StockUnitPriceModAction x, StockUnitPriceModAction y)
			{
				// Nulls sort before any action; two nulls compare equal.
				if (x == null)
				{
					if (y == null)
						return 0;
					return -1;
				}
				else if (y == null)
				{
					return 1;
				}

				return x.ModOrder.CompareTo(y.ModOrder);
			}// end of Compare( StockUnitPriceModAction x, StockUnitPriceModAction y )
		}// end of private class StockUnitPriceModActionComparerByOrder


        /// <summary>
        /// IComparer for use with sorting a list of mod actions.
        /// </summary>
        private class StockUnitPriceModActionComparerByNameOrder : IComparer<StockUnitPriceModAction>
        {
            /// <summary>
            /// Sort by mod name first, then sort by mod order (if tied with mod name).
            /// </summary>
            public int Compare(StockUnitPriceModAction x, StockUnitPriceModAction y)
            {
                if (x == null)
                {
                    if (y == null)
                        return 0;
                    return -1;
                }
                else if (y == null)
                {
                    return 1;
                }

                // Uses culture-sensitive string comparison and throws if either ModName is null.
                int returnVal = x.ModName.CompareTo(y.ModName);
                if (returnVal == 0)
                    returnVal = x.ModOrder.CompareTo(y.ModOrder);

                return returnVal;
            }// end of Compare( StockUnitPriceModAction x, StockUnitPriceModAction y )
        }// end of private class StockUnitPriceModActionComparerByNameOrder
    }// end of class StockUnitPriceModActionList
}
