/*
 * Bundles what the FormAddEditParts constructor reads: mode, part to edit, brand ID and search
 * availability.
 */
using System.ComponentModel;

namespace ZALDETIA.CommonLibrary
{
    class FormAddEditPartsParameters
    {
        public string Mode { get; set; }
        public MultilevelBomPart Part { get; set; }
        public int PkBrandID { get; set; }
        [DefaultValue(false)]
        public bool HasCalnoVioConnection { get; set; }
    }
}
