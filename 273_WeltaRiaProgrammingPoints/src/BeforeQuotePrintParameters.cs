using System.Collections.Generic;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// Lets custom code choose the lines to print and ask for a refresh before printing.
    /// </summary>
    public class BeforeQuotePrintParameters : BaseQuoteProgrammingPointParams
    {
        /// <summary>
        /// Construct
        /// </summary>
        /// <param name="appObject"></param>
        /// <param name="quote"></param>
        public BeforeQuotePrintParameters(clsApplicationObject appObject, clsQuotation quote) : base(appObject, quote) { }

        /// <summary>
        /// SelectedLines means which lines you want to print with Set to Quote
        /// </summary>
        public List<clsLineItemMaster> SelectedLines { get; set; }

        /// <summary>
        /// Refresh Line Items and Mark quote dirty if you should need to modify the line item costs in the before print program point
        /// </summary>
        public bool RefreshLinesAndMarkQuoteDirty { get; set; }
    }
}
