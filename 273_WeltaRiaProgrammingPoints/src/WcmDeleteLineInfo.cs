/*
 * Bundles the application object and quote, through the base class, with the line item master
 * being deleted and a BulkPricingUnavailable flag that starts false.
 */
using ZALDETIA.CommonLibrary;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    public class WcmDeleteLineInfo : BaseQuoteProgrammingPointParams
    {
        public WcmDeleteLineInfo(clsApplicationObject appObject, clsQuotation quote, clsLineItemMaster lineItemMaster)
            : base(appObject, quote)
        {
            LineItemMaster = lineItemMaster;
            BulkPricingUnavailable = false;
        }

        public clsLineItemMaster LineItemMaster { get; set; }

        public bool BulkPricingUnavailable { get; set; }
    }
}
