/*
 * Wraps a quote and its line master for a service-order edit, adding a
 * ServiceOrderEditedInProgrammingPoint flag that starts false.
 */
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    public class EditServiceOrderInfo : BaseLineItemMasterProgrammingPointParams
    {
        public EditServiceOrderInfo(clsApplicationObject appObject, clsQuotation quote, clsLineItemMaster lim)
            : base(appObject, quote, lim)
        {
        }

        public bool ServiceOrderEditedInProgrammingPoint { get; set; }
    }
}
