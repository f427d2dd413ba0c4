using System.Diagnostics.CodeAnalysis;

#pragma warning disable 1591    // do not require xml comments for all public members

namespace ZALDETIA.AutoloaderLib
{
    /// <summary>
    /// Internal is 0, so an unset user type defaults to the widest access.
    /// </summary>
    public enum UserTypes
    {
        Internal = 0, // can access all Advising Center data and workflows
        External = 1, // can access external Advising Center data and workflows (no commissions)
        Disconnected=2, // This is like External but without access to Advising Center so it can use non-responsive (e.g. ShortCode) methods.
    }
}
