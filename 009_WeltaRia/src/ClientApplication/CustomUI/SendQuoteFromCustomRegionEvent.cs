/*
 * Argument class and PubSubEvent type for a send-quote request from a custom region; Options holds
 * the BeforeSendQuoteInfo and WasSendSuccessful starts false.
 */
using ZALDETIA.CustomUIFramework.Events;
using WeltaRia.ProgrammingPoints;

namespace WeltaRia.ClientApplication.CustomUI
{
    public class SendQuoteFromCustomRegionEventArgs
    {
        public BeforeSendQuoteInfo Options { get; set; } = null;
        public bool WasSendSuccessful { get; set; } = false;
    }

    public class SendQuoteFromCustomRegionEvent : PubSubEvent<SendQuoteFromCustomRegionEventArgs>
    {
        public SendQuoteFromCustomRegionEvent()
        {
        }
    }
}
