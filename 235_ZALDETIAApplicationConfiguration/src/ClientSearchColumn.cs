/*
 * Chooses which client column a search runs against, using fixed integer values.
 */
namespace ZALDETIA.ApplicationConfiguration
{
    public enum ClientSearchColumn
    {
        BillTo = 0,
        ExtraField4 = 1,
    }
}
