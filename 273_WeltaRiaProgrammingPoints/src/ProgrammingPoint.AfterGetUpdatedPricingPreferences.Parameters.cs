using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.Preferences;

namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// Input Parameter for the <see cref="CommonProgrammingPointID.AfterGetUpdatedPricingPreferences"/> programming point.
    /// </summary>
    public class AfterGetUpdatedPricingPreferencesParameters
    {
        /// <summary>
        /// Gets/sets the quote instance.
        /// </summary>
        public clsQuotation Quote { get; set; }

        /// <summary>
        /// Gets/sets whether user is two step or not.
        /// </summary>
        public bool TwoStepUser { get; set; }

        /// <summary>
        /// Gets/sets the pricing preferences.
        /// </summary>
        public QuotingPreferences Preferences { get; set; }
    }

    /// <summary>
    /// Output Parameter for the <see cref="CommonProgrammingPointID.AfterGetUpdatedPricingPreferences"/> programming point.
    /// </summary>
    public class AfterGetUpdatedPricingPreferencesResults : PricingMarginInfo
    {}
}
