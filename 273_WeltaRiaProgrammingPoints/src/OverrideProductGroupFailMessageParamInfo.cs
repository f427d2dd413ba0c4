/*
 * Pairs a failure message with its line master; unlike its neighbours it has no base class or
 * application object, only these two settable properties.
 */
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    public class OverrideProductGroupFailMessageParamInfo
    {
        public OverrideProductGroupFailMessageParamInfo(string message, clsLineItemMaster itemMaster)
        {
            this.Message = message;
            this.ItemMaster = itemMaster;
        }

        public string Message { get; set; }

        public clsLineItemMaster ItemMaster { get; set; }
    }
}
