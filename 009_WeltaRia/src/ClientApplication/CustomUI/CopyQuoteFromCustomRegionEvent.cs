/*
 * Argument class and PubSubEvent type for a copy-quote request from a custom region; the args
 * carry the source ID and options, and Result starts at Guid.Empty for a subscriber to set.
 */
using ZALDETIA.CommonLibrary;
using ZALDETIA.CustomUIFramework.Events;
using System;

namespace WeltaRia.ClientApplication.CustomUI
{
    public class CopyQuoteFromCustomRegionEventArgs
    {
        public Guid OriginalQuoteID { get; set; } = Guid.Empty;
        public QuoteCopyOptions Options { get; set; } = null;
        public Guid Result { get; set; } = Guid.Empty;
        public CopyQuoteFromCustomRegionEventArgs()
        {
        }
    }
    public class CopyQuoteFromCustomRegionEvent : PubSubEvent<CopyQuoteFromCustomRegionEventArgs>
    {
        public CopyQuoteFromCustomRegionEvent()
        {
        }
    }
}
