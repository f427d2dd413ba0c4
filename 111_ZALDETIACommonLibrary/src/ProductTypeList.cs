// ProductTypeList, used by IDataAccess.GetProductTypes, 106 and 121.
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary
{
    public class ProductTypeList : List<ProductType>
    {
        /// <summary>The list as XML (the server's reply to GetDataForLocalSync for product types).</summary>
        public void LoadSerialization(string xml) { WeltaRia.WebCommon.XmlPropertySerialization.LoadList(this, xml); }
        public void LoadBinarySerialization(byte[] data) { WeltaRia.WebCommon.XmlPropertySerialization.LoadList(this, data); }
    }
}
