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
        /// its site settings pointed at the sign-in stand-in on a free port of this machine, which knows one dealer.
        /// </summary>
        private static string MakeInstallation(out Process server)
        {
            string built = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(typeof(LoginToMainWindowTests).Assembly.Location), "..", "..", "bin"));
            string folder = Path.Combine(Path.GetTempPath(), "seldavex-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(folder);
            foreach (string file in Directory.GetFiles(built))
            {
                if (file.EndsWith(".dll") || file.EndsWith(".exe") || file.EndsWith(".so") || file.EndsWith(".enc"))
                    File.Copy(file, Path.Combine(folder, Path.GetFileName(file)));
            }
            string serverFolder = Path.Combine(folder, "server");
            Directory.CreateDirectory(serverFolder);
            File.WriteAllText(Path.Combine(serverFolder, "users.txt"), "dealer s3cret\n");
            var port = new System.Net.Sockets.TcpListener(System.Net.IPAddress.Loopback, 0);
            port.Start();
            string address = "http://127.0.0.1:" + ((System.Net.IPEndPoint)port.LocalEndpoint).Port + "/";
            port.Stop();
            File.WriteAllText(Path.Combine(folder, "paradigmIP.config"), "<CONFIGURATION><config RemoteServer1=\"" + address +
                "\"/><config SecureService=\"SecureServices.asmx\"/><config AutoloaderService=\"AutoloaderServices.asmx\"/>" +
                "<config UserManagement=\"UserManagementServices.asmx\"/></CONFIGURATION>");
            server = Process.Start(new ProcessStartInfo("mono", "AutoloaderServices.exe " + address + " \"" + serverFolder + "\"")
                { WorkingDirectory = folder, UseShellExecute = false, RedirectStandardOutput = true });
            server.StandardOutput.ReadLine();
            return folder;
        }

        private static void Run(string program, string arguments, out string output)
        {
            using (var run = Process.Start(new ProcessStartInfo(program, arguments) { UseShellExecute = false, RedirectStandardOutput = true }))
            {
                output = run.StandardOutput.ReadToEnd();
                run.WaitForExit();
            }
        }

        /// <summary>Clicks the window of the display whose name is the text.</summary>
        private static void Click(string text)
        {
            Run("xdotool", "search --name \"^" + text + "$\"", out string windows);
            Run("xdotool", "mousemove --window " + windows.Split('\n')[0] + " 5 8 click 1", out _);
        }

        /// <summary>
        /// Starts SeldaVex.exe and waits until a window of the display shows the text; false if none does in time. When the
        /// licence agreement shows, the user agrees to it and accepts it.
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
                        if (windows.Contains("\"" + text + "\""))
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

        // The user and password given on the command line go through the program's own login (clsAuthenticate against
        // the sign-in stand-in), its local database is made on first start, the user accepts the licence agreement, and
        // the main window opens with its quotes' start page.
        [Fact]
        public void ADealerLogsInAndTheMainWindowOpens()
        {
            string folder = MakeInstallation(out Process server);
            try
            {
                Assert.True(StartAndWaitForWindow(folder, "dealer s3cret runcenterpoint", WeltaRia.CenterpointResources.Strings.StartPageTabName));
                Assert.True(File.Exists(Path.Combine(folder, "centerpoint.db3")));
                Assert.True(File.Exists(Path.Combine(folder, "server", "eula.txt")));
            }
            finally
            {
                server.Kill();
                Directory.Delete(folder, true);
            }
        }

        // A wrong password is refused by the server and the program says so with its own message.
        [Fact]
        public void AWrongPasswordIsRefusedWithTheProgramsMessage()
        {
            string folder = MakeInstallation(out Process server);
            try
            {
                var strings = new ResourceManager("CenterpointMain.CenterpointMainResources.Strings", Assembly.Load("SeldaVex"));
                string refused = strings.GetString("UnableToLogInVerifyThatTheUsernameAndPasswordAreCorrectAndTryToLogInAgainIfThisProblemPersistsContactYourSystemAdministrator");
                Assert.True(StartAndWaitForWindow(folder, "dealer wrong", refused));
            }
            finally
            {
                server.Kill();
                Directory.Delete(folder, true);
            }
        }
    }
}
