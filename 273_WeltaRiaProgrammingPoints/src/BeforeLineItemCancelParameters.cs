using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// Parameters before a line is cancelled; the short constructor leaves SelectedLIM null and
    /// SuppressUI false.
    /// </summary>
    public class BeforeLineItemCancelParameters : BaseQuoteProgrammingPointParams
    {
        /// <summary>
        /// Sets SecondMeasure false explicitly; it would be false anyway as the bool default.
        /// </summary>
        public BeforeLineItemCancelParameters(clsQuotation quote, clsApplicationObject appObject) : base(appObject, quote) { SecondMeasure = false; }

        /// <summary>
        /// Used when a specific line is cancelled; secondMeasure marks the second pass of the
        /// measurement.
        /// </summary>
        public BeforeLineItemCancelParameters(clsQuotation quote, clsLineItemMaster selectedLIM, clsApplicationObject appObject, bool secondMeasure, bool suppressUI) : base(appObject, quote)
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
