using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// The short constructor leaves both quotes null; the longer one gives source and new quote.
    /// </summary>
    public class NewQuoteInfo : BaseProgrammingPointParams
    {
        /// <summary>
        /// Constructor.
        /// </summary>
        public NewQuoteInfo(clsApplicationObject appObject) 
            : base(appObject)
        {
            
        }

        /// <summary>
        /// Constructor.
        /// </summary>
        public NewQuoteInfo(clsApplicationObject appObject, clsQuotation originalQuote, clsQuotation newQuote)
            : base(appObject)
        {
            // The source quote may be null when built with the short constructor, so hooks should
            // check it.
            SourceQuote = originalQuote;
            NewQuote = newQuote;
        }

        /// <summary>
        /// Gets or sets source quote.
        /// </summary>
        public clsQuotation SourceQuote { get; set; }

        /// <summary>
        /// Gets or sets new quote.
        /// </summary>
        public clsQuotation NewQuote { get; set; }
    }
}
