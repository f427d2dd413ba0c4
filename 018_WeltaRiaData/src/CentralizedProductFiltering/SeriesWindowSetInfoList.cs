using System.Collections.Generic;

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

    public class SeriesWindowSetInfoList : List<SeriesWindowSetInfo> { }
}
