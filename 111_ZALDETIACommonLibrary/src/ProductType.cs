// ProductType, used by 106 and 121, which read the ProductTypes table's ProductTypeID as ID, and Name.
namespace ZALDETIA.CommonLibrary
{
    public class ProductType
    {
        public ProductType() { }

        public ProductType(int productTypeID, string name)
        {
            ID = productTypeID;
            Name = name;
        }

        public int ID { get; set; }
        public string Name { get; set; } = string.Empty;
        public byte[] GetBinarySerialization() { return WeltaRia.WebCommon.XmlPropertySerialization.GetBinarySerialization(this); }
    }
}
