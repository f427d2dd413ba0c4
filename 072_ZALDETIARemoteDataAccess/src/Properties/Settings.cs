// The project's settings: the web-service addresses the proxies start from (RemoteDataAccess sets each proxy's
// Url from the login configuration before a call). The defaults point at this machine.
namespace ZALDETIA.RemoteDataAccess.Properties
{
    internal sealed partial class Settings : global::System.Configuration.ApplicationSettingsBase
    {
        /// <summary>
        /// One shared instance, wrapped by Synchronized so that access from several threads is
        /// serialized.
        /// </summary>
        private static Settings defaultInstance = ((Settings)(global::System.Configuration.ApplicationSettingsBase.Synchronized(new Settings())));

        public static Settings Default
        {
            get { return defaultInstance; }
        }

        /// <summary>
        /// Application-scoped, so there is no setter. The value comes from the configuration file,
        /// or from the default attribute when the file has none.
        /// </summary>
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("http://127.0.0.1/QuoteWebServices/QuoteService.asmx")]
        public string RemoteDataAccess_sQuote_QuoteService
        {
            // The indexer finds the setting by this string, which must match the property's name
            // exactly or the lookup fails.
            get { return ((string)(this["RemoteDataAccess_sQuote_QuoteService"])); }
        }

        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("http://127.0.0.1/QuoteWebServices/SecureServices.asmx")]
        public string RemoteDataAccess_sParadigmPlus_SecureServices
        {
            get { return ((string)(this["RemoteDataAccess_sParadigmPlus_SecureServices"])); }
        }

        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("http://127.0.0.1/FENMEROWebServices/autoloaderservices.asmx")]
        public string RemoteDataAccess_sAutoloader_AutoloaderServices
        {
            get { return ((string)(this["RemoteDataAccess_sAutoloader_AutoloaderServices"])); }
        }
    }
}
