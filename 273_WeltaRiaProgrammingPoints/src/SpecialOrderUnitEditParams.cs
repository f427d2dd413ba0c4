/*
 * Bundles a line item, and optionally its line item master, with the application object and quote
 * given to the base class.
 */
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    public class SpecialOrderUnitEditParams : BaseQuoteProgrammingPointParams
    {
        public clsLineItem LineItem { get; set; }
        public clsLineItemMaster LineItemMaster { get; set; }
        
        /// <summary>
        /// This overload leaves LineItemMaster null, so readers must check it before use.
        /// </summary>
        public SpecialOrderUnitEditParams(clsApplicationObject appObject, clsQuotation quote, clsLineItem lineItem) : base(appObject, quote)
        {
            LineItem = lineItem;
        }

        public SpecialOrderUnitEditParams(clsApplicationObject appObject, clsQuotation quote, clsLineItemMaster lineItemMaster, clsLineItem lineItem) : base(appObject, quote)
        {
            LineItem = lineItem;
            LineItemMaster = lineItemMaster;
        }
    }

}
