using System;
using ZALDETIA.User;

using PP = WeltaRia.ParadigmPlusAppConfig;

namespace WeltaRia
{
    /// <summary>
    /// The quantity flag and performance recording are left at false and the pricing cache at null
    /// until a caller sets them.
    /// </summary>
    public class ConfiguratorAppObject : IDisposable
    {
        #region Properties

        /// <summary>
        /// Gets or Sets The Application Path
        /// </summary>
        public string AppPath { get; set; }
        /// <summary>
        /// Gets OR Sets The Application Configuration
        /// </summary>
        public ParadigmPlusAppConfig AppConfig { get; set; }
        /// <summary>
        /// Gets Or Sets The Current User
        /// </summary>
        public clsUser User { get; set; }

        /// <summary>
        /// Gets Or Sets A Flag For Preferences PPT Feature
        /// </summary>
        public bool UpdatePreferencesAvailableOnDEC { get; set; }

        /// <summary>
        /// Gets Or Sets A Flag For Updating Configuration Preferences
        /// </summary>
        public bool UpdateConfigurationPreferences { get; set; }
        
		/// <summary>
        /// Gets Or Sets A Flag To Disable The Quantity Field
        /// </summary>
        public bool DisableConfiguratorQty { get; set; }

        /// <summary>
        /// Gets Or Sets A Flag For Recording Performance Data
        /// </summary>
        public bool RecordPerformanceData { get; set; }
        
        /// <summary>
        /// Gets Or Sets ConfiguratorSessionID
        /// </summary>
        public Guid ConfiguratorSessionID { get; set; }

        /// <summary>
        /// Gets Or Sets Optional CustomerPricingPPTCache Object
        /// </summary>
        public object CustomerPricingPPTCache { get; set; }
        #endregion

        #region Constructors
        /// <summary>
        /// Constructor
        /// </summary>
        public ConfiguratorAppObject()
            : this(string.Empty, null, null)
            
        {
        }
        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="sAppPath"></param>
        /// <param name="oAppConfig"></param>
        /// <param name="oUser"></param>
        public ConfiguratorAppObject(string sAppPath, ParadigmPlusAppConfig oAppConfig, clsUser oUser)
        {
            // The parameterless constructor passes an empty path and null config and user, so
            // these may be null until set.
            AppPath = sAppPath;
            AppConfig = oAppConfig;
            User = oUser;

            UpdateConfigurationPreferences = false;
            // Preference updates on DEC start allowed, while configuration preference updates
            // start off; callers must turn them off or on explicitly.
            UpdatePreferencesAvailableOnDEC = true;
            // Guid.Empty marks a session whose id has not been assigned yet; code that needs a
            // real id should test for it rather than assume one was set.
            ConfiguratorSessionID = Guid.Empty;
        }

        #endregion

        #region IDisposable Implementation

        /// <summary>
        /// This holds no unmanaged resources, so disposing releases nothing and the object stays
        /// usable.
        /// </summary>
        public void Dispose()
        {
            
        }

        #endregion
    }
}
