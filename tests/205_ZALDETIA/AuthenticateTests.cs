using System;
using System.IO;
using WeltaRia.WebCommon;
using Xunit;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.Authenticate;
using ZALDETIA.CommonLibrary.TerminalServer;
using ZALDETIA.LocalDataAccess;
using ZALDETIA.User;

namespace Suite.Tests
{
    public class AuthenticateTests
    {
        // A local (offline) login against the local database the test makes: a user saved by the local data access,
        // on a machine that met the server today. The wrong password is refused, the right one lets the user in.
        [Fact]
        public void LocalLoginRefusesAWrongPasswordAndAcceptsTheRightOne()
        {
            string folder = Path.Combine(Path.GetTempPath(), "auth" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(folder);
            var appConfig = new clsApplicationConfiguration(folder, true) { AllowMultipleSessions = true };
            var lda = new clsDataAccess(appConfig.ClientTaxCodeLocation, folder, appConfig.BrandFilter, appConfig);
            lda.Initialize(folder + @"\centerpoint.db3");
            var saved = new clsUser { UserID = Guid.NewGuid(), UserName = "jdoe", Password = "s3cret" };
            Assert.True(lda.AddUser(saved));
            lda.UpdateUserLastServerLoginTime(saved.UserID, DateTime.Now);
            lda.GetMID();
            lda.SaveServerTimeStamp(DateTime.Now);
            var authenticate = new clsAuthenticate(null, lda, appConfig, null, null, null);

            var wrong = new clsUser { UserName = "jdoe", Password = "guess", LocalMode = true };
            Assert.Equal(LoginStatus.BadUserNameOrPassword, authenticate.AuthenticateUser(wrong, null, AuthApplications.CenterPoint));

            // A successful login saves the user name for the login box where a session keeps it: Windows' terminal
            // session check has no GetVersionEx here, so the code's own switch for tests stands in for it.
            TerminalServer.ForceTerminalSessionForTesting = true;
            try
            {
                var right = new clsUser { UserName = "jdoe", Password = "s3cret", LocalMode = true };
                Assert.Equal(LoginStatus.Success, authenticate.AuthenticateUser(right, null, AuthApplications.CenterPoint));
                Assert.Equal(saved.UserID, right.UserID);
            }
            finally
            {
                TerminalServer.ForceTerminalSessionForTesting = false;
            }
            lda.Dispose();
            Directory.Delete(folder, true);
        }
    }
}
