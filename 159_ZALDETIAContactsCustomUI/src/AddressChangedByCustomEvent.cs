/*
 * Defines a typed event whose payload is an AddressChangedByCustomParameter.
 */
using ZALDETIA.CustomUIFramework.Events;

namespace ZALDETIA.Contacts.CustomUI
{
    public class AddressChangedByCustomEvent : PubSubEvent<AddressChangedByCustomParameter>
    {
    }
}
