// WinFormsWindowHandleWrapper, used by 009, 132, 165 and 233: a native window handle (a WPF window's) handed to Windows
// Forms as a dialog owner.
using System;

namespace ZALDETIA.CommonLibrary
{
    public class WinFormsWindowHandleWrapper : System.Windows.Forms.IWin32Window
    {
        public WinFormsWindowHandleWrapper(IntPtr handle)
        {
            Handle = handle;
        }

        public IntPtr Handle { get; }
    }
}
