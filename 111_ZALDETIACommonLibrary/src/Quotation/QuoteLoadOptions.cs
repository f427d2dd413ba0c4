/*
 * Holds option flags for resetting fields when copying. The base class carries pricing, approval,
 * BOM, installation and contract switches. The line-item master options add a switch to skip
 * line-item reset, and the quote options add a set of LineItemMasterIDs that narrows which line
 * items are reset.
 */
using System;
using System.Collections.Generic;

using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary.Quotation
{
    public class QuoteResetFieldsForCopyOptions: LineItemMasterResetFieldsForCopyOptions
    {
        /// <summary>
        /// List of LineItemMasterIDs if empty all line items will be reset.
        /// </summary>
        public HashSet<Guid> LineItemMasterIDsToReset { get; set; }
    }
    public class LineItemMasterResetFieldsForCopyOptions: ResetFieldsForCopyOptions
    {
        public bool SkipLineItemReset { get; set; }
    }
    
    public class ResetFieldsForCopyOptions
    {
        public bool RemoveSpecialOrderApproval { get; set; }
        public bool KeepSpecialOrderPricing { get; set; }
        public bool ResetSpecialOrderBOM { get; set; }
        public bool KeepVendorIndependentPricing { get; set; }
        public bool KeepManufacturerPricingLocked { get; set; }
        public bool ClearInstallationCharges { get; set; }
        public bool KeepContractAdjustment { get; set; }

    }
}
