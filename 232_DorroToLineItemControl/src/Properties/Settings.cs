// The line item control's user settings (missing from the part; written from the pricing worksheet that reads and
// writes them): whether the worksheet includes setup charges and shows its general pricing fields, kept per user.
namespace DorroTo.LineItemControl.Properties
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
        public bool IncludeSetupCharges
        {
            get { return (bool)this["IncludeSetupCharges"]; }
            set { this["IncludeSetupCharges"] = value; }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("True")]
        public bool ShowGeneralPricingFields
        {
            get { return (bool)this["ShowGeneralPricingFields"]; }
            set { this["ShowGeneralPricingFields"] = value; }
        }
    }
}
