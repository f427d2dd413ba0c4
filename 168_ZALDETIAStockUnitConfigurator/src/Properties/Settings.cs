// The stock unit configurator's user settings, which its forms read and write: whether the stock unit searches use
// the full text search, kept per user.
namespace ZALDETIA.StockUnitConfigurator.Properties
{
    internal sealed class Settings : global::System.Configuration.ApplicationSettingsBase
    {
        private static readonly Settings defaultInstance = (Settings)global::System.Configuration.ApplicationSettingsBase.Synchronized(new Settings());

        public static Settings Default
        {
            get { return defaultInstance; }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("False")]
        public bool FullTextSearch
        {
            get { return (bool)this["FullTextSearch"]; }
            set { this["FullTextSearch"] = value; }
        }
    }
}
