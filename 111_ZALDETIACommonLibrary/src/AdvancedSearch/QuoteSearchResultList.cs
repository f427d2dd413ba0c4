// QuoteSearchResultList, used by 055 ARemoteDataAccessSQL and 121.
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary.AdvancedSearch
{
    public class QuoteSearchResultList : List<QuoteSearchResult>
    {
        /// <summary>
        /// Fills this same list from the bytes by passing it to XmlPropertySerialization.LoadList.
        /// </summary>
        public void LoadBinarySerialization(byte[] data) { WeltaRia.WebCommon.XmlPropertySerialization.LoadList(this, data); }
    }
}
