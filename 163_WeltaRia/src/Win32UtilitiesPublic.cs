// Win32UtilitiesPublic, used by the report viewer program to put its window under the quoting client's window. Where
// user32 is missing (Mono on Linux) the window stays top-level.
using System;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace ReportingAR
{
    public static class Win32UtilitiesPublic
    {
        [DllImport("user32.dll", EntryPoint = "SetParent")]
        private static extern IntPtr NativeSetParent(IntPtr hWndChild, IntPtr hWndNewParent);

        /// <summary>
        /// Makes the window the child of the parent window; false where that cannot be done.
        /// </summary>
        public static bool SetParent(IWin32Window child, IntPtr parent)
        {
            try { return NativeSetParent(child.Handle, parent) != IntPtr.Zero; }
            catch (DllNotFoundException) { return false; }
            catch (EntryPointNotFoundException) { return false; }
        }
    }
}
