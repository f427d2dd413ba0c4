using System.Collections.Generic;

namespace WeltaRia
{
    /// <summary>
    /// Class definition that implements IComparer(GrillePatternCacheInfo)
    /// </summary>
    public class GrillePatternCacheInfoComparer : IComparer<GrillePatternCacheInfo>
    {
        #region IComparer(GrillePatternCacheInfo) Members
        /// <summary>
        /// Compares 2 GrillePatternCacheInfo objects
        /// </summary>
        /// <param name="x">GrillePatternCacheInfo object</param>
        /// <param name="y">GrillePatternCacheInfo object</param>
        /// <returns>compares 2 GrillePatternCacheInfo objects based on their MRUNumber in descending order</returns>
        public int Compare(GrillePatternCacheInfo x, GrillePatternCacheInfo y)
        {
            // The order is descending: a smaller MRUNumber on x returns 1, placing x after y. For
            // example, 2, 9, 5 sort to 9, 5, 2.
            if (x.MRUNumber < y.MRUNumber)
            {
                return 1;
            }

            // Ties return 0, and List.Sort is unstable, so patterns sharing an MRUNumber may come
            // out in any order.
            if (x.MRUNumber == y.MRUNumber)
            {
                return 0;
            }

            return -1;
        }
        #endregion
    }
}
