using System;
using System.IO;
using System.Xml.Linq;
using Xunit;
using ConnectivityTests = ZALDETIA.FENMEROConnectivityTests.FENMEROConnectivityTests;
using ConnectivitySettings = ZALDETIA.FENMEROConnectivityTests.Properties.Settings;

namespace Suite.Tests
{
    public class ConnectivityTestsTests
    {
        // Tools > Launch connectivity tests with the installation's settings (the client's bin/SeldaVex.exe.config, read here as
        // the program's settings read it, under their class's name; its server moved to the stand-in's port as try-client
        // moves it): with the stand-in away each service is a WebServiceConnectionFailure (9002, as OperationType), reported
        // once; while it runs both are reached.
        [Fact]
        public void InstallationsSettings_ReachTheServerWhileItRuns()
        {
            var settings = ConnectivitySettings.Default;
            string built = Path.Combine(Path.GetDirectoryName(typeof(ConnectivityTestsTests).Assembly.Location), "..", "..", "bin", "SeldaVex.exe.config");
            using (var server = new DealerServer())
            {
                try
                {
                    foreach (XElement setting in XElement.Load(built).Element("applicationSettings").Element(typeof(ConnectivitySettings).FullName).Elements("setting"))
                        settings[(string)setting.Attribute("name")] = ((string)setting.Element("value")).Replace("http://127.0.0.1:8731/", server.Address);

                    Assert.Equal(new[] { 9002 }, new ConnectivityTests("Centerpoint", "dealer", "s3cret", false).RunAllTests(null, null));
                    server.Start();
                    Assert.Empty(new ConnectivityTests("Centerpoint", "dealer", "s3cret", false).RunAllTests(null, null));
                }
                finally
                {
                    settings.Reload();
                }
            }
        }
    }
}
