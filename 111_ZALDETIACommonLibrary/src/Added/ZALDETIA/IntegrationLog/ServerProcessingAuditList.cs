// ServerProcessingAuditList: missing from the first commit; written from its callers (055 ARemoteDataAccessSQL, 121).
using System.Collections.Generic;

namespace ZALDETIA.IntegrationLog
{
    public class ServerProcessingAuditList : List<ServerProcessingAudit>
    {
        public void LoadBinarySerialization(byte[] data) { Clear(); System.Collections.Generic.List<ServerProcessingAudit> items = WeltaRia.WebCommon.XmlPropertySerialization.LoadSerialization<System.Collections.Generic.List<ServerProcessingAudit>>(System.Text.Encoding.UTF8.GetString(data)); if (items != null) AddRange(items); }
    }
}
