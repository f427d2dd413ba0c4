/*
 * Empty argument class and its PubSubEvent type for a print-quote request from a custom region;
 * the args carry no data.
 */
using ZALDETIA.CustomUIFramework.Events;

namespace WeltaRia.ClientApplication.CustomUI
{
    public class PrintQuoteFromCustomRegionEventArgs
    {
        public PrintQuoteFromCustomRegionEventArgs()
        {
        }
    }
    public class PrintQuoteFromCustomRegionEvent : PubSubEvent<PrintQuoteFromCustomRegionEventArgs>
    {
        public PrintQuoteFromCustomRegionEvent()
        {
        }
    }
}
