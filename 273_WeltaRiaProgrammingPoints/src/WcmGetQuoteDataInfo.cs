/*
 * Quote-based parameters with one BulkPricingUnavailable flag, set to false in the constructor and
 * left for a handler to change.
 */
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
   public class WcmGetQuoteDataInfo : BaseQuoteProgrammingPointParams
   {
       public WcmGetQuoteDataInfo(clsApplicationObject appObject, clsQuotation quote)
           : base(appObject, quote)
       {
           BulkPricingUnavailable = false;
       }

       public bool BulkPricingUnavailable { get; set; }
   }
}
