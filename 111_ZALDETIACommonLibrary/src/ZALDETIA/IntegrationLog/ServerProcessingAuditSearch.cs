// ServerProcessingAuditSearch, used by 055 ARemoteDataAccessSQL and 121.
namespace ZALDETIA.IntegrationLog
{
    /// <summary>
    /// Criteria for an audit search: a creation date range, a log type, a record limit and message
    /// text.
    /// </summary>
    public class ServerProcessingAuditSearch
    {
        public System.DateTime CreationDateEnd { get; set; }
        public System.DateTime CreationDateStart { get; set; }
        /// <summary>
        /// Turns the whole criteria object into bytes in one call.
        /// </summary>
        public byte[] GetBinarySerialization() { return WeltaRia.WebCommon.XmlPropertySerialization.GetBinarySerialization(this); }
        public int LogType { get; set; }
        public int MaxRecords { get; set; }
        public string Message { get; set; }
    }
}
