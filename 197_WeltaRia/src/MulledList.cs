using System;
using System.Collections.Generic;

namespace WeltaRia
{
    /// <summary>
    /// An array list of IMulled items.
    /// </summary>
    public class MulledList : List<IMulled>
    {
        /// <summary>
        /// Default constructor.
        /// </summary>
        public MulledList()
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="MulledList"/> class that is empty and has the specified initial capacity.
        /// </summary>
        /// <param name="capacity">The initial capacity.</param>
        public MulledList(int capacity) : base(capacity)
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="MulledList"/> class that contains elements copied from the specified collection and has sufficient capacity to accommodate the number of elements copied.
        /// </summary>
        /// <param name="collection">The collection whose elements are copied to the new list.</param>
        public MulledList(IEnumerable<IMulled> collection) : base(collection)
        {
        }

        /// <summary>
        /// Add a new custom IMulled object.
        /// </summary>
        /// <param name="Item">IMulled object to add.</param>
        public void AddUnique(IMulled Item)
        {
            // Uniqueness follows the Equals of the IMulled implementation, and each check scans
            // the whole list.
            if (!this.Contains(Item))
                this.Add(Item);
        }

        /// <summary>
        /// Returns the set of items common to both array lists
        /// </summary>
        /// <param name="Set">The Custom IMulled Array list with which to intersect;</param>
        /// <returns>Array List.</returns>
        public MulledList SetIntersection(MulledList Set)
        {
            // A null set is treated as empty and gives an empty result.
            if (Set == null)
                return new MulledList(0);

            // The capacity is the most the result can hold. The result keeps this list's order and
            // any repeats already in it.
            MulledList oRetVal = new MulledList(Math.Min(this.Count, Set.Count));
            foreach (IMulled oItem in this)
            {
                if (Set.Contains(oItem))
                    oRetVal.Add(oItem);
            }
            return oRetVal;
        }

        /// <summary>
        /// Adds the elements of another MulledList that are not yet in the current MulledList.
        /// </summary>
        /// <param name="Items">The MulledList whose elements should be added to the end of the current MulledList</param>
        public void AddRangeUnique(MulledList Items)
        {
            // A null Items throws. Repeats inside Items are also skipped, since each added item is
            // checked by the next Contains.
            foreach (IMulled item in Items)
            {
                if (!this.Contains(item))
                    this.Add(item);
            }
        }

        /// <summary>
        /// Determines whether any element of a sequence exists in a sequence.
        /// </summary>
        /// <param name="ItemsToFind">The values to find the presence of in the current list.</param>
        /// <returns>true if any of the items in ItemsToFind are in the current list.</returns>
        public bool ContainsAny(MulledList ItemsToFind)
        {
            // An empty ItemsToFind gives false, and a null one throws.
            foreach (IMulled itemToFind in ItemsToFind)
            {
                if (this.Contains(itemToFind))
                {
                    return true;
                }
            }
            return false;
        }
    }
}
