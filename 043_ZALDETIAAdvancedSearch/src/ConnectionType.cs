// ConnectionType: missing from the first commit; where a quote search runs (BaseAdvancedSearch picks it).
namespace ZALDETIA.AdvancedSearch
{
    public enum ConnectionType
    {
        Access,
        SQLServer,
        SQLWebService
    }
}
