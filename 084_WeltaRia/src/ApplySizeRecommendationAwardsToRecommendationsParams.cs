/*
 * Pairs a list of awards with the recommendations they are applied to; both start null until the
 * caller assigns them.
 */
using System.Collections.Generic;

namespace WeltaRia
{
    public class ApplySizeRecommendationAwardsToRecommendationsParams
    {
        public ApplySizeRecommendationAwardsToRecommendationsParams()
        {
        }

        public List<IStandardSizeRecommendationAward> AwardsToApply { get; set; }
        public ObservableCollectionAsync<IStandardSizeRecommendation> RecommendationsToAward { get; set; }
    }
}
