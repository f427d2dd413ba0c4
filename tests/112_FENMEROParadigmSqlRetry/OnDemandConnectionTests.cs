using System;
using FENMERO.ParadigmSqlRetry;
using Xunit;

namespace Suite.Tests
{
    public class OnDemandConnectionTests
    {
        // Nothing listens on port 1 here, so every open fails at once.
        [Fact]
        public void ConnectionThatFailedToOpenIsOpenedAgainOnTheNextAccess()
        {
            using (var conn = new OnDemandConnection("Data Source=127.0.0.1,1;User ID=app;Password=app;Connect Timeout=1"))
            {
                Assert.ThrowsAny<Exception>(() => conn.Connection);
                Assert.ThrowsAny<Exception>(() => conn.Connection);
            }
        }
    }
}
