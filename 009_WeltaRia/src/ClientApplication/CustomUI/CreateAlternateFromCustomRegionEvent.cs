/*
 * Argument class and PubSubEvent type for a create-alternate request from a custom region; the
 * args hold the source quote ID and options, and Result starts false until a subscriber sets it.
 */
using System;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CustomUIFramework.Events;

namespace WeltaRia.ClientApplication.CustomUI
{
    public class CreateAlternateFromCustomRegionEventArgs
    {
        public Guid OriginalQuoteID { get; set; } = Guid.Empty;
        public CreateAlternateOptions Options { get; set; } = null;
        public bool Result { get; set; } = false;

        public CreateAlternateFromCustomRegionEventArgs()
        {
        }
    }

    public class CreateAlternateFromCustomRegionEvent : PubSubEvent<CreateAlternateFromCustomRegionEventArgs>
    {
        public CreateAlternateFromCustomRegionEvent()
        {
        }
    }
}
