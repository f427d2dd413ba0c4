/*
 * Declares payload classes and a matching event type for each one, covering the custom client
 * shipping region, address info, validation and update of shipping data, the custom client region,
 * and validation and update of client data; every event type is typed by its payload and adds no
 * members of its own.
 */
using System;
using ZALDETIA.CustomUIFramework.Events;
using WeltaRia.WebCommon;

namespace ZALDETIA.AdministrativeUI.CustomUI
{
    public class InitialClientShippingCustomRegionEventArgs
    {
        public ClientShipData ClientShipData { get; set; }
    }

    public class InitialClientShippingCustomRegionEvent : PubSubEvent<InitialClientShippingCustomRegionEventArgs>
    {
    }

    public class SetAddressInfoEventArgs
    {
        public ClientShipData ClientShipData { get; set; }
    }

    public class SetAddressInfoEvent : PubSubEvent<SetAddressInfoEventArgs>
    {
    }

    public class ValidateAndUpdateClientShippingDataEventArgs
    {
        public ClientShipData ClientShipData { get; set; }
        public bool ContinueSave { get; set; }
    }
    public class ValidateAndUpdateClientShippingDataEvent : PubSubEvent<ValidateAndUpdateClientShippingDataEventArgs>
    {
    }
    public class InitialClientCustomRegionEventArgs
    {
        /// <summary>
        /// Identifies the client by Guid alone, while the shipping payloads pass a whole
        /// ClientShipData object.
        /// </summary>
        public Guid ClientID { get; set; }
    }

    public class InitialClientCustomRegionEvent : PubSubEvent<InitialClientCustomRegionEventArgs>
    {
    }
    public class ValidateClientDataEventArgs
    {
        public bool ContinueSave { get; set; }
    }
    public class ValidateClientDataEvent : PubSubEvent<ValidateClientDataEventArgs>
    {
    }
    /// <summary>
    /// Has no members, so this event conveys nothing beyond being raised.
    /// </summary>
    public class UpdateClientDataEventArgs
    { }
    public class UpdateClientDataEvent : PubSubEvent<UpdateClientDataEventArgs>
    {
    }
}
