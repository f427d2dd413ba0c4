// ConnectionType: where a quote search runs (BaseAdvancedSearch picks it).
namespace ZALDETIA.AdvancedSearch
{
    public enum ConnectionType
    {
        Access,
        SQLServer,
        SQLWebService
    }
}
