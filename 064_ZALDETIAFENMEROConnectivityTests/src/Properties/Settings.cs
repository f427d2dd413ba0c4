// The project's settings: the addresses of the web services the connectivity tests reach, as the proxies' settings name
// them (072's RemoteDataAccess defaults alike). The defaults point at this machine; the program's config overrides them
// (application settings, as 229's and 057's service addresses are): the client's SeldaVex.exe.config names its server.
namespace ZALDETIA.FENMEROConnectivityTests.Properties
{
    public sealed partial class Settings : global::System.Configuration.ApplicationSettingsBase
    {
        private static Settings defaultInstance = ((Settings)(global::System.Configuration.ApplicationSettingsBase.Synchronized(new Settings())));

        public static Settings Default
        {
            get { return defaultInstance; }
        }

        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("http://127.0.0.1/FENMEROWebServices/autoloaderservices.asmx")]
        public string FENMEROConnectivityTests_sAutoloader_AutoloaderServices
        {
            get { return ((string)(this["FENMEROConnectivityTests_sAutoloader_AutoloaderServices"])); }
            set { this["FENMEROConnectivityTests_sAutoloader_AutoloaderServices"] = value; }
        }

        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("http://127.0.0.1/FENMEROWebServices/SecureServices.asmx")]
        public string FENMEROConnectivityTests_sSecureService_SecureServices
        {
            get { return ((string)(this["FENMEROConnectivityTests_sSecureService_SecureServices"])); }
            set { this["FENMEROConnectivityTests_sSecureService_SecureServices"] = value; }
        }
    }
}
