/*
 * Quote-level parameter object that adds nothing beyond the application object and quote it
 * forwards to the base constructor.
 */
namespace WeltaRia.ProgrammingPoints
{
    public class AfterSetupChargesCalculatedInfo : BaseQuoteProgrammingPointParams
    {
        public AfterSetupChargesCalculatedInfo(ZALDETIA.ApplicationObject.clsApplicationObject appObject, ZALDETIA.CommonLibrary.Quotation.clsQuotation quote)
            : base(appObject, quote)
        {

        }
    }
}
