// QuoteWFInfoList: missing from the first commit; written from its callers (055 ARemoteDataAccessSQL, 121).
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary
{
    public class QuoteWFInfoList : List<QuoteWFInfo>
    {

        /// <summary>
        /// The list as the server sends it (XML of the items' properties).
        /// </summary>
        public void LoadSerialization(string xml)
        {
            Clear();
            List<QuoteWFInfo> items = WeltaRia.WebCommon.XmlPropertySerialization.LoadSerialization<List<QuoteWFInfo>>(xml);
            if (items != null)
                AddRange(items);
        }
    }
}
