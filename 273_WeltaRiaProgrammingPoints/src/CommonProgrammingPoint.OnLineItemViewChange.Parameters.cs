using System;

using ZALDETIA.ApplicationObject;

namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// Class that is used as a parameter when invoking the <see cref="CommonProgrammingPointID.OnLineItemViewChange"/> programming point.
    /// </summary>
    public class OnLineItemViewChangeParameters
    {
        /// <summary>
        /// Constructor for the <see cref="OnLineItemViewChangeParameters"/> class.
        /// </summary>
        /// <param name="quoteID">The quote being viewed.</param>
        /// <param name="setting">The view setting selected.</param>
        public OnLineItemViewChangeParameters(Guid quoteID, LineItemViewSetting setting)
        {
            // The quote is identified by its ID only; Guid.Empty is not rejected.
            QuoteID = quoteID;
            // The setting is stored as passed.
            CurrentSetting = setting;
        }
        /// <summary>
        /// The quote ID
        /// </summary>
        public Guid QuoteID { get; set; }
        /// <summary>
        /// The currently selected line item view setting.
        /// </summary>
        public LineItemViewSetting CurrentSetting { get; set; }
    }
}
