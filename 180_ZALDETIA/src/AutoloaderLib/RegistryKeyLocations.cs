/*
 * Picks the current-user or local-machine registry root. CurrentUser, 0, is the default of an
 * unset value.
 */
using System.Diagnostics.CodeAnalysis;
using Microsoft.Win32;

#pragma warning disable 1591    // do not require xml comments for all public members

namespace ZALDETIA.AutoloaderLib
{
    public enum RegistryKeyLocations
    {
        CurrentUser = 0,
        LocalMachine = 1,
    }
}
