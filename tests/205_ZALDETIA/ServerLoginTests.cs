/*
 * Starts the AutoloaderServices program as a separate mono process on a free loopback port, giving
 * it a folder with one user, then writes a configuration that points the remote data access at
 * that address and drives clsAuthenticate through a refused and then an accepted server login.
 * ProgressTexts records every text the login reports, so the refusal message can be checked word
 * for word. The terminal-session switch and the server versioning are set before the logins and
 * reset in finally, where the process is also killed and the folder deleted, whichever assertion
 * fails.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Resources;
using WeltaRia.WebCommon;
using Xunit;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.Authenticate;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.TerminalServer;
using ZALDETIA.User;

namespace Suite.Tests
{
    public class ServerLoginTests
    {
        /// <summary>
        /// Keeps each text passed to SetText in the order given; Canceled is always false, so the
        /// login is never told to stop, and the other callback members do nothing.
        /// </summary>
        private class ProgressTexts : IASIProgressCallback, IASIProgressCallback2
        {
            public readonly List<string> Texts = new List<string>();
            public bool Canceled { get { return false; } }
            public void Initialize(int minimum, int maximum) { }
            public void SetText(string text) { Texts.Add(text); }
            public void Increment(int val) { }
            public void StepTo(int val) { }
            public void Destroy() { }
        }

        // A server login as the splash makes it: the remote data access from the configuration (RemoteServer1 and
        // SecureService in paradigmIP.config, here the sign-in service's stand-in on this machine with one user).
        // A wrong password is refused with the login's own message naming the server's code; the right one logs in.
        [Fact]
        public void ServerLoginRefusesAWrongPasswordAndAcceptsTheRightOne()
        {
            string dir = Path.Combine(Path.GetTempPath(), "srvlogin-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(Path.Combine(dir, "server"));
            // The server process receives this folder as its second argument; the single line here
            // is the account both logins are checked against.
            File.WriteAllText(Path.Combine(dir, "server", "users.txt"), "jdoe s3cret\n");
            // Binding to port 0 lets the system choose a free port; the listener is stopped right
            // after reading it so the server process can bind that same port.
            var tcp = new TcpListener(IPAddress.Loopback, 0);
            tcp.Start();
            string address = "http://127.0.0.1:" + ((IPEndPoint)tcp.LocalEndpoint).Port + "/";
            tcp.Stop();
            Process server = Process.Start(new ProcessStartInfo("mono", "\"" + typeof(AutoloaderServices.Program).Assembly.Location + "\" " + address +
                " \"" + Path.Combine(dir, "server") + "\"") { UseShellExecute = false, RedirectStandardOutput = true });
            // Reading one line blocks until the server prints something, so the logins below do
            // not start before the process has written its first output.
            server.StandardOutput.ReadLine();
            TerminalServer.ForceTerminalSessionForTesting = true;
            try
            {
                // The folder needs the encrypted base configuration, here empty, and
                // paradigmIP.config, which carries RemoteServer1 and SecureService pointing at the
                // local server.
                new ZALDETIA.CommonLibrary.Security.Encryption().Encrypt("<CONFIGURATION/>", Path.Combine(dir, "Paradigm.config.enc"));
                File.WriteAllText(Path.Combine(dir, "paradigmIP.config"), "<CONFIGURATION><config RemoteServer1=\"" + address +
                    "\" SecureService=\"SecureServices.asmx\"/></CONFIGURATION>");
                var appConfig = new clsApplicationConfiguration(dir) { AllowMultipleSessions = true };
                ZALDETIA.Versioning.ApplicationVersioning.ResetServerVersioning(); // a new program asks this server
                var user = new clsUser { UserName = "jdoe", Password = "guess", LocalMode = false };
                // The remote data access is built with the same user object passed to
                // AuthenticateUser, so changing Password on it below is what the second login
                // sends.
                var authenticate = new clsAuthenticate(new ZALDETIA.RemoteDataAccess.RemoteDataAccess(appConfig, user), null, appConfig, null, null, null);
                var progress = new ProgressTexts();

                Assert.Equal(LoginStatus.BadUserNameOrPassword, authenticate.AuthenticateUser(user, progress, AuthApplications.CenterPoint));
                string refused = new ResourceManager("ZALDETIA.Authenticate.resources.Strings", typeof(clsAuthenticate).Assembly).GetString("AccessDeniedWithErrorMessage");
                // The expected text fills the resource format with the user name, the application
                // and the server's return code, in that order; Assert.Contains needs an exact
                // match among the recorded texts.
                Assert.Contains(string.Format(refused, "jdoe", AuthApplications.CenterPoint, ReturnCodes.BadUserNameOrPassword), progress.Texts);

                user.Password = "s3cret";
                Assert.Equal(LoginStatus.Success, authenticate.AuthenticateUser(user, progress, AuthApplications.CenterPoint));
                // The accepted login writes a UserID and a session cookie back onto the user
                // object.
                Assert.NotEqual(Guid.Empty, user.UserID);
                Assert.False(string.IsNullOrEmpty(user.SessionCookie.SessionID));
            }
            finally
            {
                TerminalServer.ForceTerminalSessionForTesting = false;
                // Resetting again here leaves the versioning as the test found it, even when an
                // assertion above throws.
                ZALDETIA.Versioning.ApplicationVersioning.ResetServerVersioning();
                server.Kill();
                Directory.Delete(dir, true);
            }
        }
    }
}
