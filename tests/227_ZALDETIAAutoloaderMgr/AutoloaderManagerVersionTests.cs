/*
 * Builds an AutoloaderManager that points at a local address on port 8731 and has a made-up
 * session. Asked for the version ID of PK 4711, it returns Guid.Empty and an error text that names
 * 4711.
 */
using System;
using ZALDETIA.AutoloaderMgr;
using Xunit;

namespace Suite.Tests
{
    public class AutoloaderManagerVersionTests
    {
        [Fact]
        public void VersionIDOfAPKTheUpdateServerCannotBeAskedForIsEmptyWithAMessage()
        {
            var manager = new AutoloaderManager("http://127.0.0.1:8731/", "AutoloaderServices.asmx", "SecureServices.asmx",
                AppDomain.CurrentDomain.BaseDirectory, null, Guid.NewGuid(), "no-session", "Centerpoint", true, null, "dealer", "s3cret");
            // GetVersionID reports its message through this ref string.
            string error = "";
            Guid versionID = manager.GetVersionID(Guid.NewGuid(), 1, 4711, ref error);
            Assert.Equal(Guid.Empty, versionID);
            Assert.Contains("4711", error);
        }
    }
}
