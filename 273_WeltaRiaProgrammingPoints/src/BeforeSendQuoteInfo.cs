using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// Contains params that can be changed before a quote is sent
    /// </summary>
    public class BeforeSendQuoteInfo : BaseQuoteProgrammingPointParams
    {
        /// <summary>
        /// Save quote after PP code
        /// </summary>
        public bool SaveQuote;

        /// <summary>
        /// Dirty status of the current object being worked on
        /// </summary>
        public DirtyStatus QuoteDirtyStatus;

        /// <summary>
        /// Refresh quote after POST PP code
        /// </summary>
        public bool RefreshQuote;

        /// <summary> 
        /// Constructor has 3 parameters
        /// </summary>
        public BeforeSendQuoteInfo(clsQuotation quote, clsApplicationObject appObject, DirtyStatus quoteDirtyStatus)
            : base(appObject, quote)
        {
            // SaveQuote and RefreshQuote both stay false unless the hook sets them.
            this.QuoteDirtyStatus = quoteDirtyStatus;
        }
    }
}
