/*
 * Hands the application object and quote to the after-print-attempt programming point, adding no
 * fields beyond the quote base.
 */
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    public class AfterQuotePrintAttemptParameters : BaseQuoteProgrammingPointParams
    {
        public AfterQuotePrintAttemptParameters(clsApplicationObject appObject, clsQuotation quote) : base(appObject, quote)
        {
        }
    }
}
