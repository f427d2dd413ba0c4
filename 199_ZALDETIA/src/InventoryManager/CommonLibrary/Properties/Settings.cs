// Settings (used by FormSearch, which keeps its window's place and size between sessions in the user's settings).
using System.Configuration;
using System.Drawing;

namespace ZALDETIA.InventoryManager.CommonLibrary.Properties
{
    internal sealed class Settings : ApplicationSettingsBase
    {
        /// <summary>
        /// Synchronized wraps the single shared instance so that access from several threads is
        /// locked, and Default always returns that same instance.
        /// </summary>
        private static readonly Settings defaultInstance = (Settings)Synchronized(new Settings());

        public static Settings Default
        {
            get { return defaultInstance; }
        }

        /// <summary>
        /// This setting is user-scoped, so each user keeps their own saved value, and until one is
        /// saved the default string is read as the point 100, 100.
        /// </summary>
        [UserScopedSetting]
        [DefaultSettingValue("100, 100")]
        public Point FormSearchLocation
        {
            get { return (Point)this["FormSearchLocation"]; }
            set { this["FormSearchLocation"] = value; }
        }

        [UserScopedSetting]
        [DefaultSettingValue("900, 600")]
        public Size FormSearchSize
        {
            get { return (Size)this["FormSearchSize"]; }
            set { this["FormSearchSize"] = value; }
        }
    }
}
