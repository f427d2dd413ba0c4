/*
 * Runs AutoloaderManager's update check twice against one new temporary folder. While the folder
 * is empty, the result is SkipAll and complete is false. After the test's own DLLs and
 * Autoloader.exe are copied in, the same check ends in ErrorCompleting and sets complete to true.
 */
using System;
using System.IO;
using ZALDETIA.AutoloaderMgr;
using Xunit;

namespace Suite.Tests
{
    public class AutoloaderManagerTests
    {
        /// <summary>
        /// Each call gets a new Guid, a local address on port 8731 and fixed dealer credentials.
        /// The custom-database flag comes back through customDb and is discarded.
        /// </summary>
        static AutoloaderAction Check(string folder, out bool complete)
        {
            bool customDb;
            return AutoloaderManager.CheckForUpdates(null, folder, "", "http://127.0.0.1:8731", "AutoloaderServices.asmx",
                "SecureServices.asmx", Guid.NewGuid(), false, null, false, false, out complete, out customDb, null, "dealer", "s3cret");
        }

        [Fact]
        public void AutoloaderRunWithoutItsConfigurationEndsInErrorAndNoAutoloaderIsNotComplete()
        {
            string folder = Path.Combine(Path.GetTempPath(), "almgr-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(folder);
            try
            {
                bool complete;
                Assert.Equal(AutoloaderAction.SkipAll, Check(folder, out complete));
                Assert.False(complete);

                // The test's output folder supplies the binaries. Only the DLLs and Autoloader.exe
                // are copied, and no other file.
                string bin = AppDomain.CurrentDomain.BaseDirectory;
                foreach (string f in Directory.GetFiles(bin, "*.dll"))
                    File.Copy(f, Path.Combine(folder, Path.GetFileName(f)));
                File.Copy(Path.Combine(bin, "Autoloader.exe"), Path.Combine(folder, "Autoloader.exe"));
                Assert.Equal(AutoloaderAction.ErrorCompleting, Check(folder, out complete));
                Assert.True(complete);
            }
            finally { Directory.Delete(folder, true); }
        }
    }
}
