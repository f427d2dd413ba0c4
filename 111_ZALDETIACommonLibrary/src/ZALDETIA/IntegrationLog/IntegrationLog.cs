// IntegrationLog, used by 055 ARemoteDataAccessSQL and 121.
namespace ZALDETIA.IntegrationLog
{
    /// <summary>
    /// One integration log entry: when it was made, its type and message, the quote it concerns,
    /// and its source and transaction numbers.
    /// </summary>
    public class IntegrationLog
    {
        public System.DateTime CreationDate { get; set; }
        public int ID { get; set; }
        public IntegrationLogType IntegrationLogType { get; set; }
        public string Message { get; set; }
        public System.Guid QuoteID { get; set; }
        public int Source { get; set; }
        public int TransactionID { get; set; }
    }
}
