using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// Class that is used as a parameter when invoking the <see cref="CommonProgrammingPointID.ValidateQuoteForSKUSave"/> programming point.
    /// </summary>
    public class ValidateQuoteForSKUSaveParameters : BaseQuoteProgrammingPointParams
    {
        /// <summary>
        /// Gets or sets the error message, that needs to be populated by the programming point,
        /// in case the pre-save validations fail.
        /// </summary>
        public string ErrorMessage { get; set; }

        /// <summary>
        /// Constructor
        /// </summary> 
        /// <param name="appObject"></param>
        /// <param name="quote"></param>
        public ValidateQuoteForSKUSaveParameters(clsApplicationObject appObject, clsQuotation quote)
            : base(appObject, quote) { }
    }
}
