/*
 * Adds nothing to the quote-based parameters; it only forwards the application object and quote to
 * the base class.
 */
using ZALDETIA.ApplicationObject;

namespace WeltaRia.ProgrammingPoints
{
    public class NewLineItemInfo : BaseQuoteProgrammingPointParams
    {
        public NewLineItemInfo(clsApplicationObject appObject, CommonLibrary.Quotation.clsQuotation quote)
            : base(appObject, quote)
        {
        }
    }
}
