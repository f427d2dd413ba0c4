using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;

namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// Class that is used as a parameter when invoking the <see cref="CommonProgrammingPointID.UpdatePricingWorksheetSettings"/> programming point.
    /// </summary>
    public class UpdatePricingWorksheetSettingsParameters : BaseProgrammingPointParams
    {
        /// <summary>
        /// Gets or sets the PricingWorksheetSettings.
        /// Use the object to add or remove columns or values to/from the pricing highlighting worksheet.
        /// </summary>
        public PricingWorksheetSettings PricingWorksheetSettings { get; set; }

        /// <summary>
        /// Constructor for the UpdatePricingWorksheetSettingsParameters class.
        /// </summary>
        /// <param name="appObject"></param>
        public UpdatePricingWorksheetSettingsParameters(clsApplicationObject appObject) : base(appObject) { }
    }
}
