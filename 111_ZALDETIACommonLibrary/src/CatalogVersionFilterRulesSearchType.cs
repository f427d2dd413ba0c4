// CatalogVersionFilterRulesSearchType, used by 055 ARemoteDataAccessSQL and 121.
namespace ZALDETIA.CommonLibrary
{
    public enum CatalogVersionFilterRulesSearchType
    {
        CLIENT,
        CLIENT_GROUPING
    }
}
