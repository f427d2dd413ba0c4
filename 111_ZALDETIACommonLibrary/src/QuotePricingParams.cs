/*
 * A plain settings bag passed into quote pricing, holding flags, a tax code and a list of excluded
 * Guids, with no logic of its own.
 */
using System;
using System.Collections.Generic;
using ZALDETIA.CommonLibrary.Quotation;

namespace ZALDETIA.CommonLibrary
{
    public class QuotePricingParams
    {
        public bool TwoStepUser { get; set; }
        public bool TwoStep { get; set; }
        public bool UseCustomerPrice { get; set; }
        public bool PackingChargeIncludedInHandling { get; set; }
        public bool PackingChargeIncludeQuantity { get; set; }
        public bool DealerSystem { get; set; }
        public bool InsuranceCharges { get; set; }
        public SpecialOrderBeforePricingSetDisplayTBD SpecialOrderBeforePricingSetDisplayTBD { get; set; }
        /// <summary>
        /// May be null if never assigned.
        /// </summary>
        public ClientTaxCode TaxCode { get; set; }
        public bool CopyDealerPriceToCustomerPriceForManualLines { get; set; }
        public bool UseTwoStepPrice { get; set; }
        public bool UseCustomerListPriceCodes { get; set; }
        /// <summary>
        /// Has no initializer, so it is null until a caller assigns a list.
        /// </summary>
        public List<Guid> ExludedLIMList { get; set; }


        /// <summary>
        /// Whether or not to include incomplete payments in the pricing calculations
        /// </summary>
        public bool IncludeIncompletePaymentsInTotals { set; get; }
        /// <summary>
        /// Set to false explicitly, which is the same value every other bool here gets by default.
        /// </summary>
        public bool CalculateTwoStepTaxesUsingDealerData { get; set; } = false;

    }
}
