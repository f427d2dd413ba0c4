// InstallationDimensionType: missing from the first commit; written from its callers. What an installation range measures.
namespace ZALDETIA.CommonLibrary
{
    public enum InstallationDimensionType
    {
        None = 0,
        Length = 1,
        Area = 2
    }
}
