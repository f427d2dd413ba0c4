using System;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.GlobalChanges
{
    /// <summary>
    /// Global Change options controlling what changes to make on the line item masters
    /// </summary>
    /// <lastReviewed>Careful review not applicable, no input, simple structure</lastReviewed>
    public class GlobalSeriesChangeOptions
    {
        public string NewSeries { set; get; }
        /// <summary>
        /// -1 means no window-set change; 0 and above count as a change.
        /// </summary>
        public int NewWindowSetID { set; get; }
        public Guid[] LineItemMastersToChange { set; get; }

        public ConfiguratorTypes ConfiguratorType { set; get; }

        /// <summary>
        /// -1 matches every brand when lines are picked automatically.
        /// </summary>
        public int BrandID { set; get; }

        /// <summary>
        /// Returns true if there's ANY work that the global series change will do.
        /// </summary>
        public bool HasWorkToDo {
            get {
                // A non-empty series or a window set of 0 or more counts as a change, so a
                // whitespace-only series still counts.
                return LineItemMastersToChange != null && LineItemMastersToChange.Length > 0  // Must have lines to change.
                    && (!string.IsNullOrEmpty(NewSeries) || NewWindowSetID >= 0); // AND must make some change.
            }
        }

        public GlobalSeriesChangeOptions()
        {
            NewSeries = string.Empty;
            // These defaults together mean "no change", so a fresh instance has no work to do.
            NewWindowSetID = -1;
            ConfiguratorType = ConfiguratorTypes.ctNull;
            BrandID = -1;
        }
    }
}
