using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// Parameter class for 'DuringCopyQuoteBeforeUpdate' programming point
    /// </summary>
    public class DuringCopyQuoteBeforeUpdateParameters : BaseProgrammingPointParams
    {
        #region Constructor
        /// <summary>
        /// Constructor with 3 parameters
        /// </summary>
        /// <param name="quote">new copied quote</param> 
        /// <param name="origQuote">orignal quote which is being copied</param> 
        /// <param name="appObject">Reference for the clsApplicationObject</param>
        public DuringCopyQuoteBeforeUpdateParameters(clsQuotation quote, clsQuotation origQuote, clsApplicationObject appObject)
            : base(appObject)
        {
            // Quote is the new copy and OriginalQuote the source, so edits go to Quote.
            Quote = quote;
            OriginalQuote = origQuote;
        }

        #endregion

        public clsQuotation Quote { get; private set; }

        /// <summary>
        /// The source quote being copied, given for reference.
        /// </summary>
        public clsQuotation OriginalQuote { get; private set; }
    }
}
