using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// Passes the already calculated cancel decision for this quote to a hook, which may overwrite
    /// PreCalculatedValue.
    /// </summary>
    public class AllowCancelOrderParams : BaseQuoteProgrammingPointParams
    {
        #region constructors
        /// <summary>
        /// Constructor
        /// </summary>
        public AllowCancelOrderParams(clsApplicationObject appObject, clsQuotation quote, bool preCalculatedValue)
            : base(appObject, quote)
        {
            // Whatever the hook leaves in this property is the value the caller reads back.
            this.PreCalculatedValue = preCalculatedValue;
        }
        #endregion

        #region public properties
        /// <summary>
        /// Whether or not the CanEverCancelOrder function from the configurator common layer has already calculated an outcome.
        /// </summary>
        public bool PreCalculatedValue { get; set; }
        #endregion
    }
}
