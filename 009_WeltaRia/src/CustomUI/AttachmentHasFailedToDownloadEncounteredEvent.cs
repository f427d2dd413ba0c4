/*
 * Declares two PubSubEvent types, one for a custom tab change and one for a custom open-quote
 * request, with parameter classes carrying a tab name and a quote ID. CustomQuoteTabParameters
 * pairs the application object given to its constructor with a list of tab pages that stays null
 * until set.
 */
using ZALDETIA.CustomUIFramework.Events;
using System;

namespace WeltaRia.CustomUI
{
    public class CustomTabChangeEvent : PubSubEvent<CustomTabChangeEventParameters>
    {
        public CustomTabChangeEvent() { }
    }
    public class CustomOpenQuoteEvent : PubSubEvent<CustomOpenQuoteEventParameters>
    {
        public CustomOpenQuoteEvent() { }
    }

    public class CustomQuoteTabParameters
    {
        public CustomQuoteTabParameters(ApplicationObject.clsApplicationObject appObject)
        {
            AppObject = appObject;
        }

        public ApplicationObject.clsApplicationObject AppObject { get; set; }
        public System.Collections.Generic.List<System.Windows.Forms.TabPage> CustomTabPages { get; set; }
    }

    public class CustomTabChangeEventParameters
    {
        public string TabName { get; set; }
    }

    public class CustomOpenQuoteEventParameters
    {
        public Guid QuoteID { get; set; }
    }
}
