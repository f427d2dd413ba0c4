// WorkflowInfo, used by 055 ARemoteDataAccessSQL and 121.
namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// One quote's workflow position: its client, its quote ID and number, and when it last
    /// changed.
    /// </summary>
    public class WorkflowInfo
    {
        public string ClientIntID { get; set; }
        public string ClientName { get; set; }
        public System.DateTime LastChangedDate { get; set; }
        public System.Guid QuoteID { get; set; }
        public string QuoteNumber { get; set; }
        /// <summary>
        /// A plain int status, not the WorkflowStatus type.
        /// </summary>
        public int WorkflowStatus { get; set; }
    }
}
