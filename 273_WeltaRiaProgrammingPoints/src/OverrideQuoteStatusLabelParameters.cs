using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;
using System.Resources;

namespace WeltaRia.ProgrammingPoints
{
    ///<summary>
    /// Class that is used as a parameter when invoking the <see cref="CommonProgrammingPointID.OverrideQuoteStatusLabel"/> programming point.
    /// </summary>
    public class OverrideQuoteStatusLabelParameters
    {
        /// <summary>
        /// Default constructor to be used by Beforw quote status calculations on P+ core classes
        /// </summary>
        /// <param name="quoteStatus">original status</param>
        public OverrideQuoteStatusLabelParameters(string quoteStatus)
        {
            // The status is stored as passed, with no check for null or empty.
            this.QuoteStatus = quoteStatus;
        }

        /// <summary>
        /// Original Quote Status value
        /// </summary>
        public string QuoteStatus { get; set; }
    }

    /// <summary>
    /// Class that is used as a result parameter when invoking the OverrideQuoteStatusLabel programming point.
    /// This parameter is only used when the quote status search type is set to custom.
    /// </summary>
    public class OverrideQuoteStatusLabelResults
    {
        /// <summary>
        /// A constructor for the programming point parameter
        /// </summary>
        public OverrideQuoteStatusLabelResults()
        {
            // Starts empty, so a hook that never sets QuoteStatus returns an empty string, not a
            // resource name.
            this.QuoteStatus = string.Empty;
        }

        /// <summary>
        /// A string that defines the value of the quote status. The quote status is an enum-like string.
        /// This should be a value in the resource file whose name starts with "QuoteStatus".
        /// </summary>
        public string QuoteStatus { get; set; }
        
    }
}
