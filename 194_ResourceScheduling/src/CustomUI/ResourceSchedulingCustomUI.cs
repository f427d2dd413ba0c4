/*
 * Declares three event types, each carrying an untyped Object payload, and a settings class with
 * four auto-properties that can be set freely and have no validation.
 */
using System;
using System.Collections.Generic;
using ZALDETIA.CustomUIFramework.Events;
using ZALDETIA.CustomUIFramework;
using System.Windows.Forms;
using ResourceSchedulingClassLibrary;
using ZALDETIA.ApplicationObject;

namespace ResourceScheduling.CustomUI
{
    /// <summary>
    /// Because the payload is Object, subscribers must cast it to the type the publisher sent.
    /// </summary>
    public class EventFromStdUIToCustomEvent : PubSubEvent<Object>
    { }

    public class EventClearContentEvent : PubSubEvent<Object>
    {}

    public class EventFromCustomToStdUIEvent : PubSubEvent<Object>
    { }


    public class ResourceSchedulingCustomUIParameters
    {
        /// <summary>
        /// User ID for session
        /// </summary>
        public Guid UserID
        {
            get;
            set;
        }

        /// <summary>
        /// ApplicationObject
        /// </summary>
        public clsApplicationObject AppObject
        {
            get;
            set;
        }

        public Guid ShippingZoneID
        {
            get;
            set;
        }

        /// <summary>
        /// This list has no initializer, so it stays null until a caller assigns it.
        /// </summary>
        public List<string> CurrentSelectedUserIDs
        {
            get;
            set;
        }
    }
}
