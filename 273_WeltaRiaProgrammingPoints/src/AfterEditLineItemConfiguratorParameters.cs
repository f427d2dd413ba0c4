/*
 * Carries the application object, quote and line item master for a configurator step that runs
 * after a line item is edited.
 */
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    public class AfterEditLineItemConfiguratorParameters : BaseLineItemMasterProgrammingPointParams
    {
        public AfterEditLineItemConfiguratorParameters(clsApplicationObject appObject, clsQuotation quote, clsLineItemMaster lim)
            : base(appObject, quote, lim)
        {

        }
    }
}
