using System;
using System.IO;
using Xunit;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.Security;
using ZALDETIA.Tools.Testing;

namespace Suite.Tests
{
    public class ParadigmLoadTestingWrapperTests
    {
        // A load test runs the client's objects from an installation folder; with the server away the login fails with
        // its status, and nothing is booked before a login.
        [Fact]
        public void WithoutALoginNothingIsBooked()
        {
            string dir = Path.Combine(Path.GetTempPath(), "load-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            new Encryption().Encrypt("<CONFIGURATION><config RemoteServer1=\"http://127.0.0.1:1/\"/></CONFIGURATION>", Path.Combine(dir, "Paradigm.config.enc"));
            File.WriteAllText(Path.Combine(dir, "paradigmIP.config"), "<CONFIGURATION/>");
            // The installation's programming points, which the client loads from its folder.
            File.Copy(Path.Combine(Path.GetDirectoryName(typeof(ParadigmLoadTestingWrapper).Assembly.Location), "ProgrammingPoints.dll"), Path.Combine(dir, "ProgrammingPoints.dll"));
            var wrapper = new ParadigmLoadTestingWrapper(dir, true);

            Assert.False(wrapper.AuthenticateUser("dealer", "s3cret"));
            Assert.False(wrapper.IsUserAuthenticated);
            Assert.NotEqual(string.Empty, wrapper.LastErrorMessage);

            Assert.False(wrapper.BookQuote(new clsQuotation()));
            Assert.Equal("Quote cannot be booked until the user has been authenticated", wrapper.LastErrorMessage);
        }
    }
}
