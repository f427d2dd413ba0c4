// CentralizedProductFilterRuleForStoreView: missing from the first commit; written from its callers (055 ARemoteDataAccessSQL, 121).

namespace ZALDETIA.CommonLibrary.CentralizedProductFiltering
{
    public class CentralizedProductFilterRuleForStoreView : CentralizedProductFilterRuleForAdmin
    {
        public int BrandID { get; set; }
        public string BrandName { get; set; }
    }
}
