/*
 * Signature for handlers notified when a differs breakout is selected.
 */
namespace WeltaRia.DECGraphic
{
    public delegate void DiffersBreakoutSelectedEventHandler(object sender, DiffersBreakoutSelectedEventArgs e);
}
