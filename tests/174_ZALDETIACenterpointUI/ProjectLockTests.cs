using System;
using Xunit;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.IDataAccess;
using ZALDETIA.QuoteManagement;
using ZALDETIA.RemoteDataAccess;

namespace Suite.Tests
{
    public class ProjectLockTests
    {
        // Project info on the project list (174's lock check, through the client's data access) of a project the server
        // holds, a saved quote's: the dealer takes its lock, which another user finds held until the dealer releases it; its
        // time and hash code are those of the data the client holds, so the window finds it up to date.
        [Fact]
        public void ProjectLock_IsTheFirstUsersUntilReleased()
        {
            using (var server = new DealerServer())
            {
                server.Start();
                clsApplicationObject office = server.Installation("office");
                clsQuotation quote = DealerServer.SaveNewQuote(office, "Porch doors");
                quote.ProjectID = 7;
                quote.ProjectInfo = new ProjectData(7) { ProjectName = "Jones", LastServerUpdate = new DateTime(2024, 5, 1, 9, 30, 0) };
                string error = "";
                Assert.True(new QuoteServerSave(office).DoServerSave(quote, ref error, true), error);
                IRemoteDataAccess remote = office.RemoteDataAccess;
                LockReason reason = LockReason.Locked, previous = LockReason.Locked;
                Guid other = Guid.NewGuid();
                bool unlocked = false;

                remote.GetProjectLock(7, office.User.UserID, false, ref reason, ref previous);
                Assert.Equal((LockReason.NotLocked, LockReason.NotLocked), (reason, previous));
                remote.GetProjectLock(7, other, false, ref reason, ref previous);
                Assert.Equal((LockReason.LockedByAnotherUser, LockReason.LockedByAnotherUser), (reason, previous));
                remote.UnlockProject(7, ref unlocked);
                remote.GetProjectLock(7, other, false, ref reason, ref previous);
                Assert.Equal((LockReason.NotLocked, LockReason.NotLocked), (reason, previous));
                remote.GetProjectLastServerUpdateAndHashCode(7, out DateTime changed, out int hash, out bool found);
                Assert.Equal((quote.ProjectInfo.LastServerUpdate, quote.ProjectInfo.GetHashCode()), (changed, hash));
            }
        }
    }
}
