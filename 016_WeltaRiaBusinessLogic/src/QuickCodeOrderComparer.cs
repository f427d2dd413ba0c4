using System;
using System.Collections.Concurrent;
using System.Windows.Forms;




using System.Data.Common;

namespace WeltaRia.BusinessLogic
{
    /// <summary>
    /// Non-generic comparer that orders QuickCode items by TreeOrder ascending, so sorted codes
    /// follow their position in the product tree. Both arguments must be QuickCode; anything else
    /// throws on the cast, and null throws too.
    /// </summary>
    public class QuickCodeOrderComparer : System.Collections.IComparer
    {
        /// <summary>
        /// object class implementation of x.CompareTo(y) method for IComparable interface
        /// override compare method to use treeOrder data field
        /// </summary>
        /// <param name="x"></param>
        /// <param name="y"></param>
        /// <returns></returns>
        public int Compare(object x, object y)
        {
            // replace x.CompareTo(y)
            return ((QuickCode)x).TreeOrder.CompareTo(((QuickCode)y).TreeOrder);
        }

    }
}
