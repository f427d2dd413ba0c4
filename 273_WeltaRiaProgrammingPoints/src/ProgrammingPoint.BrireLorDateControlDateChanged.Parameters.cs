using System;

using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// For the <see cref="CommonProgrammingPointID.BrireLorDateControlDateChanged"/> programming point.
    /// </summary>
    public class BrireLorDateControlDateChangedParameters : BaseQuoteProgrammingPointParams
    {
        /// <summary>
        /// Selected Date which was entered by the used
        /// </summary>
        public DateTime DateToValidate { get; set; }

        /// <summary>
        /// If an error results out of the programming point, set the 
        /// error message.
        /// </summary>
        public string ErrorMessage { get; set; }

        /// <summary>
        /// Public Constructor
        /// </summary>
        /// <param name="appObject"></param>
        /// <param name="quote"></param>
        /// <param name="dateToValidate"></param>
        public BrireLorDateControlDateChangedParameters(clsApplicationObject appObject, clsQuotation quote, DateTime dateToValidate)
            : base(appObject, quote)
        {
            // Stored as passed, including any time-of-day part; the hook validates this value.
            this.DateToValidate = dateToValidate;
            // Starts empty rather than null, so callers can test for an error with an empty-string
            // check and no null guard.
            this.ErrorMessage = String.Empty;
        }
    }
}
