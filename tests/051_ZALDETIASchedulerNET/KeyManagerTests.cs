using System;
using Xunit;
using ZALDETIA.SchedulerNET;

namespace Suite.Tests
{
    public class KeyManagerTests
    {
        // A key comes only from the pool of a named master table: without the name none is made, and a key never read
        // from the pool counts as expired and not in use, without a query (the connection is never opened).
        [Fact]
        public void NoKeyWithoutAMasterTableAndAnUnreadKeyIsExpired()
        {
            var keys = new KeyManager("Server=nowhere;Database=none");

            var ex = Assert.Throws<Exception>(() => keys.NextKey());
            Assert.Contains("no MasterTableName", ex.Message);
            Assert.True(keys.IsKeyExpired());
            Assert.False(keys.IsKeyInUse());
            keys.Key = 5;
            Assert.True(keys.IsKeyExpired());
        }
    }
}
