using System.Collections;
using System.Collections.Generic;

namespace WeltaRia
{
    /// <summary>
    /// Orders mulled items (windows, groups) by StartY ascending, null first, as MullStartYComparer does for mulls.
    /// </summary>
    public class IMulledStartYComparer : IComparer<IMulled>, IComparer
    {
        public int Compare(IMulled x, IMulled y)
        {
            if (x == null || y == null) return (x == null ? 0 : 1) - (y == null ? 0 : 1);
            return x.StartY.CompareTo(y.StartY);
        }

        public int Compare(object x, object y) { return Compare((IMulled)x, (IMulled)y); }
    }
}
