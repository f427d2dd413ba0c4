/*
 * Defines a typed event whose payload is a ChangeAddressEventParameter.
 */
using ZALDETIA.CustomUIFramework.Events;

namespace ZALDETIA.Contacts.CustomUI
{
    public class ChangeAddressEvent : PubSubEvent<ChangeAddressEventParameter>
    {
    }
}
