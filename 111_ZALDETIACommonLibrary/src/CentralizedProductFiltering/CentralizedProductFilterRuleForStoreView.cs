// CentralizedProductFilterRuleForStoreView, used by 055 ARemoteDataAccessSQL and 121.

namespace ZALDETIA.CommonLibrary.CentralizedProductFiltering
{
    /// <summary>
    /// The admin row with the brand's ID and name added; every other property is inherited
    /// unchanged.
    /// </summary>
    public class CentralizedProductFilterRuleForStoreView : CentralizedProductFilterRuleForAdmin
    {
        public int BrandID { get; set; }
        public string BrandName { get; set; }
    }
}
