using ZALDETIA.ApplicationObject;

namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// The precalculated outcome is passed in so a hook can keep or override it.
    /// </summary>
    public class CanEverCancelOrderParams : BaseProgrammingPointParams
    {
        #region constructors
        /// <summary>
        /// Constructor
        /// </summary>
        public CanEverCancelOrderParams(clsApplicationObject appObject, bool preCalculatedValue)
            : base(appObject)
        {
            // Settable afterwards, so the value read back after the hook may differ from the one
            // passed in.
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
