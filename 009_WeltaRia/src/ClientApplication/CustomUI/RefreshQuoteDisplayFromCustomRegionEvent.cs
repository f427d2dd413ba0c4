// RefreshQuoteDisplayFromCustomRegionEvent, used by Form1.LoadAndStaticEvents, Form1.VersionNoticesAndDispose and
// Form1.CreateAlternateAndCopy.cs: a custom region event like the others beside it.
using ZALDETIA.CustomUIFramework.Events;

namespace WeltaRia.ClientApplication.CustomUI
{
    /// <summary>
    /// This refresh request carries no data. The subscriber redraws the current quote.
    /// </summary>
    public class RefreshQuoteDisplayFromCustomRegionEventArgs
    {
        public RefreshQuoteDisplayFromCustomRegionEventArgs()
        {
        }
    }
    public class RefreshQuoteDisplayFromCustomRegionEvent : PubSubEvent<RefreshQuoteDisplayFromCustomRegionEventArgs>
    {
        public RefreshQuoteDisplayFromCustomRegionEvent()
        {
        }
    }
}
