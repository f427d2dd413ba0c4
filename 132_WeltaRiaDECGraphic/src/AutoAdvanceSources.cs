/*
 * Tells whether an automatic advance came from the window or the wrapping side.
 */
namespace WeltaRia.DECGraphic
{
    public enum AutoAdvanceSources
    {
        Window,
        Wrapping
    }
}
