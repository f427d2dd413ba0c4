// CPBrandList: the brands the Centerpoint server lists, one CPBrand element each (RemoteDataAccessGetMiscDataParam
// loads it from the CPBrands node; the quote and the local data access search it).
using System.Collections.Generic;
using System.Xml;

namespace ZALDETIA.CommonLibrary.Brands
{
    public class CPBrandList : List<CPBrand>
    {
        public CPBrandList() { }

        public CPBrandList(int capacity) : base(capacity) { }

        /// <summary>Orders the brands by the name they are shown under.</summary>
        public void SortByDisplayName()
        {
            Sort((a, b) => string.Compare(a.DisplayName, b.DisplayName, System.StringComparison.CurrentCultureIgnoreCase));
        }

        public bool ContainsBrand(int brandID)
        {
            return Exists(brand => brand.BrandID == brandID);
        }

        /// <summary>
        /// The brand with this ID, or null when the list holds none.
        /// </summary>
        public CPBrand GetByBrand(int brandID)
        {
            return Find(brand => brand.BrandID == brandID);
        }

        public void LoadSerialization(XmlNode node)
        {
            Clear();
            foreach (XmlNode child in node.ChildNodes)
            {
                CPBrand brand = new CPBrand();
                brand.LoadSerialization(child);
                Add(brand);
            }
        }

        /// <summary>
        /// The CPBrands node as bytes (UTF-8 XML).
        /// </summary>
        public void LoadBinarySerialization(byte[] data)
        {
            Clear();
            XmlElement root = WeltaRia.WebCommon.XmlPropertySerialization.LoadDocument(data);
            if (root != null)
                LoadSerialization(root);
        }
    }
}
