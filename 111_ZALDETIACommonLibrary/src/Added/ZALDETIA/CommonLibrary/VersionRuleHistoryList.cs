// VersionRuleHistoryList: the history of a brand version rule as the remoted service sends it; missing from the first
// commit; written from its callers (121 RemotedDataAccessSQL.22, which hands it on as List<VersionRuleHistory>).
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary
{
    public class VersionRuleHistoryList : List<VersionRuleHistory>
    {
        public void LoadBinarySerialization(byte[] data)
        {
            Clear();
            List<VersionRuleHistory> items = WeltaRia.WebCommon.XmlPropertySerialization.LoadSerialization<List<VersionRuleHistory>>(System.Text.Encoding.UTF8.GetString(data));
            if (items != null)
                AddRange(items);
        }
    }
}
