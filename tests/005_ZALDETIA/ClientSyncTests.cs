using System;
using Moq;
using Xunit;
using WeltaRia.WebCommon;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.RemoteDataAccess;

namespace Suite.Tests
{
    // A dealer's client sync (the new quote's and the client search's SyncClientData) against a server that answers online.
    public class ClientSyncTests
    {
        // The server refuses the sync categories: the sync falls back to all of them and runs its steps, so the server then
        // failing the client's reports fails the sync instead of reporting it done.
        [Fact]
        public void CategoriesRefused_StepsStillRun_AndTheirFailureFailsTheSync()
        {
            using (var server = new DealerServer())
            {
                clsApplicationObject app = server.Installation("office");
                Guid clientID = Guid.NewGuid();
                var remote = new Mock<IRemoteDataAccess>();
                LoginSynchronizationCategories none;
                DateTime changed = DateTime.Now;
                string reports = "";
                remote.Setup(r => r.HaveServerConnection(It.IsAny<string>())).Returns(true);
                remote.Setup(r => r.GetLoginSynchronizationCategories(true, true, true, null, out none)).Returns(ReturnCodes.ServerError);
                remote.Setup(r => r.GetClientExternalClientSearchUpdateTimeStamp(clientID, null, out changed)).Returns(ReturnCodes.Success);
                remote.Setup(r => r.GetAllUserFavorites(app.User.UserID, It.IsAny<Favorites>(), true)).Returns(ReturnCodes.Success);
                remote.Setup(r => r.DoGetClientsToReports(ref reports, clientID)).Returns(ReturnCodes.ServerError);
                app.RemoteDataAccess = remote.Object;
                app.CreateNetworkMonitor();
                app.StartNetworkMonitor();
                for (DateTime end = DateTime.Now.AddSeconds(20); !app.NetworkIsAvailable && DateTime.Now < end; System.Threading.Thread.Sleep(100)) { }

                Assert.False(app.SyncClientData(clientID, false));
                remote.Verify(r => r.DoGetClientsToReports(ref reports, clientID), Times.Once());
                app.StopNetworkMonitor();
            }
        }
    }
}
