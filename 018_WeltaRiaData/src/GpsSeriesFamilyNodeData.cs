/*
 * Ties a series family ID and backend name to a set of window set IDs, which is null until
 * assigned and holds no duplicates.
 */
using System.Collections.Generic;

namespace WeltaRia.Data
{
    public class GpsSeriesFamilyNodeData
    {
        public int SeriesFamilyID { get; set; }
        public string SeriesFamilyBackendName { get; set; }

        public HashSet<int> WindowSetIDs { get; set; }
    }
}
