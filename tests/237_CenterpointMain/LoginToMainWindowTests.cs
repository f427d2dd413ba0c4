using System;
using System.Diagnostics;
using System.IO;
using System.Reflection;
using System.Resources;
using Xunit;

namespace Suite.Tests
{
    public class LoginToMainWindowTests
    {
        /// <summary>
        /// An installation as the README starts it: the built bin/ (programs, libraries, settings) copied to a new folder,
        /// its site settings and the Autoloader's pointed at the sign-in stand-in on a free port of this machine, which knows
        /// one dealer with one client and offers the reporting database.
        /// </summary>
        private static string MakeInstallation(out Process server)
        {
            string built = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(typeof(LoginToMainWindowTests).Assembly.Location), "..", "..", "bin"));
            string folder = Path.Combine(Path.GetTempPath(), "seldavex-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(folder);
            foreach (string file in Directory.GetFiles(built))
            {
                if (file.EndsWith(".dll") || file.EndsWith(".exe") || file.EndsWith(".so") || file.EndsWith(".enc") || file.EndsWith(".sql") || file.EndsWith(".rpx"))
                    File.Copy(file, Path.Combine(folder, Path.GetFileName(file)));
            }
            string serverFolder = Path.Combine(folder, "server");
            Directory.CreateDirectory(serverFolder);
            File.WriteAllText(Path.Combine(serverFolder, "users.txt"), "dealer s3cret\n");
            File.WriteAllText(Path.Combine(serverFolder, "reportingversion.txt"), "1");
            Directory.CreateDirectory(Path.Combine(serverFolder, "clients"));
            File.WriteAllText(Path.Combine(serverFolder, "clients", "dealer.xml"), "<Clients><Client><clientid>" + Guid.NewGuid() +
                "</clientid><clientname>Smith Windows</clientname><billname>Smith Windows</billname><billaddress1>1 Main St</billaddress1>" +
                "<billaddress2 /><billaddress3 /><billcity>Springfield</billcity><billstate>IL</billstate><billzip>62701</billzip><billphone />" +
                "<billfax /><integrationid /><extradata /><minmarkuppct>0</minmarkuppct><maxmarkuppct>0</maxmarkuppct><minmarkupamt>0</minmarkupamt>" +
                "<maxmarkupamt>0</maxmarkupamt><clientsecurityxml /><clientaddresses /></Client></Clients>");
            var port = new System.Net.Sockets.TcpListener(System.Net.IPAddress.Loopback, 0);
            port.Start();
            string address = "http://127.0.0.1:" + ((System.Net.IPEndPoint)port.LocalEndpoint).Port + "/";
            port.Stop();
            File.WriteAllText(Path.Combine(folder, "paradigmIP.config"), "<CONFIGURATION><config RemoteServer1=\"" + address +
                "\"/><config SecureService=\"SecureServices.asmx\"/><config AutoloaderService=\"AutoloaderServices.asmx\"/>" +
                "<config UserManagement=\"UserManagementServices.asmx\"/></CONFIGURATION>");
            File.WriteAllText(Path.Combine(folder, "Autoloader.config"), "<configuration><autoloader RemoteServer1=\"" + address +
                "\" SecureService=\"SecureServices.asmx\" AutoloaderService=\"AutoloaderServices.asmx\" /></configuration>");
            server = Process.Start(new ProcessStartInfo("mono", "AutoloaderServices.exe " + address + " \"" + serverFolder + "\"")
                { WorkingDirectory = folder, UseShellExecute = false, RedirectStandardOutput = true });
            server.StandardOutput.ReadLine();
            return folder;
        }

        private static string Refused()
        {
            var strings = new ResourceManager("CenterpointMain.CenterpointMainResources.Strings", Assembly.Load("SeldaVex"));
            return strings.GetString("UnableToLogInVerifyThatTheUsernameAndPasswordAreCorrectAndTryToLogInAgainIfThisProblemPersistsContactYourSystemAdministrator");
        }

        internal static void Run(string program, string arguments, out string output)
        {
            using (var run = Process.Start(new ProcessStartInfo(program, arguments) { UseShellExecute = false, RedirectStandardOutput = true }))
            {
                output = run.StandardOutput.ReadToEnd();
                run.WaitForExit();
            }
        }

        /// <summary>Clicks the window of the display whose name is the text.</summary>
        internal static void Click(string text)
        {
            Run("xdotool", "search --name \"^" + text + "$\"", out string windows);
            Run("xdotool", "mousemove --window " + windows.Split('\n')[0] + " 5 8 click 1", out _);
        }

