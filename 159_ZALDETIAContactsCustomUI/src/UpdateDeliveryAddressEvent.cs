/*
 * Defines a typed event whose payload is an UpdateDeliveryAddressParameters.
 */
using ZALDETIA.CustomUIFramework.Events;

namespace ZALDETIA.Contacts.CustomUI
{
    public class UpdateDeliveryAddressEvent : PubSubEvent<UpdateDeliveryAddressParameters>
    {
    }
}
