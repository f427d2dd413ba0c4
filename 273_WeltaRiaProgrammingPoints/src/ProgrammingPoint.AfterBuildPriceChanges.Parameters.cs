using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// Class representing info related to pricing margins.
    /// </summary>
    public class PricingMarginInfo
    {
        /// <summary>
        /// Gets/sets the margin amount
        /// </summary>
        public float MarginAmt { get; set; }

        /// <summary>
        /// Gets/sets the margin percent
        /// </summary>
        public float MarginPct { get; set; }

        /// <summary>
        /// Gets/sets the two step amount
        /// </summary>
        public float TwoStepAmt { get; set; }

        /// <summary>
        /// Gets/sets the two step percent
        /// </summary>
        public float TwoStepPct { get; set; }
    }

    /// <summary>
    /// Input Parameter for the <see cref="CommonProgrammingPointID.AfterBuildPriceChanges"/> programming point.
    /// </summary>
    public class AfterBuildPriceChangesParameters
    {
        /// <summary>
        /// Gets/sets the <see cref="clsQuotation"/> object
        /// </summary>
        public clsQuotation Quote { get; set; }

        /// <summary>
        /// Gets/sets the <see cref="PriceChanges"/> object
        /// </summary>
        public PriceChanges PriceChanges { get; set; }

        /// <summary>
        /// Gets/sets a bool value whether two step user or not.
        /// </summary>
        public bool TwoStepUser { get; set; }
    }

    /// <summary>
    /// Output Parameter for the <see cref="CommonProgrammingPointID.AfterBuildPriceChanges"/> programming point.
    /// </summary>
    public class AfterBuildPriceChangesResults
    {
        /// <summary>
        /// Gets/sets the <see cref="PriceChanges"/> object
        /// </summary>
        public PriceChanges PriceChanges { get; set; }
    }
}
