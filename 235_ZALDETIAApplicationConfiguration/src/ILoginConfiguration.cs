/*
 * Declares a read-only set of login settings, such as session rules, password-expiration day
 * counts and messages, remote server names and display flags. Every member is a get-only property,
 * so code holding an ILoginConfiguration can read these values but never set them.
 */
namespace ZALDETIA.ApplicationConfiguration
{
    /// <summary>
    /// Specifies common login configurations
    /// </summary>
    public interface ILoginConfiguration
    {
        string LocalCenterPointDatabase { get; }
        bool UseSharedAppFolderForTerminalServices { get; }
        bool AllowMultipleSessions { get; }
        int LastLoginDayLimit { get; }
        int DaysToWarnBeforePasswordExpiration { get; }
        string PasswordExpirationApproachingMessage { get; }
        string PasswordExpiredMessage { get; }
        bool PasswordExpirationDisallowsLocalLogon { get; }
        bool SkipAutoLoaderUpdate { get; }
        bool HideFENMEROLogo { get; }
        string SplashImage { get; }
        string AutoloaderService { get; }
        string SecureService { get; }
        /// <summary>
        /// The four remote servers are separate properties, not a collection, so adding a fifth
        /// means a new member that every implementer must supply.
        /// </summary>
        string RemoteServer1 { get; }
        string RemoteServer2 { get; }
        string RemoteServer3 { get; }
        string RemoteServer4 { get; }
        string WebAuthenticationKey { get; }
        bool ShowLocalLogin { get; }
        bool HideChangePasswordOption { get; }
        bool AllowChangeExpiredPassword { get; }
        /// <summary>
        /// The interface sets no range for these day counts, so implementers decide what zero or
        /// negative values mean.
        /// </summary>
        int PasswordExpirationDaysInternal { get; }
        int PasswordExpirationDaysExternal { get; }
        bool EnablePOFunctionality { get; }
        bool RunInRetailMode { get; }
        string DebugAppPath { get; }
        string ForgotPasswordURL { get; }
    }
}
