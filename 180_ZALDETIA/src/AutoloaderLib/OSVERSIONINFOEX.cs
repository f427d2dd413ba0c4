/*
 * Mirrors the Win32 OSVERSIONINFOEX layout field for field. C# lays out struct fields in order by
 * default, so the order here must match the native structure.
 */
using System.Runtime.InteropServices;

#pragma warning disable 1591    // do not require xml comments for all public members

namespace ZALDETIA.AutoloaderLib
{
    public struct OSVERSIONINFOEX
    {
        public int dwOSVersionInfoSize;
        public int dwMajorVersion;
        public int dwMinorVersion;
        public int dwBuildNumber;
        public int dwPlatformId;
        /// <summary>
        /// Marshaled as a fixed 128-character buffer held inside the struct, not as a pointer.
        /// </summary>
        [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 128)]
        public string szCSDVersion;
        public short wServicePackMajor;
        public short wServicePackMinor;
        public short wSuiteMask;
        public byte wProductType;
        public byte wReserved;
    }
}
