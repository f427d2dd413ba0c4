// CentralizedProductFilterRuleForStoreView: missing from the first commit; written from its callers (055 ARemoteDataAccessSQL, 121).

namespace ZALDETIA.CommonLibrary.CentralizedProductFiltering
{
    public class CentralizedProductFilterRuleForStoreView : CentralizedProductFilterRuleForAdmin
    {
    }
}
