using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.ApplicationObject;

namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// Parameter for the <see cref="CommonProgrammingPointID.QuoteIsReadOnlyCheck"/> programming point
    /// </summary>
    public class QuoteIsReadOnlyCheckParameters : BaseQuoteProgrammingPointParams
    {
        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="quote"></param>
        /// <param name="appObject"></param>
        public QuoteIsReadOnlyCheckParameters(clsQuotation quote, clsApplicationObject appObject)
            : base(appObject, quote)
        { 
        }
    }

    /// <summary>
    /// Results of <see cref="CommonProgrammingPointID.QuoteIsReadOnlyCheck"/> programming point
    /// </summary>
    public class QuoteIsReadOnlyCheckResults
    {
        /// <summary>
        /// Programming point result. To make quote read only and deny edit, set to true.
        /// By default, the quote is not read only.
        /// </summary>
        public bool ReadOnly { get; set; }

        /// <summary>
        /// Programming point result. The value stored in this property, will be displayed in
        /// the alert dialog box in case quote is marked read only by <see cref="ReadOnly"/> flag.
        /// </summary>
        public string Message { get; set; }

        /// <summary>
        /// Programming point result. The value stored in this property, will be displayed as the caption of
        /// the alert dialg box, if quote is marked as read only by <see cref="ReadOnly"/> flag.
        /// </summary>
        public string Caption { get; set; }

        /// <summary>
        /// Constructor
        /// </summary>
        public QuoteIsReadOnlyCheckResults()
        {
            // Defaults to editable with empty texts, so a hook that does nothing leaves the quote
            // editable.
            this.ReadOnly = false;
            this.Message = string.Empty;
            // An empty caption is stored as is, with no fallback title supplied here.
            this.Caption = string.Empty;
        }
    }
}
