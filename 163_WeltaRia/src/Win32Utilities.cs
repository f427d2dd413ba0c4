// Win32Utilities, used by ReportOutOfProcessLogic to bring the report viewer's print dialog to the front. Where
// user32 is missing (Mono on Linux) no window is found and nothing is moved.
using System;
using System.Runtime.InteropServices;
using System.Text;

namespace ReportingAR
{
    /// <summary>
    /// Wraps user32 calls behind methods that return zero or false, instead of throwing, when
    /// user32 or one of its entry points cannot be loaded.
    /// </summary>
    public static class Win32Utilities
    {
        /// <summary>
        /// Carries the handle SearchForWindow found; IntPtr.Zero means no match.
        /// </summary>
        public struct SearchData
        {
            public IntPtr Window_hWnd;
        }

        /// <summary>
        /// EnumWindows calls this for each top-level window; returning false stops the enumeration.
        /// </summary>
        private delegate bool EnumWindowsProc(IntPtr hWnd, IntPtr lParam);

        [DllImport("user32.dll")]
        private static extern bool EnumWindows(EnumWindowsProc callback, IntPtr lParam);

        [DllImport("user32.dll")]
        private static extern uint GetWindowThreadProcessId(IntPtr hWnd, out uint processId);

        [DllImport("user32.dll", CharSet = CharSet.Unicode)]
        private static extern int GetWindowText(IntPtr hWnd, StringBuilder text, int maxCount);

        [DllImport("user32.dll", EntryPoint = "SetForegroundWindow")]
        private static extern bool NativeSetForegroundWindow(IntPtr hWnd);

        [DllImport("user32.dll")]
        private static extern bool SetWindowPos(IntPtr hWnd, IntPtr hWndInsertAfter, int x, int y, int cx, int cy, uint flags);

        /// <summary>
        /// Used as the insert-after handle, it puts the window above all non-topmost windows; the
        /// two flags keep its position and size unchanged.
        /// </summary>
        private static readonly IntPtr HWND_TOPMOST = new IntPtr(-1);
        private const uint SWP_NOSIZE = 0x0001, SWP_NOMOVE = 0x0002;

        /// <summary>
        /// The first top-level window of the process whose title contains the text; Window_hWnd is zero if none.
        /// </summary>
        public static SearchData SearchForWindow(int processId, string titleText)
        {
            SearchData found = new SearchData { Window_hWnd = IntPtr.Zero };
            try
            {
                // The lambda captures found, so the handle stored inside it is the one returned
                // below.
                EnumWindows((hWnd, lParam) =>
                {
                    GetWindowThreadProcessId(hWnd, out uint windowProcess);
                    // Windows of other processes are skipped and the enumeration goes on.
                    if (windowProcess != (uint)processId)
                        return true;
                    // GetWindowText keeps room for the terminating null, so titles longer than 255
                    // characters are cut; the match is a case-insensitive substring.
                    StringBuilder title = new StringBuilder(256);
                    GetWindowText(hWnd, title, title.Capacity);
                    if (title.ToString().IndexOf(titleText, StringComparison.OrdinalIgnoreCase) < 0)
                        return true;
                    found.Window_hWnd = hWnd;
                    // Stops at the first match; later matching windows are not examined.
                    return false;
                }, IntPtr.Zero);
            }
            catch (DllNotFoundException) { }
            catch (EntryPointNotFoundException) { }
            // Where user32 is missing, the catches leave found at zero.
            return found;
        }

        public static bool SetForegroundWindow(IntPtr hWnd)
        {
            // False when the native call fails or user32 cannot be loaded.
            try { return NativeSetForegroundWindow(hWnd); }
            catch (DllNotFoundException) { return false; }
            catch (EntryPointNotFoundException) { return false; }
        }

        public static bool SetWindowAsTopmost(IntPtr hWnd)
        {
            // The zero coordinates and sizes are ignored because of SWP_NOMOVE and SWP_NOSIZE, so
            // only the z-order changes.
            try { return SetWindowPos(hWnd, HWND_TOPMOST, 0, 0, 0, 0, SWP_NOMOVE | SWP_NOSIZE); }
            catch (DllNotFoundException) { return false; }
            catch (EntryPointNotFoundException) { return false; }
        }
    }
}
