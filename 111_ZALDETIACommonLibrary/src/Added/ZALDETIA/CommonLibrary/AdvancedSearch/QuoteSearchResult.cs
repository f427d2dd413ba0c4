// QuoteSearchResult: missing from the first commit; written from its callers (055 ARemoteDataAccessSQL, 121).
namespace ZALDETIA.CommonLibrary.AdvancedSearch
{
    public class QuoteSearchResult
    {
    }
}
