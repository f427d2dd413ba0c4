using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// Parameter class for 'DuringCopyLIToQuoteBeforeUpdate' programming point
    /// </summary>
    public class DuringCopyLIToQuoteBeforeUpdateParameters : BaseLineItemMasterProgrammingPointParams
    {
        #region Constructor
        /// <summary>
        /// Constructor with 3 parameters
        /// </summary>
        /// <param name="lineItemMaster">LineItemMaster instance of the LineItemMaster being copied</param>
        /// <param name="quote">Quotation instance</param>
        /// <param name="appObject">Reference for the clsApplicationObject</param>
        public DuringCopyLIToQuoteBeforeUpdateParameters(clsLineItemMaster lineItemMaster, clsQuotation quote, 
            clsApplicationObject appObject)
            : base(appObject, quote, lineItemMaster)
        { }
        #endregion
    }
}
