// CatalogVersionActionType: what a history record did to its rule (214's catalog version rule history shows it).
namespace ZALDETIA.CommonLibrary
{
    public enum CatalogVersionActionType
    {
        Add
    }
}
