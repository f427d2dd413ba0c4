/*
 * Defines payload types and PubSubEvent subclasses for custom quote-header hooks: header update,
 * acquiring dirty data, custom pricing and the header custom panel. Each event class is empty, and
 * the generic argument fixes its payload type. TwoStepCompanyDropDownChanged carries only an
 * integration id and has no event class in this file.
 */
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CustomUIFramework.Events;

namespace ZALDETIA.CenterpointQuoteControls.CustomUI
{
    public class CustomUpdateQuoteHeaderEventParameters
    {
        #region Properties

        public clsQuotation Quote { get; set; }

        public clsApplicationObject AppObject { get; set; }

        #endregion
    }

    public class CustomUpdateQuoteHeaderEvent : PubSubEvent<CustomUpdateQuoteHeaderEventParameters>
    {
    }

    public class CustomAcquireDirtyDataEventParameters
    {
        #region Properties

        public clsQuotation Quote { get; set; }

        #endregion
    }

    public class CustomAcquireDirtyDataEvent : PubSubEvent<CustomAcquireDirtyDataEventParameters>
    {
    }

    public class CustomPricingEventParameters
    {
        #region Properties

        public bool DoCustomPricing { get; set; }

        #endregion
    }

    public class CustomPricingEvent : PubSubEvent<CustomPricingEventParameters>
    {
    }

    public class QuoteHeaderControl2CustomPanelEvent : PubSubEvent<QuoteHeaderControl2CustomPanelEventParams>
    {
    }

    public class QuoteHeaderControl2CustomPanelEventParams
    {
        #region Properties

        public clsQuotation CurrentQuote { get; set; }

        /// <summary>
        /// EventData is typed as object, so subscribers must cast it to whatever the publisher put
        /// there.
        /// </summary>
        public object EventData { get; set; }

        /// <summary>
        /// This tells subscribers whether the current user is a two-step user, alongside the quote
        /// the panel shows.
        /// </summary>
        public bool IsTwoStepUser { get; set; }

        #endregion
    }

    public class TwoStepCompanyDropDownChanged
    {
        #region Properties

        public string IntegrationId { get; set; }

        #endregion
    }
}
