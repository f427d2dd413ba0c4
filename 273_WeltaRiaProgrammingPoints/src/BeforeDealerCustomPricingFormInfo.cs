/*
 * Line-item parameter object with no members of its own. Its constructor takes the quote first and
 * the application object last, then reorders them for the base call.
 */
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    public class BeforeDealerCustomPricingFormInfo : BaseLineItemProgrammingPointParams
    {

        public BeforeDealerCustomPricingFormInfo(ZALDETIA.CommonLibrary.Quotation.clsQuotation quote, clsLineItemMaster selectedLIM, clsLineItem selectedLI, ZALDETIA.ApplicationObject.clsApplicationObject appObject)
            : base(appObject, quote, selectedLIM, selectedLI)
        {
        }
    }
}
