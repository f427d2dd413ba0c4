using System;
using System.Net;
using ZALDETIA.SchedulerNET;
using ZALDETIA.SchedulerNET.Data;
using Xunit;

namespace Suite.Tests
{
    public class MasterLockTests
    {
        [Fact]
        public void ALockTheDatabaseCannotGrantIsRefusedWithThisHostsDetails()
        {
            SchedulerConfiguration config = new SchedulerConfiguration
            {
                UseFENMEROSchema = true,
                FENMEROConnectionString = "Data Source=127.0.0.1,1;Connect Timeout=2;User ID=u;Password=p",
                RowLockExpiration = 5
            };

            LockInfo info = MasterLock.RequestLock(config, Guid.NewGuid().ToString(), "Tests", MasterTables.PurchaseOrder, "42", false, false, true);

            Assert.Equal("0", info.LockID);
            Assert.Equal(Dns.GetHostName(), info.HostName);
        }
    }
}
