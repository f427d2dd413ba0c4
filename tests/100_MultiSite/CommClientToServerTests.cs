using System;
using MultiSite;
using Xunit;

namespace Suite.Tests
{
    public class CommClientToServerTests
    {
        // Remoting makes a new server object when the old one's lease ends; a client registered before is still known.
        [Fact]
        public void AClientStaysRegisteredWhenRemotingMakesAnotherServerObject()
        {
            string clientID = "west-" + Guid.NewGuid().ToString("N");
            RemotingCommEventHandler callback = e => { };
            var server = new CommClientToServer();
            server.RegisterClient(clientID, callback);
            try
            {
                new CommClientToServer();

                Assert.Same(callback, server.GetClientCallback(clientID));
            }
            finally
            {
                server.UnRegisterClient(clientID);
            }
        }
    }
}
