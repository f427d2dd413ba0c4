/*
 * Bit flags for application access. Each member besides None is one distinct bit, so Centerpoint |
 * PKTools = 0x02 | 0x08 = 0x0A keeps both testable.
 */
namespace WeltaRia.ProgrammingPoints
{
    [System.Flags]
    public enum ApplicationAccessTypes
    {
        None = 0x00000,
        UserTryingToEditDoesNotHavePermissionToEditAppAccess = 0x00001,
        Centerpoint = 0x00002,
        Calnovio = 0x00004,
        PKTools = 0x00008,
        CreateNewPK = 0x00010,
        EMU = 0x00020,
        CacheNewPK = 0x00040
    }
}
