// CatalogVersionFilterRulesSearchType: missing from the first commit; written from its callers (055 ARemoteDataAccessSQL, 121).
namespace ZALDETIA.CommonLibrary
{
    public enum CatalogVersionFilterRulesSearchType
    {
        CLIENT,
        CLIENT_GROUPING
    }
}
