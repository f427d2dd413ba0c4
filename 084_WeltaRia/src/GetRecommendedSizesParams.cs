/*
 * Carries a recommendation collection, a cloned windowset, a cancel flag and previously generated
 * recommendations; all start at null or false.
 */
using ZALDETIA.CommonLibrary;

namespace WeltaRia
{
    public class GetRecommendedSizesParams
    {
        public GetRecommendedSizesParams()
        {
        }

        public IStandardSizeRecommendationCollection StandardSizeRecommendations { get; set; }

        public AWindowset ClonedWS { get; set; }

        public bool CancelPending { get; set; }

        public ObservableCollectionAsync<IStandardSizeRecommendation> PreviouslyGeneratedRecs { get; set; }
    }
}
