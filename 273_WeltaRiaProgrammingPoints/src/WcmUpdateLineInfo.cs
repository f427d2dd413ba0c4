/*
 * Parameters for updating one line master in a quote, with an optional new quantity where null
 * means none was given. BulkPricingUnavailable starts false and ResultIntegrationData starts null,
 * both for a handler to set.
 */
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    public class WcmUpdateLineInfo : BaseLineItemMasterProgrammingPointParams
    {
        public WcmUpdateLineInfo(clsApplicationObject appObject, clsQuotation quote, clsLineItemMaster lineItemMaster, float? updatedQuantity)
            : base(appObject, quote, lineItemMaster)
        {
            UpdatedQuantity = updatedQuantity;
            BulkPricingUnavailable = false;
            ResultIntegrationData = null;
        }

        public float? UpdatedQuantity { get; set; }

        public bool BulkPricingUnavailable { get; set; }

        public string ResultIntegrationData { get; set; }
    }
}
