/*
 * Carries the application object, quote and line item master after a line item is edited. It also
 * carries two flags that say whether an overridden dealer price and an overridden customer price
 * are kept.
 */
using System;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;


namespace WeltaRia.ProgrammingPoints
{
    public class AfterEditLineItemParameters : BaseLineItemMasterProgrammingPointParams
    {
        public AfterEditLineItemParameters(clsApplicationObject appObject, clsQuotation quote, clsLineItemMaster lim, Boolean keepOverriddenDealerPrice, 
            Boolean keepOverriddenCustomerPrice)
            : base(appObject, quote, lim)
        {
            this.KeepOverriddenDealerPrice = keepOverriddenDealerPrice;
            this.KeepOverriddenCustomerPrice = keepOverriddenCustomerPrice;
        }

        /// <summary>
        /// Settable after construction, so either price flag can be changed after the constructor
        /// has set it.
        /// </summary>
        public bool KeepOverriddenDealerPrice { get; set; }
        public bool KeepOverriddenCustomerPrice { get; set; }

    }
}
