// QuoteSearchResultList: missing from the first commit; written from its callers (055 ARemoteDataAccessSQL, 121).
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary.AdvancedSearch
{
    public class QuoteSearchResultList : List<QuoteSearchResult>
    {
        public void LoadBinarySerialization(byte[] data) { WeltaRia.WebCommon.XmlPropertySerialization.LoadList(this, data); }
    }
}
