// UIHelper: missing from the first commit; written from its callers (the training window re-enables itself; the image
// helpers free the bitmap handle the shell gave them). Windows calls, as the callers name them.
using System;
using System.Runtime.InteropServices;

namespace ZALDETIA.CommonLibrary
{
    public static class UIHelper
    {
        [DllImport("user32.dll")]
        public static extern bool IsWindowEnabled(IntPtr hWnd);

        [DllImport("user32.dll")]
        public static extern bool EnableWindow(IntPtr hWnd, bool bEnable);

        [DllImport("gdi32.dll")]
        public static extern bool DeleteObject(IntPtr hObject);
    }
}
