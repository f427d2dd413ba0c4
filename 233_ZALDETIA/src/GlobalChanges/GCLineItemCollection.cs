using System.Collections.Generic;

namespace ZALDETIA.GlobalChanges
{
    /// <summary>
    /// this defines a collection of <see cref="GCLineItem"/>,
    /// </summary>
    public class GCLineItemCollection : List<GCLineItem>
    {
        /// <summary>
        /// Basic constructor
        /// </summary>
        public GCLineItemCollection() 
        { }

        /// <summary>
        /// Creates a copy of itself, as well as copies of the items it contains.
        /// </summary>
        public GCLineItemCollection DeepClone()
        {
            // Each item is copied with the GCLineItem copy constructor. Changes to the clone's
            // items do not reach the original, and the copies start with no PropertyChanged
            // subscribers.
            var clone = new GCLineItemCollection();
            foreach (var item in this)
                clone.Add(new GCLineItem(item));
            return clone;
        }
    }
}
