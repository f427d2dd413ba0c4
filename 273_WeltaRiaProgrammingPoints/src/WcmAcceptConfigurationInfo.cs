/*
 * Holds the quote, the original line master, an edit flag and an optional quantity when a
 * configuration is accepted. UpdatedQuantity is nullable, so null means no quantity was passed.
 * UpdatedLineItemMaster starts null and BulkPricingUnavailable starts false.
 */
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    public class WcmAcceptConfigurationInfo : BaseQuoteProgrammingPointParams
    {
        public WcmAcceptConfigurationInfo(clsApplicationObject appObject, clsQuotation quote, clsLineItemMaster originalLineItemMaster, bool isForEdit, float? updatedQuantity)
            : base(appObject, quote)
        {
            OriginalLineItemMaster = originalLineItemMaster;
            IsForEdit = isForEdit;
            UpdatedQuantity = updatedQuantity;
            BulkPricingUnavailable = false;
        }


        public clsLineItemMaster OriginalLineItemMaster { get; set; }
        public clsLineItemMaster UpdatedLineItemMaster { get; set; }
        public float? UpdatedQuantity { get; set; }
        public bool IsForEdit { get; set; }
        public bool BulkPricingUnavailable { get; set; }
    }
}
