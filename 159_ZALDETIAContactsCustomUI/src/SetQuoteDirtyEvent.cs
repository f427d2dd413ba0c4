/*
 * Defines a typed event; its payload is typed as object, so any value or null fits.
 */
using ZALDETIA.CustomUIFramework.Events;

namespace ZALDETIA.Contacts.CustomUI
{
    public class SetQuoteDirtyEvent : PubSubEvent<object>
    {
    }
}
