// What an installation charge covers (missing from the first commit); stored as its number.
namespace ZALDETIA.CommonLibrary
{
    public enum InstallationChargeTypes
    {
        Labor = 0,
        Material = 1,
        MaterialAndLabor = 2
    }
}
