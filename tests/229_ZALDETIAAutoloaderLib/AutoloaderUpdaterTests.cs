/*
 * Tests the Autoloader updater in two ways. The first runs it as a separate process under mono, in
 * an install folder served by the stub server. The second reaches its private copy step and
 * argument helper through reflection. The reflection helper builds an updater without running any
 * constructor and sets only the application folder, temporary folder and file list. The process
 * test waits for the restarted Autoloader by scanning /proc command lines, then checks the
 * replaced file and the Autoloader's log.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.Serialization;
using System.Threading;
using Xunit;
using ZALDETIA.AutoloaderUpdater;

namespace Suite.Tests
{
    public class AutoloaderUpdaterTests
    {
        /// <summary>
        /// Lets GetField and GetMethod find private and static members as well as public ones.
        /// </summary>
        private const BindingFlags Any = BindingFlags.Instance | BindingFlags.Static | BindingFlags.NonPublic | BindingFlags.Public;

        // The copy step of an update, on an updater whose download filled the temporary folder.
        private static bool CopyFilesToDestination(string appDir, string tempDir, params string[] files)
        {
            // GetUninitializedObject skips every constructor, so each field not set below keeps
            // its default value.
            var updater = (AutoloaderUpdater)FormatterServices.GetUninitializedObject(typeof(AutoloaderUpdater));
            typeof(AutoloaderUpdater).GetField("ApplicationDirectory", Any).SetValue(updater, appDir);
            typeof(AutoloaderUpdater).GetField("TempDirectory", Any).SetValue(updater, tempDir);
            typeof(AutoloaderUpdater).GetField("m_AutloaderFiles", Any).SetValue(updater, new List<string>(files));
            // Passing null to Invoke means no arguments, and the boxed bool result is unboxed.
            return (bool)typeof(AutoloaderUpdater).GetMethod("CopyFilesToDestination", Any).Invoke(updater, null);
        }

        private static string NewFolder()
        {
            // GetRandomFileName gives a new name each time, so each call returns a fresh empty
            // folder whose path ends in the separator.
            string dir = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName()) + Path.DirectorySeparatorChar;
            Directory.CreateDirectory(dir);
            return dir;
        }

        // The updater as the Autoloader starts it (USER PASSWORD NONE 1, in the installation): it gets the list of the
        // Autoloader's own files from the server, downloads those that differ, puts them over the installed ones and starts
        // the Autoloader of the installation again.
        [Fact]
        public void UpdaterReplacesTheListedFilesAndStartsTheAutoloaderAgain()
        {
            string folder = AutoloaderTests.MakeInstallFolder(), server;
            Process serverProcess = AutoloaderTests.StartServer(folder, out server);
            try
            {
                Directory.CreateDirectory(Path.Combine(server, "release", "Data"));
                File.WriteAllText(Path.Combine(server, "release", "Data", "prices.txt"), "version 2");
                // The server's list names one file, with a leading backslash and Windows
                // separators, relative to the release folder.
                File.WriteAllText(Path.Combine(server, "autoloaderfiles.txt"), "\\Data\\prices.txt\n");
                Directory.CreateDirectory(Path.Combine(folder, "Data"));
                // The installed copy differs from the server's, so the updater has a file to
                // download.
                File.WriteAllText(Path.Combine(folder, "Data", "prices.txt"), "version 1");

                // UseShellExecute must be false for EnvironmentVariables to take effect, and the
                // working directory puts the updater in the installation.
                var start = new ProcessStartInfo("mono", "AutoloaderUpdater.exe dealer s3cret NONE 1") { WorkingDirectory = folder, UseShellExecute = false };
                // MONO_IOMAP=all makes mono ignore case and accept backslashes in paths, which the
                // backslashed file list needs outside Windows.
                start.EnvironmentVariables["MONO_IOMAP"] = "all";
                // Waits up to 120 seconds, and a timeout fails the test.
                using (Process updater = Process.Start(start))
                    Assert.True(updater.WaitForExit(120000));
                // The Autoloader it started, until it ends (its command line names it in the installation).
                string autoloader = Path.Combine(folder, "Autoloader.exe");
                // Reads /proc/<pid>/cmdline. An entry that is no process, a process that has
                // ended, or an unreadable file yields an empty string.
                Func<string, string> commandLine = p => { try { return File.ReadAllText(Path.Combine(p, "cmdline")); } catch (Exception) { return ""; } };
                // Polls every 100 ms, for up to 1200 rounds or about two minutes, while any
                // command line holds the Autoloader's full path.
                for (int i = 0; i < 1200 && Directory.GetDirectories("/proc").Any(p => commandLine(p).Contains(autoloader)); i++)
                    Thread.Sleep(100);

                // The file is read only after the Autoloader has ended, so it shows the final
                // content.
                Assert.Equal("version 2", File.ReadAllText(Path.Combine(folder, "Data", "prices.txt")));
                // The Autoloader it started finds the installation up to date.
                Assert.Contains("No updates available.", File.ReadAllText(Path.Combine(folder, "autoloader.log")));
            }
            finally { serverProcess.Kill(); Directory.Delete(folder, true); }
        }

        [Fact]
        public void CopyPutsEachDownloadedFileOverTheInstalledOneCreatingFolders()
        {
            string app = NewFolder(), temp = NewFolder();
            Directory.CreateDirectory(Path.Combine(temp, "sub"));
            File.WriteAllText(Path.Combine(temp, "sub", "a.txt"), "new");
            File.WriteAllText(Path.Combine(temp, "b.txt"), "new b");
            File.WriteAllText(Path.Combine(app, "b.txt"), "old b");
            // The installed file is read-only, so the copy has to replace a read-only file.
            File.SetAttributes(Path.Combine(app, "b.txt"), FileAttributes.ReadOnly);

            // The names use the platform separator, and the sub folder does not yet exist under
            // app.
            Assert.True(CopyFilesToDestination(app, temp, "sub" + Path.DirectorySeparatorChar + "a.txt", "b.txt"));
            Assert.Equal("new", File.ReadAllText(Path.Combine(app, "sub", "a.txt")));
            Assert.Equal("new b", File.ReadAllText(Path.Combine(app, "b.txt")));
        }

        [Fact]
        public void CopyFailsWhenADownloadedFileIsMissing()
        {
            // Both folders are empty, so the listed file is not found and the copy returns false.
            Assert.False(CopyFilesToDestination(NewFolder(), NewFolder(), "missing.dll"));
        }

        [Fact]
        public void AMissingArgumentIsPassedOnAsAnEmptyQuotedOneSoTheOthersKeepTheirPlaces()
        {
            // This is a static method, so it is invoked below with a null target.
            MethodInfo valid = typeof(AutoloaderUpdater).GetMethod("MakeArgumentStringValid", Any);
            Assert.Equal("\"\"", valid.Invoke(null, new object[] { "" }));
            Assert.Equal("\"\"", valid.Invoke(null, new object[] { null }));
            Assert.Equal("user", valid.Invoke(null, new object[] { "user" }));
        }
    }
}
