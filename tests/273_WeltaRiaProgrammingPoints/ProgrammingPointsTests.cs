/*
 * Checks how ProgrammingPointsHelper picks the programming points class from the application
 * configuration. The constructor writes two files into a new temp folder: an encrypted main
 * configuration that turns on enhanced password criteria, and a bare second configuration. Dispose
 * removes that folder, and xUnit builds a new instance for each test, so each test gets its own
 * folder. The second test overwrites the bare configuration so it names a class the library does
 * not have.
 */
using System;
using System.IO;
using WeltaRia.ProgrammingPoints;
using Xunit;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.CommonLibrary.Security;

namespace Suite.Tests
{
    public class ProgrammingPointsTests : IDisposable
    {
        private readonly string m_sDir = Path.Combine(Path.GetTempPath(), "pp-" + Guid.NewGuid().ToString("N"));

        public ProgrammingPointsTests()
        {
            Directory.CreateDirectory(m_sDir);
            // The main configuration is stored encrypted, in the .enc form
            // clsApplicationConfiguration reads.
            new Encryption().Encrypt("<CONFIGURATION><config UseEnhancedPasswordCriteria=\"True\"/></CONFIGURATION>",
                Path.Combine(m_sDir, "Paradigm.config.enc"));
            // This configuration names no programming point class, so the helper falls back to the
            // default ProgrammingPoints.
            File.WriteAllText(Path.Combine(m_sDir, "paradigmIP.config"), "<CONFIGURATION/>");
        }

        public void Dispose() { Directory.Delete(m_sDir, true); }

        [Fact]
        public void TheDefaultProgrammingPointsRefuseAPasswordBelowTheEnhancedCriteria()
        {
            var config = new clsApplicationConfiguration(m_sDir);
            // no dealer library: the configuration names the default one beside the program
            AProgrammingPoints points = ProgrammingPointsHelper.CreateProgrammingPoints(config);
            Assert.IsType<ProgrammingPoints>(points);

            var weak = new ValidatePasswordParameters("password", config);
            // ValidatePassword reports its result through the parameters object, setting IsValid
            // and ErrorMessage.
            points.ValidatePassword(weak);
            var strong = new ValidatePasswordParameters("Pa55word!", config);
            // Unlike "password", which is all lowercase letters, this one mixes upper and lower
            // case, digits and a symbol.
            points.ValidatePassword(strong);

            Assert.False(weak.IsValid);
            Assert.NotEqual(string.Empty, weak.ErrorMessage);
            Assert.True(strong.IsValid);
        }

        [Fact]
        public void AConfiguredClassTheLibraryLacksIsReported()
        {
            File.WriteAllText(Path.Combine(m_sDir, "paradigmIP.config"),
                "<CONFIGURATION><config ProgrammingPointClass=\"WeltaRia.ProgrammingPoints.DealerPoints\"/></CONFIGURATION>");

            var e = Assert.Throws<ApplicationException>(() =>
                ProgrammingPointsHelper.CreateProgrammingPoints(new clsApplicationConfiguration(m_sDir)));
            // The error message names the class that could not be found.
            Assert.Contains("DealerPoints", e.Message);
        }
    }
}
