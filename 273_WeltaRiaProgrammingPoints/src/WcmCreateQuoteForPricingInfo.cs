/*
 * Same shape as the new-quote parameters: the quote and application object go to the base class,
 * and ErrorMessage starts null until set.
 */
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    public class WcmCreateQuoteForPricingInfo : BaseQuoteProgrammingPointParams
    {
        public WcmCreateQuoteForPricingInfo(clsApplicationObject appObject, clsQuotation quote)
            : base(appObject, quote)
        {
        }

        public string ErrorMessage { get; set; }
    }
}
