// ServerProcessingAuditDetail, used by 055 ARemoteDataAccessSQL and 121.
namespace ZALDETIA.IntegrationLog
{
    /// <summary>
    /// One audited step of a processing run for a line item master, recorded with its action,
    /// process date and parent Guid.
    /// </summary>
    public class ServerProcessingAuditDetail
    {
        public int Action { get; set; }
        public System.Guid ID { get; set; }
        public System.Guid LineItemMasterID { get; set; }
        public int LineItemMasterNumber { get; set; }
        public System.Guid ParentID { get; set; }
        public System.DateTime ProcessDate { get; set; }
    }
}
