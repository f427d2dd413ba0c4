/*
 * Returns the mouse position relative to a WPF visual: reads the cursor's screen position through
 * user32, converts it to client coordinates of the hosting window, then subtracts the visual's
 * offset within that window's root visual.
 */
using System;
using System.Windows.Media;
using System.Windows;
using System.Runtime.InteropServices;

namespace WeltaRiaEditor.RuleBuilder.UI
{
    public class MouseUtilities
    {
        [StructLayout(LayoutKind.Sequential)]
        private struct Win32Point
        {
            public Int32 X;
            public Int32 Y;
        };

        [DllImport("user32.dll")]
        static extern bool GetCursorPos(ref Win32Point pt);

        [DllImport("user32.dll")]
        static extern bool ScreenToClient(IntPtr hwnd, ref Win32Point pt);

        public static Point GetMousePosition(System.Windows.Media.Visual relativeTo)
        {
            Win32Point mouse = new Win32Point();
            GetCursorPos(ref mouse);

            // relativeTo must be shown in an HwndSource-backed window; otherwise the cast or the
            // Handle access throws.
            var hWnd = (System.Windows.Interop.HwndSource)PresentationSource.FromVisual(relativeTo);
            ScreenToClient(hWnd.Handle, ref mouse);

            var relativePoint = relativeTo.TransformToAncestor(hWnd.RootVisual).Transform(new Point(0d, 0d));

            return new Point(mouse.X - relativePoint.X, mouse.Y - relativePoint.Y);
        }
    }
}
