// IntegrationLogSearchResult: an integration log entry as a search lists it, with the source's name and the quote's
// number joined in; used by 121 RemoteDataAccessSQL.IntegrationLogAndSecurity.
namespace ZALDETIA.IntegrationLog
{
    public class IntegrationLogSearchResult : IntegrationLog
    {
        public string SourceName { get; set; }
        public string QuoteNumber { get; set; }
    }
}
