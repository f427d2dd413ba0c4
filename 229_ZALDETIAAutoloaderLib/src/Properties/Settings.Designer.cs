// The settings class that the web references read their addresses from; the addresses point at this machine until
// the configuration file names the servers.
namespace ZALDETIA.AutoloaderLib.Properties {

    internal sealed partial class Settings : global::System.Configuration.ApplicationSettingsBase {

        private static Settings defaultInstance = ((Settings)(global::System.Configuration.ApplicationSettingsBase.Synchronized(new Settings())));

        public static Settings Default {
            get { return defaultInstance; }
        }

        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Configuration.SpecialSettingAttribute(global::System.Configuration.SpecialSetting.WebServiceUrl)]
        [global::System.Configuration.DefaultSettingValueAttribute("http://127.0.0.1/AutoloaderServices/AutoloaderServices.asmx")]
        public string AutoloaderUpdaterApp_sAutoloader_AutoloaderServices {
            get { return ((string)(this["AutoloaderUpdaterApp_sAutoloader_AutoloaderServices"])); }
        }

        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Configuration.SpecialSettingAttribute(global::System.Configuration.SpecialSetting.WebServiceUrl)]
        [global::System.Configuration.DefaultSettingValueAttribute("http://127.0.0.1/SecureServices/SecureServices.asmx")]
        public string AutoloaderUpdaterApp_sSecureServices_SecureServices {
            get { return ((string)(this["AutoloaderUpdaterApp_sSecureServices_SecureServices"])); }
        }
    }
}
