using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// Base class for any LineItemMaster based ProgrammingPoints.
    /// </summary>
    public abstract class BaseLineItemMasterProgrammingPointParams : BaseQuoteProgrammingPointParams
    {
        /// <summary>
        /// Gets or sets the LineItemMaster.
        /// </summary>
        /// <value>
        /// The part.
        /// </value>
        public clsLineItemMaster LineItemMaster { get; set; }

        /// <summary>
        /// Initializes a new instance of the <see cref="BaseLineItemMasterProgrammingPointParams"/> class.
        /// </summary>
        /// <param name="appObject">The application object.</param>
        /// <param name="quote">The quote.</param>
        /// <param name="lineItemMaster">The Line item master.</param>
        public BaseLineItemMasterProgrammingPointParams(clsApplicationObject appObject, clsQuotation quote, clsLineItemMaster lineItemMaster)
                : base(appObject, quote)
        {
            // Stored without a null check, like the quote and application object from the base
            // class.
            this.LineItemMaster = lineItemMaster;
        }
    }
}
