/*
 * Empty argument class and its PubSubEvent type for a save-as request from a custom region; the
 * args carry no data.
 */
using ZALDETIA.CustomUIFramework.Events;

namespace WeltaRia.ClientApplication.CustomUI
{
    public class SaveAsQuoteFromCustomRegionEventArgs
    {
        public SaveAsQuoteFromCustomRegionEventArgs()
        {
        }
    }
    public class SaveAsQuoteFromCustomRegionEvent : PubSubEvent<SaveAsQuoteFromCustomRegionEventArgs>
    {
        public SaveAsQuoteFromCustomRegionEvent()
        {
        }
    }
}
