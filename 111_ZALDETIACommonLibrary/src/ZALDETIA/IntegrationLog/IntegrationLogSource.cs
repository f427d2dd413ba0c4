// IntegrationLogSource, used by 055 ARemoteDataAccessSQL and 121.
namespace ZALDETIA.IntegrationLog
{
    public class IntegrationLogSource
    {
        public int ID { get; set; }
        public string Name { get; set; }
    }
}
