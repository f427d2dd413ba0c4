// ServerProcessingAuditMessage, used by 055 ARemoteDataAccessSQL and 121.
namespace ZALDETIA.IntegrationLog
{
    /// <summary>
    /// One message of an audited run; its ID is a long and Time a double.
    /// </summary>
    public class ServerProcessingAuditMessage
    {
        public long ID { get; set; }
        public string Message { get; set; }
        public System.Guid ParentID { get; set; }
        public System.DateTime ProcessDate { get; set; }
        public double Time { get; set; }
    }
}
