// BrandParadigmPlusVersionDatabaseInfo: missing from the first commit; written from its callers (072's
// RetrievePPDBBackendInfo sends it and loads the server's answer back into the same object).
namespace WeltaRia.WebCommon
{
    public class BrandParadigmPlusVersionDatabaseInfo
    {
        public int BrandID { get; set; }
        public int PKVersion { get; set; }
        public string DatabaseInfo { get; set; }

        /// <summary>
        /// The object's XML; forHashing is kept for the callers' form (the object holds nothing it would leave out).
        /// </summary>
        public string GetSerialization(bool forHashing)
        {
            return XmlPropertySerialization.GetSerialization(this);
        }

        public static void LoadSerialization(string xml, BrandParadigmPlusVersionDatabaseInfo data)
        {
            XmlPropertySerialization.LoadInto(xml, data);
        }
    }
}
