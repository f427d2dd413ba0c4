using System.Collections.Generic;
using System.Linq;

namespace ZALDETIA.CommonLibrary.CentralizedProductFiltering
{
    /// <summary>
    /// A window set with its series, as the product filter rules list them.
    /// </summary>
    public class SeriesWindowSetInfo
    {
        public int iSeriesID { get; set; }
        public bool bActiveSeries { get; set; }
        public string sSeriesDisplayName { get; set; }
        public string sSeriesBackEndName { get; set; }
        public int iWindowSetID { get; set; }
        public string sWindowSetName { get; set; }
    }

    public class SeriesWindowSetInfoList : List<SeriesWindowSetInfo>
    {
        /// <summary>The entries whose series is active, in list order.</summary>
        public IEnumerable<SeriesWindowSetInfo> ActiveSeries
        {
            get { return this.Where(oItem => oItem != null && oItem.bActiveSeries); }
        }
    }

    /// <summary>
    /// Treats entries of the same series as equal, so a series is listed once whatever its window sets.
    /// </summary>
    public class SeriesWindowSetInfoComparer : IEqualityComparer<SeriesWindowSetInfo>
    {
        public bool Equals(SeriesWindowSetInfo x, SeriesWindowSetInfo y)
        {
            if (ReferenceEquals(x, y))
                return true;
            if (x == null || y == null)
                return false;
            return x.iSeriesID == y.iSeriesID;
        }

        public int GetHashCode(SeriesWindowSetInfo obj)
        {
            return obj == null ? 0 : obj.iSeriesID.GetHashCode();
        }
    }
}
