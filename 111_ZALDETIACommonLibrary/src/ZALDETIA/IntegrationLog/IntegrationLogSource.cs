// IntegrationLogSource: missing from the first commit; written from its callers (055 ARemoteDataAccessSQL, 121).
namespace ZALDETIA.IntegrationLog
{
    public class IntegrationLogSource
    {
        public int ID { get; set; }
        public string Name { get; set; }
    }
}
