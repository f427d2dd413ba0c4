// NativeInterop, used by ImageTree: the Windows version checks and the tree view's messages. Where Windows' call is
// missing (under Mono) no message is sent.
using System;
using System.Runtime.InteropServices;

namespace ZALDETIA.PartsConfigurator.UI
{
    internal static class NativeInterop
    {
        /// <summary>Windows XP (5.1) exactly.</summary>
        public static bool IsWinXP
        {
            get { return Environment.OSVersion.Platform == PlatformID.Win32NT && Environment.OSVersion.Version.Major == 5 && Environment.OSVersion.Version.Minor == 1; }
        }

        /// <summary>Windows Vista (6.0) or later.</summary>
        public static bool IsWinVista
        {
            get { return Environment.OSVersion.Platform == PlatformID.Win32NT && Environment.OSVersion.Version.Major >= 6; }
        }

        [DllImport("user32.dll", EntryPoint = "SendMessage")]
        private static extern IntPtr SendMessageNative(IntPtr hWnd, int msg, IntPtr wParam, IntPtr lParam);

        public static IntPtr SendMessage(IntPtr hWnd, int msg, IntPtr wParam, IntPtr lParam)
        {
            try
            {
                return SendMessageNative(hWnd, msg, wParam, lParam);
            }
            catch (Exception ex) when (ex is DllNotFoundException || ex is EntryPointNotFoundException)
            {
                return IntPtr.Zero;
            }
        }
    }
}
