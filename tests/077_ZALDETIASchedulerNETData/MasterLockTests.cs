/*
 * Each test points MasterLock at port 1 on this machine through a connection string with a
 * two-second connect timeout, and expects its lock request for a purchase order to be refused. It
 * then checks what the returned LockInfo holds. On the FENMERO schema a refusal carries lock ID
 * "0", and on the Guid schema it carries the empty Guid; both report this machine's host name.
 */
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
            // UseFENMEROSchema selects FENMEROConnectionString. The short Connect Timeout keeps
            // the failed connection from stalling the test.
            SchedulerConfiguration config = new SchedulerConfiguration
            {
                UseFENMEROSchema = true,
                FENMEROConnectionString = "Data Source=127.0.0.1,1;Connect Timeout=2;User ID=u;Password=p",
                RowLockExpiration = 5
            };

            // On this schema the record key is the plain string "42", where the Guid schema below
            // takes a Guid string.
            LockInfo info = MasterLock.RequestLock(config, Guid.NewGuid().ToString(), "Tests", MasterTables.PurchaseOrder, "42", false, false, true);

            // The refusal comes back as a value rather than an exception, because the test catches
            // nothing. Callers therefore have to test LockID.
            Assert.Equal("0", info.LockID);
            // The host name is filled in even though no lock was granted.
            Assert.Equal(Dns.GetHostName(), info.HostName);
        }

        // On the Guid schema such a refusal describes no holder, so even a request that may take over this host's own
        // lock releases nothing and comes back refused.
        [Fact]
        public void AGuidLockTheDatabaseCannotGrantIsRefusedWithNoHolderToRelease()
        {
            // With UseFENMEROSchema false, SchedulerConnectionString is used rather than
            // FENMEROConnectionString.
            SchedulerConfiguration config = new SchedulerConfiguration
            {
                UseFENMEROSchema = false,
                SchedulerConnectionString = "Data Source=127.0.0.1,1;Connect Timeout=2;User ID=u;Password=p"
            };

            // Here both the record key and the user key are fresh Guid strings, and the two flags
            // after the record key are true.
            LockInfo info = MasterLock.RequestLock(config, Guid.NewGuid().ToString(), "Tests", MasterTables.PurchaseOrder, Guid.NewGuid().ToString(), true, true, true);

            // The refusal carries the empty Guid as its lock ID, not "0".
            Assert.Equal(Guid.Empty.ToString(), info.LockID);
            Assert.Equal(Dns.GetHostName(), info.HostName);
        }
    }
}
