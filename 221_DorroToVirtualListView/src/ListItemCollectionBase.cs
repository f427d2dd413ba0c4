// The base of the list view's item collections, which the part did not hold, written from its callers: a list
// whose Clear is reported through Cleared.
using System;
using System.Collections;

namespace DorroTo.VirtualListView
{
    [Serializable()]
    public class ListItemCollectionBase : ArrayList
    {
        public delegate void ClearHandler();

        public event ClearHandler Cleared;

        /// <summary>The stored entries.</summary>
        protected ArrayList innerList
        {
            get { return this; }
        }

        public override void Clear()
        {
            base.Clear();
            if (Cleared != null)
                Cleared();
        }
    }
}
