// ProductTypeList: missing from the first commit; written from its callers (IDataAccess.GetProductTypes, 106, 121).
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary
{
    public class ProductTypeList : List<ProductType>
    {
        /// <summary>The list as XML (the server's reply to GetDataForLocalSync for product types).</summary>
        public void LoadSerialization(string xml) { Clear(); System.Collections.Generic.List<ProductType> items = WeltaRia.WebCommon.XmlPropertySerialization.LoadSerialization<System.Collections.Generic.List<ProductType>>(xml); if (items != null) AddRange(items); }
        public void LoadBinarySerialization(byte[] data) { Clear(); System.Collections.Generic.List<ProductType> items = WeltaRia.WebCommon.XmlPropertySerialization.LoadSerialization<System.Collections.Generic.List<ProductType>>(System.Text.Encoding.UTF8.GetString(data)); if (items != null) AddRange(items); }
    }
}
