/*
 * Creates a log named app.txt, without a .log extension, and backdates its last write by ten days.
 * Then it constructs a LogUtility over that file and checks that the earlier entry is kept in the
 * same path with ".bak" appended.
 */
using System;
using System.IO;
using WeltaRia.Log;
using Xunit;

namespace Suite.Tests
{
    public class LogUtilityBackupTests
    {
        [Fact]
        public void AnAgedLogWhoseNameHasNoDotLogIsKeptInItsBackup()
        {
            string dir = Path.Combine(Path.GetTempPath(), "log" + Guid.NewGuid().ToString("N")) + "\\";
            Directory.CreateDirectory(dir);
            string path = dir + "app.txt";
            File.WriteAllText(path, "earlier entry" + Environment.NewLine);
            File.SetLastWriteTime(path, DateTime.Now.AddDays(-10));

            new LogUtility(dir, "app.txt", false);

            Assert.Contains("earlier entry", File.ReadAllText(path + ".bak"));
        }
    }
}
