// SecurityOptions: the names of the security options a user's rights are checked against, as constants (078's quote
// history asks ValidateSecurity(Security.SecurityOptions.ShowHistoryTabExternal) where its other lines pass the same
// name as text).
namespace ZALDETIA.CommonLibrary.Security
{
    public static class SecurityOptions
    {
        public const string ShowHistoryTabExternal = "ShowHistoryTabExternal";
    }
}
