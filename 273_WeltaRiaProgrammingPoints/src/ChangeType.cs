/*
 * Two kinds of change; Standard is 0 and so the default.
 */
namespace WeltaRia.ProgrammingPoints
{
    public enum ChangeType
    {
        Standard,
        GlobalChanges
    }
}
