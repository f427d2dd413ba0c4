// ServerProcessingAuditSearch: missing from the first commit; written from its callers (055 ARemoteDataAccessSQL, 121).
namespace ZALDETIA.IntegrationLog
{
    public class ServerProcessingAuditSearch
    {
        public System.DateTime CreationDateEnd { get; set; }
        public System.DateTime CreationDateStart { get; set; }
        public byte[] GetBinarySerialization() { return WeltaRia.WebCommon.XmlPropertySerialization.GetBinarySerialization(this); }
        public int LogType { get; set; }
        public int MaxRecords { get; set; }
        public string Message { get; set; }
    }
}
