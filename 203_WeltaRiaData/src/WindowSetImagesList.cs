using System.Collections;
using System.Collections.Generic;

namespace WeltaRia.Data
{
    /// <summary>
    /// Summary description for WindowSetImagesList
    /// </summary>
    public class WindowSetImagesList : List<WindowSetImages>
    {
        public WindowSetImagesList() { }

        /// <summary>
        /// Capacity only preallocates; the list still starts empty.
        /// </summary>
        public WindowSetImagesList(int capacity) : base(capacity) { }

        public WindowSetImagesList(IEnumerable<WindowSetImages> collection) : base(collection) { }

        /// <summary>
        /// Converts this object to an ArrayList.
        /// </summary>
        /// <remarks>
        /// The use of this method is to make this object compatible with ARG, 
        /// which currently deals with the pre 2.0 types only.
        /// </remarks>
        /// <returns></returns>
        public ArrayList ToArrayList()
        {
            return new ArrayList(this);
        }        
    }
}
