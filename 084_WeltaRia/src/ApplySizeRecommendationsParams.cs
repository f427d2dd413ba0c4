/*
 * Collects the recommendations to apply, a slot for validated ones, a cloned windowset, a cancel
 * flag and a window group snapshot; every member is a settable property that starts at null or
 * false.
 */
namespace WeltaRia
{
    public class ApplySizeRecommendationsParams
    {
        #region Ctor
         public ApplySizeRecommendationsParams()
        {
        }
        #endregion

        #region Properties

        public IStandardSizeRecommendationCollection StandardSizeRecommendations { get; set; }
        public IStandardSizeRecommendationCollection ValidatedRecommendations { get; set; }
        public AWindowset ClonedWS { get; set; }
        public bool CancelPending { get; set; }
        public WindowGroupCloneSnapshot WindowGroupSnapShot { get; set; }
        #endregion
    }
}
