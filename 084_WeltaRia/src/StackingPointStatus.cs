/*
 * Filtered is the zero member, so default values of this enum read as Filtered.
 */
namespace WeltaRia
{
    public enum StackingPointStatus
    {
        Filtered,
        Selected,
        NotSelected
    }
}
