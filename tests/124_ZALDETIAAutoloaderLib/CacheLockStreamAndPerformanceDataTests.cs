using System;
using System.Globalization;
using System.IO;
using System.Text;
using Xunit;
using ZALDETIA.AutoloaderLib;
using ZALDETIA.AutoloaderLib.Credentials;

namespace Suite.Tests
{
    public class CacheLockStreamAndPerformanceDataTests
    {
        private static string NewFolder()
        {
            string dir = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
            Directory.CreateDirectory(dir);
            return dir;
        }

        // A stream that hands out at most one byte per Read, as a pipe may deliver a message in pieces.
        private class TrickleStream : MemoryStream
        {
            public TrickleStream(byte[] data) : base(data) { }
            public override int Read(byte[] buffer, int offset, int count)
            {
                return base.Read(buffer, offset, Math.Min(count, 1));
            }
        }

        [Fact]
        public void CacheManagerLockReportsTheMachineHoldingARegularWriteLock()
        {
            string cache = NewFolder();
            try
            {
                // The regular write lock holds only the machine name.
                File.WriteAllText(Path.Combine(cache, Guid.NewGuid() + ".wlk"), "OTHERPC");
                DataAccessManager dam = new DataAccessManager();
                dam.Init(cache);

                string lockedUserName, lockedMachineName, message, lockFile;
                Guid? lockedUserID;
                bool acquired = dam.AcquireCacheManagerLock(cache, "user", Guid.NewGuid(), out lockedUserName, out lockedUserID, out lockedMachineName, out message, out lockFile);

                Assert.False(acquired);
                Assert.Equal("OTHERPC", lockedMachineName);
            }
            finally
            {
                Directory.Delete(cache, true);
            }
        }

        [Fact]
        public void ReadStringReassemblesAMessageDeliveredInPieces()
        {
            MemoryStream written = new MemoryStream();
            new StreamString(written).WriteString("user:secret");

            string read = new StreamString(new TrickleStream(written.ToArray())).ReadString();

            Assert.Equal("user:secret", read);
        }

        [Fact]
        public void PerformanceFilesStayWhenTheUploadFails()
        {
            string app = NewFolder();
            try
            {
                string userDir = Path.Combine(app, "BaseCampFiles", Guid.NewGuid().ToString());
                Directory.CreateDirectory(userDir);
                string suffix = DateTime.Now.AddDays(-1).ToString("MMddyyyy", CultureInfo.InvariantCulture);
                string file = Path.Combine(userDir, "AutoloaderPerformanceData_" + suffix);
                new AutoloaderPerformanceData().WriteFile(file);

                // No server answers at this address, so the upload fails.
                clsProcessPerformanceData processor = new clsProcessPerformanceData(app, Guid.NewGuid(), "http://127.0.0.1:1/BaseCamp.asmx", Guid.NewGuid(), "Centerpoint", "1.0");
                processor.Run();

                Assert.Equal(1, processor.FilesProcessedCount);
                Assert.True(File.Exists(file));
            }
            finally
            {
                Directory.Delete(app, true);
            }
        }
    }
}
