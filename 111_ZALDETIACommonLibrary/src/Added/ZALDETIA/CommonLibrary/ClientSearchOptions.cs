// ClientSearchOptions: missing from the first commit; written from its callers (055 ARemoteDataAccessSQL, 121).
namespace ZALDETIA.CommonLibrary
{
    public class ClientSearchOptions
    {

        public string GetSerialization()
        {
            return WeltaRia.WebCommon.XmlPropertySerialization.GetSerialization(this);
        }
    }
}
