using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// Programming point params relative to line item master related options (Used in <see cref="CommonProgrammingPointID.IsLineOptionViewableByUser"/>
    /// </summary>
    public class LineItemMasterRelatedParams : BaseLineItemMasterProgrammingPointParams
    {
        /// <summary>
        /// Constructor for <see cref="LineItemMasterRelatedParams"/> class
        /// </summary>
        /// <param name="appObject"></param>
        /// <param name="quote"></param>
        /// <param name="line"></param>
        public LineItemMasterRelatedParams(
            clsApplicationObject appObject, 
            clsQuotation quote, 
            clsLineItemMaster line) 
            : base(appObject, quote, line)
        { 
        }
    }
}
