using System;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// Passed for global changes, either to all line item masters or to a chosen set.
    /// </summary>
    public class GlobalChangesInfo : BaseQuoteProgrammingPointParams
    {
        /// <summary>
        /// apply changes to all
        /// </summary>
        public GlobalChangesInfo(ZALDETIA.ApplicationObject.clsApplicationObject appObject, ZALDETIA.CommonLibrary.Quotation.clsQuotation quote, bool currentResult, bool productChange)
            : base(appObject, quote)
        {
            // AffectedLineItemMasterIDs is null here, which marks a change applied to all rather
            // than to selected masters.
            CurrentResult = currentResult;
            AffectedLineItemMasterIDs = null;
            IsProductChange = productChange;
        }

        /// <summary>
        /// apply changes to selected
        /// </summary>
        public GlobalChangesInfo(ZALDETIA.ApplicationObject.clsApplicationObject appObject, ZALDETIA.CommonLibrary.Quotation.clsQuotation quote, Guid[] affectedLineItemMasterIDs, bool productChange)
            : base(appObject, quote)
        {
            // CurrentResult is not set by this constructor and starts false.
            AffectedLineItemMasterIDs = affectedLineItemMasterIDs;
            IsProductChange = productChange;
        }

        /// <summary>
        /// IDs of the line item masters the changes are applied to
        /// </summary>
        public Guid[] AffectedLineItemMasterIDs { get; set; }
  
        /// <summary>
        /// Line item master whose configuration or pricing is changed
        /// </summary>
        /// <remarks>
        /// This should be filled in by programming points running after CreateCommand in the call stack (currently ApplyGlobalChanges and ApplyLocalChanges)
        /// </remarks>
        public clsLineItemMaster AffectedLineItemMaster { get; set; }

        /// <summary>
        /// CurrentResult;
        /// </summary>
        public bool CurrentResult { get; set; }


        /// <summary>
        /// Set to true if global changes is on product change
        /// </summary>
        public bool IsProductChange { get; private set; }
    }
}
