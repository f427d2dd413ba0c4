/*
 * Checks that clsApplicationConfiguration merges an encrypted base file with a plain per-site file
 * from one folder, and that its serialization rebuilds the same values on a server-side instance.
 * xUnit makes a class instance per test, so each test gets its own folder from the constructor,
 * and Dispose deletes it.
 */
using System;
using System.IO;
using Xunit;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Security;

namespace Suite.Tests
{
    public class ApplicationConfigurationTests : IDisposable
    {
        /// <summary>
        /// The GUID suffix keeps each instance's folder apart from other runs.
        /// </summary>
        private readonly string m_sDir = Path.Combine(Path.GetTempPath(), "appconfig-" + Guid.NewGuid().ToString("N"));

        public ApplicationConfigurationTests()
        {
            Directory.CreateDirectory(m_sDir);
            // the encrypted base file and the plain per-site file whose values override it
            new Encryption().Encrypt("<CONFIGURATION><config MaxMyFavorites=\"7\"/><config SoldToTabShowName=\"Hidden\"/></CONFIGURATION>",
                Path.Combine(m_sDir, "Paradigm.config.enc"));
            File.WriteAllText(Path.Combine(m_sDir, "paradigmIP.config"),
                "<CONFIGURATION><config SoldToTabShowName=\"ShownByAdmin\" UploadCustomerPricing=\"False\"/></CONFIGURATION>");
        }

        public void Dispose() { Directory.Delete(m_sDir, true); }

        [Fact]
        public void SettingsAreReadFromTheConfigFilesBesideTheProgram()
        {
            var config = new clsApplicationConfiguration(m_sDir);

            Assert.Equal(7, config.MaxMyFavorites);
            // The base file says "Hidden" and the per-site file "ShownByAdmin", so ShownByAdmin
            // shows the per-site value wins; MaxMyFavorites is only in the base file and still
            // reads 7.
            Assert.Equal(ControlStateEnum.ShownByAdmin, config.SoldToTabShowName);
            Assert.False(config.UploadCustomerPricing);
            // The local database path is derived from the folder passed to the constructor.
            Assert.Equal(Path.Combine(m_sDir, "centerpoint.db3"), config.LocalCenterPointDatabase);
        }

        [Fact]
        public void TheServerRebuildsTheClientsConfigurationFromItsSerialization()
        {
            // Built without a folder, this instance has only what LoadSerialization gives it.
            var server = new clsApplicationConfiguration(null, true);
            server.LoadSerialization(new clsApplicationConfiguration(m_sDir).GetSerialization());

            Assert.Equal(7, server.MaxMyFavorites);
            Assert.Equal(ControlStateEnum.ShownByAdmin, server.SoldToTabShowName);
            Assert.False(server.UploadCustomerPricing);
        }
    }
}
