// Stand-in for the ApplicationQuery library's IPC broker server (not in the checkout, not served by NuGet): it serves a
// broker under an ID to a configurator in another application domain, which can't be run here; it holds the broker
// until disposed.
using System;

namespace ApplicationQuery.Broker.IPC
{
    public class QueryBrokerServer : IDisposable
    {
        private IQueryBroker m_oBroker;

        public QueryBrokerServer(IQueryBroker broker, Guid brokerID)
        {
            m_oBroker = broker;
            BrokerID = brokerID;
        }

        public Guid BrokerID { get; private set; }

        public void Dispose()
        {
            m_oBroker = null;
        }
    }
}
