using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.ApplicationObject;

namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// For the <see cref="CommonProgrammingPointID.PerformLeadTimeUpdate"/> programming point.
    /// Allows the configurator to customize when a lead time update should be performed.
    /// </summary>
    public class PerformLeadTimeUpdateParams : BaseLineItemMasterProgrammingPointParams
    {
        public PerformLeadTimeUpdateParams(clsApplicationObject appObject, clsQuotation quote, clsLineItemMaster lim) 
            : base(appObject, quote, lim)
        {
            // Defaults to PKUpdate, so a caller that never sets UpdateLocation reports that
            // location to the hook.
            UpdateLocation = UpdateLocations.PKUpdate;
        }
       
        /// <summary>
        /// Indicates where the lead time update is being performed.
        /// </summary>
        public UpdateLocations UpdateLocation { get; set; }
    }
}
