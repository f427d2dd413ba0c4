using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;
using DorroTo;

namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// For the <see cref="CommonProgrammingPointID.AfterSetShipDateRestrictions"/> programming point.
    /// </summary>
    public class AfterSetShipDateRestrictionsParameters : BaseQuoteProgrammingPointParams
    {
        /// <summary>
        /// Excluded Days of the Week (Dates are Null)
        /// </summary>
        public ZALDETIACalendarControl.ExcludedDates ExcludedDays { get; set; }

        /// <summary>
        /// Public Constructor
        /// </summary>
        /// <param name="appObject"></param>
        /// <param name="quote"></param>
        /// <param name="excludedDates"></param>
        public AfterSetShipDateRestrictionsParameters(clsApplicationObject appObject, clsQuotation quote, ZALDETIACalendarControl.ExcludedDates excludedDates )
            : base(appObject, quote)
        {
            // The same ExcludedDates instance is stored, so a hook that edits its members changes
            // the caller's object.
            this.ExcludedDays = excludedDates;
        }
    }
}
