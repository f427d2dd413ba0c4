/*
 * Carries the quote and an integration data string into order processing; a handler reports back
 * through ErrorMessage and ProcessingSuccessful, which start null and false.
 */
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    public class WcmOrderProcessingInfo : BaseQuoteProgrammingPointParams
    {
        public WcmOrderProcessingInfo(clsApplicationObject appObject, clsQuotation quote, string integrationData)
            : base(appObject, quote)
        {
            IntegrationData = integrationData;
        }

        public string IntegrationData { get; set; }

        public string ErrorMessage { get; set; }

        public bool ProcessingSuccessful { get; set; }
    }
}
