// The framework's event aggregator, which its files and the programs' custom regions use and no file held:
// one event object per event type, whose subscribers receive each published payload.
using System;
using System.Collections.Generic;

namespace ZALDETIA.CustomUIFramework.Events
{
    /// <summary>
    /// Hands out one shared event object per event type, so publishers and subscribers meet by
    /// asking for the same type.
    /// </summary>
    public interface IEventAggregator
    {
        TEventType GetEvent<TEventType>() where TEventType : EventBase, new();
    }

    public class EventAggregator : IEventAggregator
    {
        /// <summary>
        /// Keyed by the exact requested type, so a derived event type gets its own instance,
        /// separate from its base.
        /// </summary>
        private readonly Dictionary<Type, EventBase> m_dicEvents = new Dictionary<Type, EventBase>();

        public TEventType GetEvent<TEventType>() where TEventType : EventBase, new()
        {
            // The lock makes find-or-create one step: two threads asking for a new type at once
            // share one instance, and Add never meets a duplicate key.
            lock (m_dicEvents)
            {
                EventBase oEvent;
                if (!m_dicEvents.TryGetValue(typeof(TEventType), out oEvent))
                {
                    oEvent = new TEventType();
                    m_dicEvents.Add(typeof(TEventType), oEvent);
                }
                // The cast holds because the entry stored under typeof(TEventType) was created as
                // TEventType.
                return (TEventType)oEvent;
            }
        }
    }

    /// <summary>Identifies one subscription, so that it can be ended.</summary>
    public class SubscriptionToken
    {
    }

    public abstract class EventBase
    {
        /// <summary>
        /// Tokens match by reference, so only the token that Subscribe returned ends that
        /// subscription.
        /// </summary>
        protected readonly List<KeyValuePair<SubscriptionToken, Delegate>> Subscriptions = new List<KeyValuePair<SubscriptionToken, Delegate>>();

        public bool HasSubscribers
        {
            get { lock (Subscriptions) return Subscriptions.Count > 0; }
        }

        protected SubscriptionToken InternalSubscribe(Delegate action)
        {
            if (action == null)
                throw new ArgumentNullException(nameof(action));
            var oToken = new SubscriptionToken();
            lock (Subscriptions)
                Subscriptions.Add(new KeyValuePair<SubscriptionToken, Delegate>(oToken, action));
            return oToken;
        }

        /// <summary>
        /// A token that is unknown or already removed changes nothing and raises no error.
        /// </summary>
        public void Unsubscribe(SubscriptionToken token)
        {
            lock (Subscriptions)
                Subscriptions.RemoveAll(s => s.Key == token);
        }

        protected Delegate[] CurrentSubscribers()
        {
            lock (Subscriptions)
                return Subscriptions.ConvertAll(s => s.Value).ToArray();
        }
    }

    public class PubSubEvent<TPayload> : EventBase
    {
        public SubscriptionToken Subscribe(Action<TPayload> action)
        {
            return InternalSubscribe(action);
        }

        public void Publish(TPayload payload)
        {
            // Runs a snapshot taken under the lock, in subscription order, so handlers may
            // subscribe or unsubscribe meanwhile; a handler removed mid-publish still gets this
            // payload, and a handler that throws stops the rest.
            foreach (Action<TPayload> oAction in CurrentSubscribers())
                oAction(payload);
        }
    }
}
