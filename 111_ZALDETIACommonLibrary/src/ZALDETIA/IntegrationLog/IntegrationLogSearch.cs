// IntegrationLogSearch, used by 055 ARemoteDataAccessSQL and 121.
namespace ZALDETIA.IntegrationLog
{
    /// <summary>
    /// Criteria for an integration log search: a creation date range, two integer IDs, a log type
    /// filter, message and quote number text, and a source number.
    /// </summary>
    public class IntegrationLogSearch
    {
        public System.DateTime CreationDateEnd { get; set; }
        public System.DateTime CreationDateStart { get; set; }
        /// <summary>
        /// Turns the whole criteria object into bytes in one call, whatever the order in which its
        /// properties are declared.
        /// </summary>
        public byte[] GetBinarySerialization() { return WeltaRia.WebCommon.XmlPropertySerialization.GetBinarySerialization(this); }
        public int IntegrationIDINT { get; set; }
        public int IntegrationIDINT2 { get; set; }
        public IntegrationLogTypeSearch IntegrationLogType { get; set; }
        public string Message { get; set; }
        public string QuoteNumber { get; set; }
        public int Source { get; set; }
    }
}
