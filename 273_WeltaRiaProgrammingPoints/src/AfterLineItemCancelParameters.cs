using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// Same shape as the before cancel parameters, passed after the line was cancelled.
    /// </summary>
    public class AfterLineItemCancelParameters : BaseQuoteProgrammingPointParams
    {
        /// <summary>
        /// Leaves SelectedLIM null and SuppressUI false.
        /// </summary>
        public AfterLineItemCancelParameters(clsQuotation quote, clsApplicationObject appObject) : base(appObject, quote) { SecondMeasure = false; }

        /// <summary>
        /// Takes the same arguments in the same order as the before cancel constructor.
        /// </summary>
        public AfterLineItemCancelParameters(clsQuotation quote, clsLineItemMaster selectedLIM, clsApplicationObject appObject, bool secondMeasure, bool suppressUI) : base(appObject, quote)
        {
            SelectedLIM = selectedLIM;
            SecondMeasure = secondMeasure;
            SuppressUI = suppressUI;
        }

        /// <summary>
        /// ModelPattern method for 'canceled' lines 
        /// </summary>
        public clsLineItemMaster SelectedLIM { get; set; }

        /// <summary>
        /// flag to indicate if existing forms that need a message be suppressed 
        /// </summary>
        public bool SuppressUI { get; set; }

        /// <summary>
        /// Flag to ind tell if already processing the second measurement.
        /// </summary>
        public bool SecondMeasure { get; set; }
    }
}
