/*
 * Names the two kinds of button configuration, Cancel and Exit.
 */
namespace WeltaRia.TouchQuote
{
    internal enum ButtonConfigurationType
    {
        Cancel,
        Exit
    }
}
