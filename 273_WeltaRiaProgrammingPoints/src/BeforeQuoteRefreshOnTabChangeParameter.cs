using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// Information about programming point called before ZALDETIA.ApplicationObject.clsApp.RefreshQuoteOnTabChange function
    /// </summary>
    public class BeforeQuoteRefreshOnTabChangeParameter : BaseQuoteProgrammingPointParams
    {
        /// <summary>
        /// Defines whether it is necessary to skip refreshing lines or not
        /// </summary>
        public bool SkipRefreshLines
        {
            get;
            set;
        }

        /// <summary>
        /// The caller's choice of skipping line refresh is passed in and the hook may change it.
        /// </summary>
        public BeforeQuoteRefreshOnTabChangeParameter
            (
                clsQuotation quote, 
                clsApplicationObject appObject,
                bool skipRefreshLines
            )
            : base(appObject, quote)
        {
            SkipRefreshLines = skipRefreshLines;
            
        }
    }
}
