/*
 * Mirrors the Windows OSVERSIONINFOEX structure for platform invoke. Sequential layout keeps the
 * fields in native order, and szCSDVersion marshals as an inline buffer of 128 characters.
 */
using System.Runtime.InteropServices;
using System.Security.AccessControl;
using System.Security.Principal;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.CommonLibrary.TerminalServer
{
    #region Structs

    [StructLayout(LayoutKind.Sequential)]
    internal struct OSVERSIONINFOEX
    {
        /// <summary>
        /// Must be set to Marshal.SizeOf of this struct before the native call reads it.
        /// </summary>
        public int dwOSVersionInfoSize;
        public int dwMajorVersion;
        public int dwMinorVersion;
        public int dwBuildNumber;
        public int dwPlatformId;
        [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 128)]
        public string szCSDVersion;
        public short wServicePackMajor;
        public short wServicePackMinor;
        public short wSuiteMask;
        public byte wProductType;
        public byte wReserved;
    }
    #endregion
}
