using System;
using System.IO;
using Xunit;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.HelperClasses;

namespace Suite.Tests
{
    public class QuoteVerificationHelperTests
    {
        // Form1 makes the helper with its own quote actions and asks it, before certifying, with the status it passes for
        // certify (Certified): a dealer's quote goes to verification when the settings require it for certifying.
        [Fact]
        public void CertifyingAsksForVerificationWhenTheSettingsRequireIt()
        {
            string dir = Path.Combine(Path.GetTempPath(), "qv" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            clsApplicationObject app = ProjectTreeAndQuoteTests.CreateApp(dir, Guid.NewGuid(), "<config RequireQuoteVerificationForQuoteCertify=\"True\"/>");
            var qvh = new QuoteVerificationHelper(null, null, null, app.RemoteDataAccessSQL, app, new WeltaRia.ProgrammingPoints.ProgrammingPoints(), null, null, null, null, null);

            Assert.True(qvh.QuoteVerificationRequiredForInternalExternalUser(new clsQuotation(), QuoteStatus.Certified, false));
        }
    }
}
