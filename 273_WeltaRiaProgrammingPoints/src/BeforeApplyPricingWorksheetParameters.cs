using System;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// Class that is used as a parameter when invoking the <see cref="CommonProgrammingPointID.BeforeApplyPricingWorksheet"/>
    /// programming point.
    /// </summary>
    public class BeforeApplyPricingWorksheetParameters
    {
        /// <summary>
        /// Gets or sets the current <see cref="clsQuotation"/> instance.
        /// This is the quote for which the pricing highlight work sheet is updating.
        /// </summary>
        public clsQuotation Quote { get; set; }

        /// <summary>
        /// Gets or sets the list of <see cref="clsLineItemMaster"/> instances that are about the be updated by
        /// the pricing highlight work sheets.
        /// </summary>
        public LineItemMasterList LinesToUpdate { get; set; }

        /// <summary>
        /// Gets or sets the Boolean flag that determines if the user wants to apply the changes to 
        /// the set up charges or not.
        /// </summary>
        public bool ApplyChangesToSetupCharge { get; set; }

        /// <summary>
        /// Gets or sets the flag that determines if the message should be displayed or not.
        /// </summary>
        public bool HideUpdatePreferenceMessage {get;set;}
    }
}
