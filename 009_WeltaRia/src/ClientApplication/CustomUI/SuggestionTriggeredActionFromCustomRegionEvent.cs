/*
 * Argument class and PubSubEvent type for a suggestion-triggered action from a custom region. The
 * args carry the quote ID and SuggestionInformation in, plus two outputs a subscriber may fill:
 * Result, which starts false, and CustomResult, a string that starts null.
 */
using ZALDETIA.CustomUIFramework.Events;
using WeltaRia.ProgrammingPoints;
using System;

namespace WeltaRia.ClientApplication.CustomUI
{
    public class SuggestionTriggeredActionFromCustomRegionEventArgs
    {
        public Guid OriginalQuoteID { get; set; } = Guid.Empty;
        public SuggestionInformation SuggestionInformation { get; set; } = null;
        public bool Result { get; set; } = false;
        public string CustomResult { get; set; }

        public SuggestionTriggeredActionFromCustomRegionEventArgs()
        {
        }
    }

    public class SuggestionTriggeredActionFromCustomRegionEvent : PubSubEvent<SuggestionTriggeredActionFromCustomRegionEventArgs>
    {
        public SuggestionTriggeredActionFromCustomRegionEvent()
        {
        }
    }
}
