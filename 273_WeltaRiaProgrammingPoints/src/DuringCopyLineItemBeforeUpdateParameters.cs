/*
 * Carries the application object, quote and line item master during a line item copy, before the
 * copy is updated.
 */
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    public class DuringCopyLineItemBeforeUpdateParameters : BaseLineItemMasterProgrammingPointParams
    {
        public DuringCopyLineItemBeforeUpdateParameters(clsLineItemMaster lim, clsQuotation quote, clsApplicationObject appObject)
            : base(appObject, quote, lim)
        {

        }
    }
}
