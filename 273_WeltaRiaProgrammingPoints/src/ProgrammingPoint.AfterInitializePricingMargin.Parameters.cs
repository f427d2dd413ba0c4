using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// Input Parameter for the <see cref="CommonProgrammingPointID.AfterInitializePricingMargin"/> programming point.
    /// </summary>
    public class AfterInitializePricingMarginParameters : PricingMarginInfo
    {
        /// <summary>
        /// Gets/sets the <see cref="clsQuotation"/> object
        /// </summary>
        public clsQuotation Quote { get; set; }

        /// <summary>
        /// Gets/sets whether quote is two step or not.
        /// </summary>
        public bool TwoStepUser { get; set; }
    }

    /// <summary>
    /// Output Parameter for the <see cref="CommonProgrammingPointID.AfterInitializePricingMargin"/> programming point.
    /// </summary>
    public class AfterInitializePricingMarginResults : PricingMarginInfo
    {}
}
