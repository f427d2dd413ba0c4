// ServerProcessingAuditList: missing from the first commit; written from its callers (055 ARemoteDataAccessSQL, 121).
using System.Collections.Generic;

namespace ZALDETIA.IntegrationLog
{
    public class ServerProcessingAuditList : List<ServerProcessingAudit>
    {
        public void LoadBinarySerialization(byte[] data) { WeltaRia.WebCommon.XmlPropertySerialization.LoadList(this, data); }
    }
}
