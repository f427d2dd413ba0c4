/*
 * Chooses whether a differing value is set for all units or per unit.
 */
namespace WeltaRia.DECGraphic
{
    public enum DiffersModeEnum
    {
        SetForAll,
        SetPerUnit
    }
}
