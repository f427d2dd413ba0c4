/*
 * A version file holds the version on its first line and a friendly name on its third, and the
 * boolean chooses which one is returned.
 */
using System.IO;
using WeltaRia.VersionInfo;
using Xunit;

namespace Suite.Tests
{
    public class VersionInfoTests
    {
        [Fact]
        public void VersionFileGivesVersionOrFriendlyName()
        {
            string file = Path.GetTempFileName();
            File.WriteAllLines(file, new[] { "7.2.0.15", "Regular", "7.2 Update 3" });
            try
            {
                Assert.Equal("7.2.0.15", VersionInfoLogic.GetVersionInfoFromFile(file, false));
                Assert.Equal("7.2 Update 3", VersionInfoLogic.GetVersionInfoFromFile(file, true));
            }
            finally { File.Delete(file); }
            // The file has already been deleted here, so the fixed missing-information text is
            // expected instead of an exception.
            Assert.Equal("Information is missing", VersionInfoLogic.GetVersionInfoFromFile(file, true));
        }
    }
}
