using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// Passes the already calculated uncancel decision for this quote to a hook, which may
    /// overwrite PreCalculatedValue.
    /// </summary>
    public class AllowUncancelOrderParams : BaseQuoteProgrammingPointParams
    {
        #region constructors
        /// <summary>
        /// Constructor
        /// </summary>
        public AllowUncancelOrderParams(clsApplicationObject appObject, clsQuotation quote, bool preCalculatedValue)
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
