// Workflow: missing from the first commit; written from its callers (055 ARemoteDataAccessSQL, 121).
namespace ZALDETIA.CommonLibrary
{
    public class Workflow
    {

        public string GetSerialization()
        {
            return WeltaRia.WebCommon.XmlPropertySerialization.GetSerialization(this);
        }

        public void LoadSerialization(string xml)
        {
            WeltaRia.WebCommon.XmlPropertySerialization.LoadInto(xml, this);
        }
    }
}