        /// <summary>
        /// Starts SeldaVex.exe and waits until a window of the display whose name begins with the text shows; false if none
        /// does in time. When the licence agreement shows, the user agrees to it and accepts it.
        /// </summary>
        private static bool StartAndWaitForWindow(string folder, string arguments, string text)
        {
            var agreement = new ResourceManager("WeltaRia.ClientApplication.FormEULA", typeof(WeltaRia.ClientApplication.Form1).Assembly);
            var start = new ProcessStartInfo("mono", "SeldaVex.exe " + arguments) { WorkingDirectory = folder, UseShellExecute = false };
            start.EnvironmentVariables["MONO_IOMAP"] = "all";
            using (Process program = Process.Start(start))
            {
                try
                {
                    for (DateTime end = DateTime.Now.AddMinutes(3); DateTime.Now < end && !program.HasExited; System.Threading.Thread.Sleep(2000))
                    {
                        Run("xwininfo", "-root -tree", out string windows);
                        if (windows.Contains("\"" + text))
                            return true;
                        if (windows.Contains("\"" + agreement.GetString("btnAccept.Text") + "\""))
                        {
                            Click(agreement.GetString("radAgree.Text"));
                            Click(agreement.GetString("btnAccept.Text"));
                        }
                    }
                    return false;
                }
                finally
                {
                    if (!program.HasExited)
                        program.Kill();
                }
            }
        }

        // On a new installation's first start, the user and password given on the command line go through the program's
        // own login (clsAuthenticate against the sign-in stand-in), which makes the local database and runs the Autoloader
        // (it brings the reporting database and its password file), the user accepts the licence agreement, the login's
        // synchronisation copies the user, its clients and the server's time stamp into the local database, which lifts the
        // application's expiry, and the main window opens with its quotes' start page. With the server away, a local
        // login then finds the synchronised user.
        [Fact]
        public void ADealerLogsInSynchronisesAndLaterLogsInLocally()
        {
            string folder = MakeInstallation(out Process server);
            try
            {
                Assert.True(StartAndWaitForWindow(folder, "dealer s3cret runcenterpoint", WeltaRia.CenterpointResources.Strings.StartPageTabName));
                Assert.True(File.Exists(Path.Combine(folder, "Reporting.db3")) && File.Exists(Path.Combine(folder, "reporting.dat")));
                Assert.True(File.Exists(Path.Combine(folder, "server", "eula.txt")));
                var application = Application(folder);
                Assert.NotEqual(DateTime.MinValue, application.LocalDataAccess.GetLastServerTimeStamp());
                Assert.False(application.ApplicationDisabled);
                // The quote's print choices: the reporting database's quote layout, for one quote.
                Assert.Contains(ZALDETIA.CenterpointUI.PrintQuoteReport.GetAvailableCenterpointReports(false, new WeltaRia.ProgrammingPoints.ProgrammingPoints(),
                    null, application, new System.Collections.Generic.List<Guid>()), r => r.Name == "Quote" && r.Definition.Contains("LineItem"));

                server.Kill();
                Assert.True(StartAndWaitForWindow(folder, "dealer s3cret runcenterpoint - - - - - LocalMode", WeltaRia.CenterpointResources.Strings.StartPageTabName));
            }
            finally
            {
                if (!server.HasExited)
                    server.Kill();
                Directory.Delete(folder, true);
            }
        }

        // The language the user picked in Tools > Options, stored with the preferences beside the program, is the client's
        // culture at its next start whatever the machine's locale (none or C here, whose invariant culture shows prices as
        // ¤): the login's synchronisation log stamps its times as English (United States) does.
        [Fact]
        public void TheLanguageTheUserPickedIsTheClientsCultureAtStart()
        {
            string folder = MakeInstallation(out Process server);
            try
            {
                var preferences = new ZALDETIA.ApplicationPrefs.ApplicationPrefs(ZALDETIA.CommonLibrary.QuoteTabs.LineItems, false,
                    ZALDETIA.CommonLibrary.LineItemControlViews.Full, true, 200) { InterfaceCulture = new System.Globalization.CultureInfo(1033) };
                File.WriteAllText(Path.Combine(folder, "Properties.xml"), preferences.GetSerialization());
                Assert.True(StartAndWaitForWindow(folder, "dealer s3cret runcenterpoint", WeltaRia.CenterpointResources.Strings.StartPageTabName));
                Assert.Matches(@"\[\d+/\d+/\d{4} \d+:\d\d:\d\d [AP]M\]", File.ReadAllText(Path.Combine(folder, "UserSync.log")));
            }
            finally
            {
                server.Kill();
                Directory.Delete(folder, true);
            }
        }

        /// <summary>The installation's application object, for the dealer.</summary>
        private static ZALDETIA.ApplicationObject.clsApplicationObject Application(string folder)
        {
            var application = new ZALDETIA.ApplicationObject.clsApplicationObject(folder);
            application.User.UserID = new Guid(System.Security.Cryptography.MD5.Create().ComputeHash(System.Text.Encoding.UTF8.GetBytes("dealer")));
            return application;
        }

        // A wrong password is refused by the server and the program says so with its own message.
        [Fact]
        public void AWrongPasswordIsRefusedWithTheProgramsMessage()
        {
            string folder = MakeInstallation(out Process server);
            try
            {
                Assert.True(StartAndWaitForWindow(folder, "dealer wrong", Refused()));
            }
            finally
            {
                server.Kill();
                Directory.Delete(folder, true);
            }
        }
    }
}
