/*
 * Defines a typed event whose payload is a CheckChangedEventParameter.
 */
using ZALDETIA.CustomUIFramework.Events;

namespace ZALDETIA.Contacts.CustomUI
{
    public class CheckChangedEvent : PubSubEvent<CheckChangedEventParameter>
    {
    }
}
