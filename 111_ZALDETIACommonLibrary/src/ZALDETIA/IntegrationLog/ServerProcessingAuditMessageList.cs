// ServerProcessingAuditMessageList, used by 055 ARemoteDataAccessSQL and 121.
using System.Collections.Generic;

namespace ZALDETIA.IntegrationLog
{
    /// <summary>
    /// Messages are loaded from bytes by XmlPropertySerialization.LoadList, which fills this list
    /// directly.
    /// </summary>
    public class ServerProcessingAuditMessageList : List<ServerProcessingAuditMessage>
    {
        public void LoadBinarySerialization(byte[] data) { WeltaRia.WebCommon.XmlPropertySerialization.LoadList(this, data); }
    }
}
