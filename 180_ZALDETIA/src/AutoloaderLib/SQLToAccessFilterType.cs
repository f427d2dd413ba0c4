/*
 * Bit flags for SQL-to-Access filtering: Client (1) and ClientGrouping (2) combine to 3, and None
 * (0) sets no bit.
 */
using System;
using System.Diagnostics.CodeAnalysis;

#pragma warning disable 1591    // do not require xml comments for all public members

namespace ZALDETIA.AutoloaderLib
{
    [Flags]
    public enum SQLToAccessFilterType
    {
        None = 0,
        Client = 1,
        ClientGrouping = 2
    }
}
