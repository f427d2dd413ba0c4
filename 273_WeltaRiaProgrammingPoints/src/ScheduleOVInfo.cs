using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// Inputs for scheduling OV, and what the hook sends back to the caller.
    /// </summary>
    public class ScheduleOVInfo : BaseQuoteProgrammingPointParams
    {
        #region constructors
        /// <summary>
        /// Constructor
        /// </summary>
        public ScheduleOVInfo(clsApplicationObject appObject, clsQuotation quote, bool isQuoteDirty)
            : base(appObject, quote)
        {
            // The dirty state at the time of the call, passed so the hook can decide whether to
            // save.
            IsQuoteDirty = isQuoteDirty;
        }
        #endregion

        #region public properties
        /// <summary>
        /// Whether or not the QuoteEditor Quote is Dirty
        /// </summary>
        public bool IsQuoteDirty { get; set; }

        /// <summary>
        /// A message from OV to the user, sent via the Programming Point.
        /// </summary>
        public string ReturnMessage { get; set; }

        /// <summary>
        /// Whether or not to save the quote.
        /// </summary>
        public bool ForceSave { get; set; }

        /// <summary>
        /// Text for Verification Complete Label
        /// </summary>
        public string VerificationCompleteLabel { get; set; }

        /// <summary>
        /// Whether or not a user will have modified quote information while scheduling OV, for the purpose of affecting the Contact Verified Flag.
        /// </summary>
        public bool InfoReturnedFromOV { get; set; }

        /// <summary>
        /// Whether or not user has modified contact while scheduling OV, for the purpose of affecting the Contact Verified Flag.
        /// </summary>
        public bool ContactInfoChanged { get; set; }
        #endregion
    }
}
