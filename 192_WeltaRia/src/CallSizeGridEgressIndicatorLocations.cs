/*
 * Enumerates where the egress indicator is drawn, or that it is hidden.
 */
namespace WeltaRia
{
    public enum CallSizeGridEgressIndicatorLocations
    {
        NotDisplayed,
        LowerLeft,
        LowerRight,
    }
}
