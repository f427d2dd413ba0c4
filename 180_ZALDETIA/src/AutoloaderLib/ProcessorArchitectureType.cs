using System.Diagnostics.CodeAnalysis;

#pragma warning disable 1591    // do not require xml comments for all public members

namespace ZALDETIA.AutoloaderLib
{
    /// <summary>This type is only deifned on Windows 2003/XP platforms</summary>
    public enum ProcessorArchitectureType
    {
        /// <summary>
        /// x86 is 0, so an unset field reads as x86 rather than as unknown.
        /// </summary>
        x86 = 0,
        MIPS = 1,
        Alpha = 2,
        PowerPC = 3
    }
}
