using System;
using System.Diagnostics;
using System.IO;
using Xunit;

namespace Suite.Tests
{
    public class AutoloaderTests
    {
        /// <summary>Copies the Autoloader, its libraries and its schema file into a new installation folder, as the product installs them.</summary>
        internal static string MakeInstallFolder()
        {
            string sBuilt = Path.GetDirectoryName(typeof(ZALDETIA.Autoloader.Autoloader).Assembly.Location);
            string sFolder = Path.Combine(Path.GetTempPath(), "autoloader-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(sFolder);
            foreach (string sFile in Directory.GetFiles(sBuilt))
            {
                if (sFile.EndsWith(".dll") || sFile.EndsWith(".exe") || sFile.EndsWith(".so"))
                    File.Copy(sFile, Path.Combine(sFolder, Path.GetFileName(sFile)));
            }
            File.Copy(Path.Combine(sBuilt, "DBSchemaUpdater.xml"), Path.Combine(sFolder, "DBSchemaUpdater.xml"));
            File.WriteAllText(Path.Combine(sFolder, "centerpoint.db3"), ""); // an empty local database
            return sFolder;
        }

        /// <summary>
        /// Starts the update-service stand-in on a free local port with a server folder of one user, and points the
        /// installation's Autoloader.config and AutoloaderUpdater.config at it.
        /// </summary>
        internal static Process StartServer(string sFolder, out string sServer)
        {
            sServer = Path.Combine(sFolder, "server");
            Directory.CreateDirectory(Path.Combine(sServer, "release"));
            File.WriteAllText(Path.Combine(sServer, "users.txt"), "dealer s3cret\n");
            System.Net.Sockets.TcpListener oPort = new System.Net.Sockets.TcpListener(System.Net.IPAddress.Loopback, 0);
            oPort.Start();
            string sAddress = "http://127.0.0.1:" + ((System.Net.IPEndPoint)oPort.LocalEndpoint).Port + "/";
            oPort.Stop();
            File.WriteAllText(Path.Combine(sFolder, "Autoloader.config"), "<configuration><autoloader RemoteServer1=\"" + sAddress +
                "\" SecureService=\"SecureServices.asmx\" AutoloaderService=\"AutoloaderServices.asmx\" /></configuration>");
            File.WriteAllText(Path.Combine(sFolder, "AutoloaderUpdater.config"), "<configuration RemoteServer1=\"" + sAddress +
                "\" AutoloaderService=\"AutoloaderServices.asmx\" ApplicationName=\"Centerpoint\" />");
            Process oServer = Process.Start(new ProcessStartInfo("mono", "\"" + typeof(AutoloaderServices.Program).Assembly.Location + "\" " + sAddress + " \"" + sServer + "\"")
                { UseShellExecute = false, RedirectStandardOutput = true });
            oServer.StandardOutput.ReadLine();
            return oServer;
        }

        private static int RunAutoloader(string sFolder, string sArguments, string sLanguage = null)
        {
            ProcessStartInfo oStart = new ProcessStartInfo("mono", "Autoloader.exe " + sArguments) { WorkingDirectory = sFolder, UseShellExecute = false };
            oStart.EnvironmentVariables["MONO_IOMAP"] = "all";
            if (sLanguage != null)
                oStart.EnvironmentVariables["LANG"] = sLanguage;
            using (Process oProcess = Process.Start(oStart))
            {
                Assert.True(oProcess.WaitForExit(120000));
                return oProcess.ExitCode;
            }
        }

        [Fact]
        public void LoginIsCheckedByTheServerAndAMissingPasswordExitsWithFour()
        {
            string sFolder = MakeInstallFolder(), sServer;
            Process oServer = StartServer(sFolder, out sServer);
            try
            {
                Assert.Equal(4, RunAutoloader(sFolder, "dealer \"\" NONE silentmode"));
                Assert.Equal(5, RunAutoloader(sFolder, "dealer s3cret NONE silentmode")); // logged in, nothing to update
            }
            finally { oServer.Kill(); Directory.Delete(sFolder, true); }
        }

        [Fact]
        public void DownloadsTheFilesThatChangedOnTheServerIntoTheInstallation()
        {
            string sFolder = MakeInstallFolder(), sServer;
            Process oServer = StartServer(sFolder, out sServer);
            try
            {
                Directory.CreateDirectory(Path.Combine(sServer, "release", "Data"));
                File.WriteAllText(Path.Combine(sServer, "release", "Data", "prices.txt"), "version 2");
                Directory.CreateDirectory(Path.Combine(sFolder, "Data"));
                File.WriteAllText(Path.Combine(sFolder, "Data", "prices.txt"), "version 1");

                Assert.Equal(0, RunAutoloader(sFolder, "dealer s3cret NONE silentmode"));
                Assert.Equal("version 2", File.ReadAllText(Path.Combine(sFolder, "Data", "prices.txt")));
                // The whole update completes: the schema file finds the new local database up to date.
                Assert.Contains("All updates completed successfully", File.ReadAllText(Path.Combine(sFolder, "autoloader.log")));
            }
            finally { oServer.Kill(); Directory.Delete(sFolder, true); }
        }

        // The language the user picked in the client's Tools > Options, which the client stores with its preferences beside
        // the program, is the Autoloader's culture too, whatever the machine's locale (C here, the invariant culture): its
        // log stamps its times as English (United States) does.
        [Fact]
        public void TheLanguageTheClientStoredIsTheAutoloadersCulture()
        {
            string sFolder = MakeInstallFolder(), sServer;
            Process oServer = StartServer(sFolder, out sServer);
            try
            {
                ZALDETIA.ApplicationPrefs.ApplicationPrefs.PreferencesDirectory = sFolder + Path.DirectorySeparatorChar;
                new ZALDETIA.ApplicationPrefs.ApplicationPrefs(ZALDETIA.CommonLibrary.QuoteTabs.LineItems, false, ZALDETIA.CommonLibrary.LineItemControlViews.Full,
                    true, 200) { InterfaceCulture = new System.Globalization.CultureInfo(1033) }.Save();
                Assert.Equal(5, RunAutoloader(sFolder, "dealer s3cret NONE silentmode", "C"));
                Assert.Matches(@"^\[\d+/\d+/\d{4} \d+:\d\d:\d\d [AP]M\]", File.ReadAllText(Path.Combine(sFolder, "autoloader.log")));
            }
            finally { oServer.Kill(); Directory.Delete(sFolder, true); }
        }

        [Fact]
        public void BringsTheReportingDatabaseToANewInstallation()
        {
            string sFolder = MakeInstallFolder(), sServer;
            Process oServer = StartServer(sFolder, out sServer);
            try
            {
                File.WriteAllText(Path.Combine(sServer, "reportingversion.txt"), "1");
                // No reporting database yet: the run reads no version from one (an Access connection would end it under Mono).
                Assert.Equal(0, RunAutoloader(sFolder, "dealer s3cret NONE silentmode"));
                Assert.True(File.Exists(Path.Combine(sFolder, "Reporting.db3")) && File.Exists(Path.Combine(sFolder, "reporting.dat")));
            }
            finally { oServer.Kill(); Directory.Delete(sFolder, true); }
        }

        [Fact]
        public void RefusesToRunInAServerFolder()
        {
            string sFolder = MakeInstallFolder();
            try
            {
                File.WriteAllText(Path.Combine(sFolder, "check.ontheserver"), "");
                Assert.Equal(255, RunAutoloader(sFolder, "dealer s3cret NONE silentmode"));
            }
            finally { Directory.Delete(sFolder, true); }
        }

        // An interactive run checks the free space of its installation's drive before it updates. Under Mono no disk can be
        // queried (no WMI), so the run has no information on that drive and goes on without the low space warning.
        [Fact]
        public void WithoutInformationOnItsDrive_TheRunHasEnoughDiskSpace()
        {
            string sFolder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "autoloader-" + Guid.NewGuid().ToString("N"))).FullName;
            try
            {
                var oLib = new ZALDETIA.AutoloaderLib.AutoloaderLib(sFolder);
                string sWarning = ZALDETIA.AutoloaderLib.Resources.Strings.LowSpaceWarning;
                Assert.True(oLib.IsEnoughDiskSpace(oLib.GetMachineInformation(), ref sWarning), sWarning);
            }
            finally { Directory.Delete(sFolder, true); }
        }

        [Fact]
        public void ExitsWithOneWithoutItsConfiguration()
        {
            string sFolder = MakeInstallFolder();
            try
            {
                Assert.Equal(1, RunAutoloader(sFolder, "dealer s3cret NONE silentmode"));
            }
            finally { Directory.Delete(sFolder, true); }
        }
    }
}
