// UIHelper: missing from the first commit; written from its callers (the training window re-enables itself; the image
// helpers free the bitmap handle the shell gave them; the loading splash brings itself to the front). Windows calls, as the callers name them.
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

        [DllImport("user32.dll")]
        private static extern int GetSystemMetrics(int nIndex);

        /// <summary>The window a SetWindowPos places the window behind (hWndInsertAfter).</summary>
        public enum HWND { Top = 0, Bottom = 1, TopMost = -1, NoTopMost = -2 }

        [Flags]
        public enum SWP : uint { NOSIZE = 0x0001, NOMOVE = 0x0002, SHOWWINDOW = 0x0040 }

        [DllImport("user32.dll", EntryPoint = "SetWindowPos")]
        private static extern bool SetWindowPosNative(IntPtr hWnd, IntPtr hWndInsertAfter, int x, int y, int cx, int cy, uint uFlags);

        /// <summary>Changes the window's z-order, position or size; false where Windows' call is missing.</summary>
        public static bool SetWindowPos(IntPtr hWnd, HWND hWndInsertAfter, int x, int y, int cx, int cy, SWP uFlags)
        {
            try
            {
                return SetWindowPosNative(hWnd, new IntPtr((int)hWndInsertAfter), x, y, cx, cy, (uint)uFlags);
            }
            catch (Exception ex) when (ex is DllNotFoundException || ex is EntryPointNotFoundException)
            {
                return false;
            }
        }

        /// <summary>Scales the columns' widths by the factor a form's scaling applies to its controls.</summary>
        public static void ScaleListViewColumns(System.Windows.Forms.ListView.ColumnHeaderCollection columns, System.Drawing.SizeF factor)
        {
            foreach (System.Windows.Forms.ColumnHeader column in columns)
                column.Width = (int)Math.Round(column.Width * factor.Width);
        }

        /// <summary>Scales the grid's column widths by the factor a form's scaling applies to its controls.</summary>
        public static void ScaleDataGridView(System.Windows.Forms.DataGridView grid, System.Drawing.SizeF factor)
        {
            foreach (System.Windows.Forms.DataGridViewColumn column in grid.Columns)
                column.Width = (int)Math.Round(column.Width * factor.Width);
        }

        /// <summary>The layouts the touch screens ask the on-screen keyboard for.</summary>
        public enum TouchKeyboardLayout { Default, Full, Numeric, AlphaNumeric, AlphaExtended, USEnglish }

        private const string TouchKeyboardProgram = "TabTip";

        /// <summary>True when the machine has a touch digitizer that is ready (SM_DIGITIZER); false where Windows' call is missing.</summary>
        public static bool IsTouchEnabledMachine()
        {
            const int SM_DIGITIZER = 94, NID_READY = 0x80;
            try
            {
                return (GetSystemMetrics(SM_DIGITIZER) & NID_READY) != 0;
            }
            catch (Exception ex) when (ex is DllNotFoundException || ex is EntryPointNotFoundException)
            {
                return false;
            }
        }

        /// <summary>Starts Windows' touch keyboard where the machine has it; the layout is the keyboard's own setting.</summary>
        public static void DisplayTouchKeyboard(TouchKeyboardLayout layout)
        {
            string path = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonProgramFiles), @"microsoft shared\ink\" + TouchKeyboardProgram + ".exe");
            if (System.IO.File.Exists(path))
                System.Diagnostics.Process.Start(path);
        }

        /// <summary>Closes the touch keyboard that DisplayTouchKeyboard started.</summary>
        public static void HideTouchKeyboard()
        {
            foreach (System.Diagnostics.Process process in System.Diagnostics.Process.GetProcessesByName(TouchKeyboardProgram))
                process.Kill();
        }
    }
}
