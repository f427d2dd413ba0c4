/*
 * Declares one settable switch that turns price breakdown mode on or off.
 */
namespace WeltaRia
{
    public interface IPriceBreakdown
    {
        bool UsePriceBreakdownMode { get; set; }

    }
}
