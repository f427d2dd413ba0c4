using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// Contains params that can be changed before a quote is printed
    /// </summary>
    public class BeforePrintQuoteInfo : BaseQuoteProgrammingPointParams
    {
        /// <summary>
        /// A possibly updated version of QuotationName - this CAN be set within a programming point
        /// </summary>
        public string DesignName;

        /// <summary>
        /// A possibly updated version of CustomerNumber - this CAN be set within a programming point
        /// </summary>
        public string CustomerNumber;

        /// <summary>
        /// A possibly updated version of OrderNumber - this CAN be set within a programming point
        /// </summary>
        public string OrderNumber;

        /// <summary>
        /// Holds error to display
        /// </summary>
        public string ErrorToDisplay;

        /// <summary>
        /// Save quote after PP code
        /// </summary>
        public bool SaveQuote;

        /// <summary>
        /// Dirty status of the current object being worked on
        /// </summary>
        public DirtyStatus QuoteDirtyStatus;
 
        /// <summary> 
        /// Constructor has 3 parameters
        /// </summary>
        public BeforePrintQuoteInfo(clsQuotation quote, clsApplicationObject appObject, DirtyStatus oQuoteDirtyStatus)
            : base(appObject, quote)
        {
            // Only the dirty status is set here; the names, numbers and SaveQuote stay at their
            // defaults of null and false.
            this.QuoteDirtyStatus = oQuoteDirtyStatus;
        }
    }
}
