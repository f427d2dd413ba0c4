// CatalogVersionActionType: missing from the first commit; written from its callers (214's catalog version rule
// history shows what each history record did to its rule).
namespace ZALDETIA.CommonLibrary
{
    public enum CatalogVersionActionType
    {
        Add
    }
}
