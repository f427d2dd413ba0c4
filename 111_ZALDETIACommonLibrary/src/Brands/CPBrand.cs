// CPBrand: a brand as the Centerpoint server lists it (121 fills it from the brands procedure; the quote looks
// promotions up by it).
using System;
using System.Xml;

namespace ZALDETIA.CommonLibrary.Brands
{
    public class CPBrand
    {
        public int BrandID { get; set; }
        public string DisplayName { get; set; }
        public BrandStatus Status { get; set; }
        public string PKVendorBackendName { get; set; }
        public string ProductTreeImageLocation { get; set; }
        /// <summary>The brand's PK version (the BrandVersions table's BrandPKVersion).</summary>
        public int BrandPKVersion { get; set; }

        public void LoadSerialization(XmlNode node)
        {
            XmlNode child = node.SelectSingleNode("BrandID");
            if (child != null) BrandID = Convert.ToInt32(child.InnerText);
            child = node.SelectSingleNode("DisplayName");
            if (child != null) DisplayName = child.InnerText;
            child = node.SelectSingleNode("Status");
            if (child != null) Status = (BrandStatus)Convert.ToInt32(child.InnerText);
            child = node.SelectSingleNode("PKVendorBackendName");
            if (child != null) PKVendorBackendName = child.InnerText;
            child = node.SelectSingleNode("ProductTreeImageLocation");
            if (child != null) ProductTreeImageLocation = child.InnerText;
        }
    }
}
