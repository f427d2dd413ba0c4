// RefreshQuoteDisplayFromCustomRegionEvent: missing from the first commit; written from its callers (Form1.LoadAndStaticEvents, Form1.VersionNoticesAndDispose,
// Form1.CreateAlternateAndCopy.cs), like the other custom region events beside it.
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
