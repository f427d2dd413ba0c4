using System;
using Xunit;
using ConnectivityTests = ZALDETIA.FENMEROConnectivityTests.FENMEROConnectivityTests;
using ConnectivitySettings = ZALDETIA.FENMEROConnectivityTests.Properties.Settings;

namespace Suite.Tests
{
    public class ConnectivityTestsTests
    {
        // With both services pointed at a port of this machine where nothing listens, the tests report one
        // WebServiceConnectionFailure (9002, as OperationType) through the error callback.
        [Fact]
        public void UnreachableServicesAreReportedAsConnectionFailure()
        {
            var settings = ConnectivitySettings.Default;
            string autoloader = settings.FENMEROConnectivityTests_sAutoloader_AutoloaderServices;
            string secure = settings.FENMEROConnectivityTests_sSecureService_SecureServices;
            try
            {
                settings.FENMEROConnectivityTests_sAutoloader_AutoloaderServices = "http://127.0.0.1:1/FENMEROWebServices/autoloaderservices.asmx";
                settings.FENMEROConnectivityTests_sSecureService_SecureServices = "http://127.0.0.1:1/FENMEROWebServices/SecureServices.asmx";
                int[] reported = null;

                new ConnectivityTests("Centerpoint", "user", "password", false).RunAllTests(null, codes => reported = codes);

                Assert.Equal(new[] { 9002 }, reported);
            }
            finally
            {
                settings.FENMEROConnectivityTests_sAutoloader_AutoloaderServices = autoloader;
                settings.FENMEROConnectivityTests_sSecureService_SecureServices = secure;
            }
        }
    }
}
