// SalesTerritoryList, used by 106's AddSalesTerritories and GetSalesTerritories.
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
            WeltaRia.WebCommon.XmlPropertySerialization.LoadList(this, xml);
        }
        public void LoadBinarySerialization(byte[] data) { WeltaRia.WebCommon.XmlPropertySerialization.LoadList(this, data); }
        /// <summary>The same, from a reader over the bytes (RemotedDataAccessSQL.PrivateContactsAndCatalogFiltering): the rest of its stream.</summary>
        public void LoadBinarySerialization(WeltaRia.WebCommon.SerializationReader reader) { System.IO.MemoryStream rest = new System.IO.MemoryStream(); reader.BaseStream.CopyTo(rest); LoadBinarySerialization(rest.ToArray()); }
    }
}
