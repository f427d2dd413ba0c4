/*
 * Defines two trace levels, and Debug is an alias for High.
 */
namespace WeltaRia
{
    public enum TraceLevels
    {
        Low,
        High,
        Debug = High
    }
}
