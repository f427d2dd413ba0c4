/*
 * Each test gets its own temporary folder, made in the constructor and deleted in Dispose, which
 * xUnit calls after the test. The test writes an encrypted base configurator file and a plain
 * per-site file, builds PartsAppConfig over the folder and checks the settings read from both.
 */
using System;
using System.IO;
using Xunit;
using ZALDETIA.CommonLibrary.Security;
using ZALDETIA.PartsConfigurator;

namespace Suite.Tests
{
    public class PartsConfiguratorTests : IDisposable
    {
        private readonly string m_sDir = Path.Combine(Path.GetTempPath(), "partscfg-" + Guid.NewGuid().ToString("N"));

        public PartsConfiguratorTests() { Directory.CreateDirectory(m_sDir); }

        public void Dispose() { Directory.Delete(m_sDir, true); }

        [Fact]
        public void PartsSettingsAreReadFromTheConfiguratorFilesInItsFolder()
        {
            // the encrypted base file, one setting a line, and the plain per-site file beside it
            new Encryption().Encrypt("<CONFIGURATION>\n<config HidePrice=\"true\"/>\n<config CutLengthPriceDisplay=\"Calculated\"/>\n</CONFIGURATION>",
                Path.Combine(m_sDir, "configurator.config.enc"));
            // The value is padded and lowercase, yet StockUnit is expected, so spaces and letter
            // case are not expected to matter.
            File.WriteAllText(Path.Combine(m_sDir, "configuratorIP.config"), "<config ConfiguratorType=\" stockunit \"/>\n");

            var config = new PartsAppConfig(false, m_sDir, null);

            Assert.True(config.HidePrice);
            Assert.Equal(CutLengthPriceDisplayOption.Calculated, config.CutLengthPriceDisplay);
            Assert.Equal(PartConfiguratorBehaviorType.StockUnit, config.PartConfiguratorBehaviorType);
            // Neither file sets this, so true is the value it takes without a setting here.
            Assert.True(config.ReturnAllBrandsIfNoneSpecifiedInSecurity);
        }
    }
}
