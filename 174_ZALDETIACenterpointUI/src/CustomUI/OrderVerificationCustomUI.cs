using System;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CustomUIFramework.Events;

namespace ZALDETIA.CenterpointUI.CustomUI
{
    /// <summary>
    /// Context handed to the custom regions of the order verification tab (verification and installation panels).
    /// </summary>
    public class OrderVerificationCustomUIParameters
    {
        public OrderVerificationCustomUIParameters(Guid quoteID, clsApplicationObject appObject)
        {
            QuoteID = quoteID;
            AppObject = appObject;
        }

        public Guid QuoteID { get; set; }

        public clsApplicationObject AppObject { get; set; }
    }

    /// <summary>
    /// Published to the custom regions after the tab's standard fields were refreshed; the payload carries nothing.
    /// </summary>
    public class CustomOrderVerificationUpdate : PubSubEvent<int>
    {
    }
}
