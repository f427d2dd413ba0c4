// ServerProcessingAuditMessageList: missing from the first commit; written from its callers (055 ARemoteDataAccessSQL, 121).
using System.Collections.Generic;

namespace ZALDETIA.IntegrationLog
{
    public class ServerProcessingAuditMessageList : List<ServerProcessingAuditMessage>
    {
        public void LoadBinarySerialization(byte[] data) { Clear(); System.Collections.Generic.List<ServerProcessingAuditMessage> items = WeltaRia.WebCommon.XmlPropertySerialization.LoadSerialization<System.Collections.Generic.List<ServerProcessingAuditMessage>>(System.Text.Encoding.UTF8.GetString(data)); if (items != null) AddRange(items); }
    }
}
