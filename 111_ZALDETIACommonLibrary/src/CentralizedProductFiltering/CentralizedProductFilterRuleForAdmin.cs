// CentralizedProductFilterRuleForAdmin, used by 055 ARemoteDataAccessSQL and 121.
namespace ZALDETIA.CommonLibrary.CentralizedProductFiltering
{
    /// <summary>
    /// A flat row for one rule: IDs, order, dates and two description strings, with no
    /// serialization or logic. Its dates default to DateTime.MinValue, unlike
    /// CentralizedProductFilterRule's EndDate.
    /// </summary>
    public class CentralizedProductFilterRuleForAdmin
    {
        public bool AllClients { get; set; }
        public int ClientHierarchyID { get; set; }
        public string ConditionDescription { get; set; }
        public System.DateTime EffectiveDate { get; set; }
        public System.DateTime EndDate { get; set; }
        public int RuleID { get; set; }
        public int RuleOrder { get; set; }
        public string TargetActionDescription { get; set; }
    }
}
