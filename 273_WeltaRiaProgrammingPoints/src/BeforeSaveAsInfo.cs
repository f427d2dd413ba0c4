using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;


namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// Contains params that can be changed before a quote is saved as
    /// </summary>
    public class BeforeSaveAsInfo : BaseQuoteProgrammingPointParams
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
        /// Constructor has 2 parameters
        /// </summary>
        public BeforeSaveAsInfo(clsQuotation quote, clsApplicationObject appObject)
            : base(appObject, quote)
        {
 
        }
    }
}
