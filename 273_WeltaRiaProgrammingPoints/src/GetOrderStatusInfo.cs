using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;


namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// Returns the Order Status Information.  OrderNumber and QuoteIsReadOnly input params are 
    /// set by the Quote Editor. The OrderStatusCode, OrderStatusDescription, QuoteIsReadOnly, 
    /// ErrorCode and ErrorDescription output params are the caller's responsibilty to set.
    /// </summary>
    public class GetOrderStatusInfo : BaseQuoteProgrammingPointParams
    {
        // Input Parameters
        public string OrderNumber;
        
        // Output Parameters
        public string OrderStatusCode;
        /// <summary>
        /// All output fields stay null or false until the hook sets them.
        /// </summary>
        public string OrderStatusDescription;

        public string ErrorDescription;
        public string ErrorCode;
        /// <summary>
        /// Read-only also arrives as input, so the hook may keep it or replace it.
        /// </summary>
        public bool QuoteIsReadOnly;

        /// <summary> 
        /// Constructor 
        /// </summary>
        public GetOrderStatusInfo(clsQuotation quote, clsApplicationObject appObject)
            : base(appObject, quote)
        {
        }
    }
}
