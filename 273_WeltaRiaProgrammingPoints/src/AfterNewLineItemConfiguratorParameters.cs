/*
 * Carries the application object and quote after a configurator creates new line items. NewLIM
 * stays null until it is assigned.
 */
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    public class AfterNewLineItemConfiguratorParameters : BaseQuoteProgrammingPointParams
    {
        public LineItemMasterList NewLIM { get; set; }

        public AfterNewLineItemConfiguratorParameters(clsApplicationObject appObject, clsQuotation quote)
            : base(appObject, quote)
        {

        }
    }
}
