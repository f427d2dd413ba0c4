// VersionRuleHistoryList: the history of a brand version rule as the remoted service sends it; missing from the first
// commit; written from its callers (121 RemotedDataAccessSQL.PrivateContactsAndCatalogFiltering, which hands it on as List<VersionRuleHistory>).
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary
{
    public class VersionRuleHistoryList : List<VersionRuleHistory>
    {
        public void LoadBinarySerialization(byte[] data)
        {
            WeltaRia.WebCommon.XmlPropertySerialization.LoadList(this, data);
        }
    }
}
