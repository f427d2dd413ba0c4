using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// Input Parameter for the <see cref="CommonProgrammingPointID.BeforeSetPricingWorksheetMarginValue"/> programming point.
    /// </summary>
    public class BeforeSetPricingWorksheetMarginValueParameters : PricingMarginInfo
    {
        /// <summary>
        /// Gets/sets the quote instance.
        /// </summary>
        public clsQuotation Quote { get; set; }

        /// <summary>
        /// Gets/sets the AppObject instance.
        /// </summary>
        public clsApplicationObject AppObject { get; set; }

        /// <summary>
        /// Gets/sets whether two step user or not.
        /// </summary>
        public bool TwoStepUser { get; set; }

        /// <summary>
        /// Gets/sets the FirstLineMarginAmt value.
        /// </summary>
        public float FirstLineMarginAmt { get; set; }

        /// <summary>
        /// Gets/sets the FirstLineMarginPct value.
        /// </summary>
        public float FirstLineMarginPct { get; set; }

        /// <summary>
        /// Gets/sets the FirstLineTwoStepAmt value.
        /// </summary>
        public float FirstLineTwoStepAmt { get; set; }

        /// <summary>
        /// Gets/sets the FirstLineTwoStepPct value.
        /// </summary>
        public float FirstLineTwoStepPct { get; set; }
    }

    /// <summary>
    /// Output Parameter for the <see cref="CommonProgrammingPointID.BeforeSetPricingWorksheetMarginValue"/> programming point.
    /// </summary>
    public class BeforeSetPricingWorksheetMarginValueResults : PricingMarginInfo
    {
        /// <summary>
        /// Gets/sets the FirstLineMarginAmt value.
        /// </summary>
        public float FirstLineMarginAmt { get; set; }

        /// <summary>
        /// Gets/sets the FirstLineMarginPct value.
        /// </summary>
        public float FirstLineMarginPct { get; set; }

        /// <summary>
        /// Gets/sets the FirstLineTwoStepAmt value.
        /// </summary>
        public float FirstLineTwoStepAmt { get; set; }

        /// <summary>
        /// Gets/sets the FirstLineTwoStepPct value.
        /// </summary>
        public float FirstLineTwoStepPct { get; set; }
    }
}
