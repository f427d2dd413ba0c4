// QuoteSearchResultList: missing from the first commit; written from its callers (055 ARemoteDataAccessSQL, 121).
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary.AdvancedSearch
{
    public class QuoteSearchResultList : List<QuoteSearchResult>
    {
        public void LoadBinarySerialization(byte[] data) { Clear(); System.Collections.Generic.List<QuoteSearchResult> items = WeltaRia.WebCommon.XmlPropertySerialization.LoadSerialization<System.Collections.Generic.List<QuoteSearchResult>>(System.Text.Encoding.UTF8.GetString(data)); if (items != null) AddRange(items); }
    }
}
