// What an installation charge covers; stored as its number.
namespace ZALDETIA.CommonLibrary
{
    public enum InstallationChargeTypes
    {
        Labor = 0,
        Material = 1,
        MaterialAndLabor = 2
    }
}
