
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
        SkipUpdates,

        /// <summary>
        /// The check ran and nothing is left to update: the login goes on.
        /// </summary>
        SkipAll,

        /// <summary>
        /// The database update was skipped (a custom database): the login goes on and syncs.
        /// </summary>
        SkipDb,

        /// <summary>
        /// An update is required before the program may be used.
        /// </summary>
        ForceBreak,

        /// <summary>
        /// The Autoloader failed: the user logs in locally and the update is skipped.
        /// </summary>
        ErrorCompleting
    }

}
