/*
 * Adds nothing to its base; the constructor takes the quote first and passes it to the base
 * second.
 */
namespace WeltaRia.ProgrammingPoints
{
    public class UpdateQuotePriceInfo : BaseQuoteProgrammingPointParams
    {
        public UpdateQuotePriceInfo(ZALDETIA.CommonLibrary.Quotation.clsQuotation quote, ZALDETIA.ApplicationObject.clsApplicationObject appObject)
            : base(appObject, quote)
        {
           
        }
    }
}
