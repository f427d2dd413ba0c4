using System.Collections;
using System.Collections.Generic;

namespace WeltaRia
{
    /// <summary>
    /// Orders mulled units (windows, windowsets) by StartY, then StartX, with null first.
    /// </summary>
    public class IMulledStartYXComparer : IComparer<IMulled>, IComparer
    {
        public int Compare(IMulled x, IMulled y)
        {
            if (x == null || y == null)
                return (x == null ? 0 : 1) - (y == null ? 0 : 1);
            int result = x.StartY.CompareTo(y.StartY);
            return result != 0 ? result : x.StartX.CompareTo(y.StartX);
        }

        public int Compare(object x, object y)
        {
            return Compare(x as IMulled, y as IMulled);
        }
    }
}
