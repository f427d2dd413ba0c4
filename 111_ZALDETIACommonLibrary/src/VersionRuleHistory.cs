// VersionRuleHistory, used by 055 ARemoteDataAccessSQL and 121.
namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// Only auto-properties and no logic, so a new instance has null strings, zero numbers and
    /// DateTime.MinValue dates until each is set.
    /// </summary>
    public class VersionRuleHistory
    {
        public string BrandID { get; set; }
        public int BrandVersion { get; set; }
        public string Description { get; set; }
        public string DetailDescription { get; set; }
        /// <summary>
        /// EffectiveDate and EndDate are non-nullable, so an unset end date reads as
        /// DateTime.MinValue rather than null.
        /// </summary>
        public System.DateTime EffectiveDate { get; set; }
        public System.DateTime EndDate { get; set; }
        public string HistoryID { get; set; }
        public System.DateTime ModifiedDate { get; set; }
        public VersionType RuleType { get; set; }
        public string UserName { get; set; }
        // What 214's rule history screen shows.
        public int RuleID { get; set; }
        public CatalogVersionActionType Action { get; set; }
        public string User { get; set; }
    }
}
