using System.Collections;
using System.Collections.Generic;

namespace WeltaRia
{
    /// <summary>
    /// Orders mulled items (windows, groups) by StartX ascending, null first, as MullStartXComparer does for mulls.
    /// </summary>
    public class IMulledStartXComparer : IComparer<IMulled>, IComparer
    {
        public int Compare(IMulled x, IMulled y)
        {
            if (x == null || y == null) return (x == null ? 0 : 1) - (y == null ? 0 : 1);
            return x.StartX.CompareTo(y.StartX);
        }

        public int Compare(object x, object y) { return Compare((IMulled)x, (IMulled)y); }
    }
}
