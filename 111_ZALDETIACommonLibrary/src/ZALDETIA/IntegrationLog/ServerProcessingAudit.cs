// ServerProcessingAudit, used by 055 ARemoteDataAccessSQL and 121.
namespace ZALDETIA.IntegrationLog
{
    /// <summary>
    /// One audited server processing run: its action, message, process date, thread, and the quote
    /// it concerns.
    /// </summary>
    public class ServerProcessingAudit
    {
        public int Action { get; set; }
        public System.Guid ID { get; set; }
        public string Message { get; set; }
        public System.DateTime ProcessDate { get; set; }
        public System.Guid QuoteID { get; set; }
        public string QuoteNumber { get; set; }
        public int ThreadID { get; set; }
        /// <summary>
        /// Nullable, so a run can have no queue time at all, as opposed to a time of zero.
        /// </summary>
        public int? TimeInQueue { get; set; }
    }
}
