
namespace ZALDETIA.AutoloaderMgr
{
    /// <summary>
    /// This are the actions autoloader manager will perform.
    /// </summary>
    public enum AutoloaderAction
    {      
        /// <summary>
        /// No updates are required.
        /// </summary>
        NoUpdateNeeded,

        /// <summary>
        /// System updates a required.
        /// </summary>
        UpdateNeeded,

        /// <summary>
        /// Autoloader manager needs a new version.
        /// </summary>
        AutoloaderUpdateNeeded,

        /// <summary>
        /// Check for updates is turned off or no internet connection is detected.
        /// </summary>
        SkipUpdates
    }

}
