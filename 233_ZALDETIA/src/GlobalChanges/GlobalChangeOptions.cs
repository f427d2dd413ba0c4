// GlobalChangeOptions, used by AGlobalChangesForm.GetChosenOptions, GCNewWorkFlow and GlobalChangeStatusWPF: what the
// global changes form chose, handed to the status window that applies it.
using System.Collections.Generic;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;

namespace ZALDETIA.GlobalChanges
{
    /// <summary>
    /// Global Change options controlling what changes to make on the line item masters
    /// </summary>
    public class GlobalChangeOptions
    {
        /// <summary>
        /// The changes to make: with SeparateChangesPerLIM, keyed by the index of the line in LineItemMastersToChange.
        /// </summary>
        public Dictionary<int, GlobalChangeList> Changes { set; get; }
        public LineItemsForMaster[] LineItemMastersToChange { set; get; }
        public ConfiguratorTypes ConfiguratorType { set; get; }
        /// <summary>
        /// Only find the lines; make no side effects.
        /// </summary>
        public bool FindOnly { set; get; }
        public bool IsProductChange { set; get; }
        public bool SeparateChangesPerLIM { set; get; }
        public int NomenclatureBrandID { set; get; }
        public int NomenclatureID { set; get; }
        public int BrandIDSearchOption { set; get; }
    }
}
