// WindowStoreData, used by 057 GetWindowStoreOptions, which fills it from the WindowStores table.
namespace WeltaRia.WebCommon
{
    public class WindowStoreData
    {
        public int WindowStoreID { get; set; }
        public string WindowStoreName { get; set; }
        public string WindowStoreNumber { get; set; }
        public string City { get; set; }

        /// <summary>The list in the service's XML reply.</summary>
        public static WindowStoreDataList LoadSerialization(string xml)
        {
            return (WindowStoreDataList)new System.Xml.Serialization.XmlSerializer(typeof(WindowStoreDataList)).Deserialize(new System.IO.StringReader(xml));
        }
    }
}
