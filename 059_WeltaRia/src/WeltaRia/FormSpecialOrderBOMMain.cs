// FormSpecialOrderBOMMain, used by ModifyBom: the special order line's bill of materials editor, the multi-level BOM
// dialog under the special order line's ID.
using System;

namespace WeltaRia
{
    public class FormSpecialOrderBOMMain : FormModifyBom
    {
        public FormSpecialOrderBOMMain(System.Drawing.Icon icon, string billOfMaterials, Guid lineItemID)
            : base(icon, billOfMaterials)
        {
        }

        public string BillOfMaterials
        {
            get { return XML; }
        }
    }
}
