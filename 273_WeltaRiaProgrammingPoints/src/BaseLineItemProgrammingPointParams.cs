using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// Base class for any LineItem based Programming Points.
    /// </summary>
    public abstract class BaseLineItemProgrammingPointParams : BaseQuoteProgrammingPointParams
    {
        /// <summary>
        /// Gets or sets the LineItem.
        /// </summary>
        public clsLineItem LineItem { get; set; }

        /// <summary>
        /// Gets or sets the LineItemMaster.
        /// </summary>
        public clsLineItemMaster LineItemMaster { get; set; }

        /// <summary>
        /// Initializes a new instance of the <see cref="BaseLineItemProgrammingPointParams" /> class.
        /// </summary>
        /// <param name="appObject">The application object.</param>
        /// <param name="quote">The quote.</param>
        /// <param name="lineItem">The line item.</param>
        public BaseLineItemProgrammingPointParams(clsApplicationObject appObject, clsQuotation quote, clsLineItem lineItem)
                : base(appObject, quote)
        {
            // LineItemMaster is left null by this overload, so code reading it must allow for a
            // line item passed alone.
            this.LineItem = lineItem;
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="BaseLineItemProgrammingPointParams" /> class.
        /// </summary>
        /// <param name="appObject">The application object.</param>
        /// <param name="quote">The quote.</param>
        /// <param name="lineItemMaster">The line item master.</param>
        /// <param name="lineItem">The line item.</param>
        public BaseLineItemProgrammingPointParams(
                clsApplicationObject appObject,
                clsQuotation quote,
                clsLineItemMaster lineItemMaster,
                clsLineItem lineItem)
                : base(appObject, quote)
        {
            // Sets both references; this class does not check that the line item belongs to the
            // given master.
            this.LineItem = lineItem;
            this.LineItemMaster = lineItemMaster;
        }
    }
}
