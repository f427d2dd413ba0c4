// IntegrationLogSourceList: missing from the first commit; written from its callers (055 ARemoteDataAccessSQL, 121).
using System.Collections.Generic;

namespace ZALDETIA.IntegrationLog
{
    public class IntegrationLogSourceList : List<IntegrationLogSource>
    {
        public void LoadBinarySerialization(byte[] data) { Clear(); System.Collections.Generic.List<IntegrationLogSource> items = WeltaRia.WebCommon.XmlPropertySerialization.LoadSerialization<System.Collections.Generic.List<IntegrationLogSource>>(System.Text.Encoding.UTF8.GetString(data)); if (items != null) AddRange(items); }
    }
}
