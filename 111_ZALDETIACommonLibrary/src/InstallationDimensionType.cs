// InstallationDimensionType: what an installation range measures.
namespace ZALDETIA.CommonLibrary
{
    public enum InstallationDimensionType
    {
        None = 0,
        Length = 1,
        Area = 2
    }
}
