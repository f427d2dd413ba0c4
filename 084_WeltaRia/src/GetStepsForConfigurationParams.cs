/*
 * Pairs a request type that holds a window group with a result type that holds a nullable step set
 * ID.
 */
namespace WeltaRia
{
    public class GetStepsForConfigurationParams
    {
        #region Public Members

        public AWindowGroup WindowGroup { get; private set; }
        #endregion

        #region Constructor

        public GetStepsForConfigurationParams(AWindowGroup WindowGroup)
        {
            this.WindowGroup = WindowGroup;
        }
        #endregion
    }
    
    public class GetStepsForConfigurationResults
    {
        #region ctor
        /// <summary>
        /// Null is accepted and kept as it is, so a result can carry no step set at all.
        /// </summary>
        public GetStepsForConfigurationResults(int? StepSetID)
        {
            this.StepSetID = StepSetID;
        }
        #endregion
        #region Public Members
        
        public int? StepSetID { get; set; }
        #endregion
    }
}
