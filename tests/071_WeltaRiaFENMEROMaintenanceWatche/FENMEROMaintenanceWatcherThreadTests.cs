/*
 * Starts FENMEROMaintenanceWatcherThread on a configuration loaded from XML that points its
 * terminal-server database and ports directories into a temporary folder. It then waits up to
 * about ten seconds for a single port file to appear, and checks that Stop removes that file.
 */
using System;
using System.IO;
using System.Linq;
using System.Threading;
using Xunit;
using WeltaRia.FENMEROMaintenanceWatcher;
using ZALDETIA.ApplicationConfiguration;

namespace Suite.Tests
{
    public class FENMEROMaintenanceWatcherThreadTests
    {
        [Fact]
        public void TheWatcherAnnouncesItsAlertPortWhileItRunsAndWithdrawsItOnStop()
        {
            string dir = Path.Combine(Path.GetTempPath(), "mwt" + Guid.NewGuid().ToString("N")) + "/";
            var config = new clsApplicationConfiguration(null, true);
            config.LoadSerialization("<Config><TerminalServerDatabaseDirectory>" + dir + "</TerminalServerDatabaseDirectory><PortsFilesDirectory>"
                + dir + "ports/</PortsFilesDirectory></Config>");
            // Making the watcher is enough to create the ports directory, before Start is called.
            var watcher = new FENMEROMaintenanceWatcherThread(config);
            Assert.True(Directory.Exists(dir + "ports/"));

            watcher.Start();
            string[] announced = new string[0];
            // The loop polls up to 100 times at 100 ms and stops as soon as a file appears.
            for (int i = 0; i < 100 && announced.Length == 0; i++) { Thread.Sleep(100); announced = Directory.GetFiles(dir + "ports/"); }
            Assert.Single(announced);
            // The file's name is parsed as the announced port, which must be positive.
            Assert.True(int.Parse(Path.GetFileName(announced[0])) > 0);

            watcher.Stop();
            Assert.Empty(Directory.GetFiles(dir + "ports/"));
            // the watcher's alert subscription is the process's: the other tests' alerts must not reach it
            AutoloaderRemoting.AutoloaderWarningAlert.AlertRecieved -= watcher.AutoloaderWarningAlert_AlertRecieved;
            Directory.Delete(dir, true);
        }
    }
}
