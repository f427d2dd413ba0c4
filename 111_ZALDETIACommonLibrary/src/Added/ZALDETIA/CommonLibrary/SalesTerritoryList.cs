// SalesTerritoryList: missing from the first commit; written from its callers (106's AddSalesTerritories and GetSalesTerritories).
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary
{
    public class SalesTerritoryList : List<SalesTerritory>
    {

        /// <summary>
        /// The list as the server sends it (XML of the items' properties).
        /// </summary>
        public void LoadSerialization(string xml)
        {
            Clear();
            List<SalesTerritory> items = WeltaRia.WebCommon.XmlPropertySerialization.LoadSerialization<List<SalesTerritory>>(xml);
            if (items != null)
                AddRange(items);
        }
    }
}
