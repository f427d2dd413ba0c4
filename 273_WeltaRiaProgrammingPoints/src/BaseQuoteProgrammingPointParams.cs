using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// Adds the quote to the application object; quote-level, line-item and line-item-master
    /// parameters all derive from it.
    /// </summary>
    public abstract class BaseQuoteProgrammingPointParams : BaseProgrammingPointParams
    {
        /// <summary>
        /// Gets or sets the quote.
        /// </summary>
        public clsQuotation Quote { get; set; }

        /// <summary>
        /// Initializes a new instance of the <see cref="BaseQuoteProgrammingPointParams"/> class.
        /// </summary>
        /// <param name="appObject">The application object.</param>
        /// <param name="quote">The quote.</param>
        public BaseQuoteProgrammingPointParams(clsApplicationObject appObject, clsQuotation quote)
                : base(appObject)
        {
            // Stored without a null check, so add-ins that read Quote must handle a null quote.
            this.Quote = quote;
        }
    }
}
