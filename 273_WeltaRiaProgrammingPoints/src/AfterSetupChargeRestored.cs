/*
 * Carries only the application object and quote once a setup charge has been restored.
 */
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    public class AfterSetupChargeRestored : BaseQuoteProgrammingPointParams
    {
        public AfterSetupChargeRestored(clsApplicationObject appObject, clsQuotation quote) :
            base(appObject, quote)
        {
        }
    }
}
