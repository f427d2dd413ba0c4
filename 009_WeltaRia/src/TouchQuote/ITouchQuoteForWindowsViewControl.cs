/*
 * Contract for a view control: a settable displaying flag and a read-only modal flag.
 */
namespace WeltaRia.TouchQuote
{
    internal interface ITouchQuoteForWindowsViewControl
    {
        bool IsDisplaying { get; set; }
        bool IsModal { get; }
    }
}
