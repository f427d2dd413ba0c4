// UIHelper: Windows calls, as the callers name them (the training window re-enables itself; the image helpers free the
// bitmap handle the shell gave them; the loading splash brings itself to the front).
using System;
using System.Runtime.InteropServices;

namespace ZALDETIA.CommonLibrary
{
    public static class UIHelper
    {
        [DllImport("user32.dll")]
        public static extern bool IsWindowEnabled(IntPtr hWnd);

        /// <summary>A window's style bits (nIndex GWL_STYLE = -16, GWL_EXSTYLE = -20).</summary>
        [DllImport("user32.dll")]
        public static extern int GetWindowLong(IntPtr hWnd, int nIndex);

        [DllImport("user32.dll")]
        public static extern int SetWindowLong(IntPtr hWnd, int nIndex, int dwNewLong);

        [DllImport("user32.dll")]
        public static extern bool GetWindowRect(IntPtr hWnd, out RECT lpRect);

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

        [DllImport("user32.dll", EntryPoint = "SetForegroundWindow")]
        private static extern bool SetForegroundWindowNative(IntPtr hWnd);

        /// <summary>Brings the window to the front; false where Windows' call is missing.</summary>
        public static bool SetForegroundWindow(IntPtr hWnd)
        {
            try
            {
                return SetForegroundWindowNative(hWnd);
            }
            catch (Exception ex) when (ex is DllNotFoundException || ex is EntryPointNotFoundException)
            {
                return false;
            }
        }

        /// <summary>Brings the main window of the process with this id to the front; false when it has none (or has exited).</summary>
        public static bool BringProcessToFront(int processId)
        {
            IntPtr hWnd;
            try
            {
                hWnd = System.Diagnostics.Process.GetProcessById(processId).MainWindowHandle;
            }
            catch (ArgumentException)
            {
                return false;
            }
            return hWnd != IntPtr.Zero && SetForegroundWindow(hWnd);
        }

        /// <summary>
        /// Makes the Windows Forms form the owner of the WPF window (it stays in front of the form and closes with it);
        /// a null form leaves the window unowned.
        /// </summary>
        public static void SetWPFWindowWithWinFormsParentWindow(System.Windows.Window window, System.Windows.Forms.Form parentForm)
        {
            if (window == null || parentForm == null)
                return;
            new System.Windows.Interop.WindowInteropHelper(window).Owner = parentForm.Handle;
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

        /// <summary>
        /// Scales the splitter distance, laid out for 96 DPI, to the screen's DPI: a form's own scaling leaves it alone.
        /// </summary>
        public static void ScaleSplitContainer(System.Windows.Forms.SplitContainer splitContainer)
        {
            using (System.Drawing.Graphics graphics = splitContainer.CreateGraphics())
            {
                float factor = (splitContainer.Orientation == System.Windows.Forms.Orientation.Vertical ? graphics.DpiX : graphics.DpiY) / 96f;
                splitContainer.SplitterDistance = (int)Math.Round(splitContainer.SplitterDistance * factor);
            }
        }

        /// <summary>A height laid out for 96 DPI, at the form's scaling factor.</summary>
        public static int ScaleHeight(int height, System.Drawing.SizeF factor)
        {
            return (int)Math.Round(height * factor.Height);
        }

        /// <summary>A width laid out for 96 DPI, at the form's scaling factor.</summary>
        public static int ScaleWidth(int width, System.Drawing.SizeF factor)
        {
            return (int)Math.Round(width * factor.Width);
        }

        public static System.Drawing.Size ScaleSize(System.Drawing.Size size, System.Drawing.SizeF factor)
        {
            return new System.Drawing.Size(ScaleWidth(size.Width, factor), ScaleHeight(size.Height, factor));
        }

        /// <summary>
        /// What a form's own scaling leaves alone: the column widths of the list views and grids anywhere inside
        /// the control.
        /// </summary>
        public static void ScaleRemainingControls(System.Windows.Forms.Control control, System.Drawing.SizeF factor)
        {
            foreach (System.Windows.Forms.Control child in control.Controls)
            {
                if (child is System.Windows.Forms.ListView)
                    ScaleListViewColumns(((System.Windows.Forms.ListView)child).Columns, factor);
                else if (child is System.Windows.Forms.DataGridView)
                    ScaleDataGridView((System.Windows.Forms.DataGridView)child, factor);
                ScaleRemainingControls(child, factor);
            }
        }

        /// <summary>The working area (desktop less the task bar) of the screen that holds the window.</summary>
        public static void GetFillDesktopFormCoordinates(IntPtr windowHandle, out int left, out int top, out System.Drawing.Size size)
        {
            System.Drawing.Rectangle area = System.Windows.Forms.Screen.FromHandle(windowHandle).WorkingArea;
            left = area.Left;
            top = area.Top;
            size = area.Size;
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

        /// <summary>
        /// The style a screen's style sheet holds for the element: the key is the target's name followed by the style's
        /// name (e.g. "ButtonNext"), else the name alone; null (the element's default style) where the sheet has neither.
        /// </summary>
        public static System.Windows.Style GetStyle(StyleTarget target, string name, System.Windows.ResourceDictionary styles)
        {
            if (styles == null || name == null)
                return null;
            return (styles[target.ToString() + name] ?? styles[name]) as System.Windows.Style;
        }

        /// <summary>
        /// The style sheet of a screen that is not preloaded: "name.xaml" (a ResourceDictionary) from the debug folder,
        /// else from the program's folder; an empty dictionary where neither has one, so the screens keep their default styles.
        /// </summary>
        public static System.Windows.ResourceDictionary LoadNonPreloadedStyles(string directory, string debugDirectory, string name)
        {
            foreach (string folder in new[] { debugDirectory, directory })
            {
                if (string.IsNullOrEmpty(folder))
                    continue;
                string path = System.IO.Path.Combine(folder, name + ".xaml");
                if (System.IO.File.Exists(path))
                {
                    using (System.IO.FileStream stream = System.IO.File.OpenRead(path))
                    {
                        if (System.Windows.Markup.XamlReader.Load(stream) is System.Windows.ResourceDictionary dictionary)
                            return dictionary;
                    }
                }
            }
            return new System.Windows.ResourceDictionary();
        }

        /// <summary>
        /// A text block's tool tip shows only when its text is cut short (trimmed); otherwise the tool tip is not opened.
        /// </summary>
        public static void TextBlock_ToolTipOpening(System.Windows.Controls.TextBlock textBlock, System.Windows.Controls.ToolTipEventArgs e)
        {
            if (textBlock == null)
                return;
            System.Windows.Media.FormattedText text = new System.Windows.Media.FormattedText(textBlock.Text ?? string.Empty,
                System.Globalization.CultureInfo.CurrentCulture, textBlock.FlowDirection,
                new System.Windows.Media.Typeface(textBlock.FontFamily, textBlock.FontStyle, textBlock.FontWeight, textBlock.FontStretch),
                textBlock.FontSize, System.Windows.Media.Brushes.Black);
            if (text.Width <= textBlock.ActualWidth)
                e.Handled = true;
        }

        [DllImport("user32.dll", EntryPoint = "GetWindowLong")]
        private static extern int GetWindowLongNative(IntPtr hWnd, int nIndex);

        [DllImport("user32.dll", EntryPoint = "SetWindowLong")]
        private static extern int SetWindowLongNative(IntPtr hWnd, int nIndex, int dwNewLong);

        /// <summary>Turns the window's minimize and maximize boxes on or off (its style); nothing where Windows' call is missing.</summary>
        public static void SetWindowAllowMinimizeMaximize(IntPtr hWnd, bool allowMinimize, bool allowMaximize)
        {
            const int GWL_STYLE = -16, WS_MAXIMIZEBOX = 0x10000, WS_MINIMIZEBOX = 0x20000;
            try
            {
                int style = GetWindowLongNative(hWnd, GWL_STYLE);
                style = allowMinimize ? style | WS_MINIMIZEBOX : style & ~WS_MINIMIZEBOX;
                style = allowMaximize ? style | WS_MAXIMIZEBOX : style & ~WS_MAXIMIZEBOX;
                SetWindowLongNative(hWnd, GWL_STYLE, style);
            }
            catch (Exception ex) when (ex is DllNotFoundException || ex is EntryPointNotFoundException)
            {
            }
        }

        /// <summary>A window's rectangle in screen coordinates (Windows' RECT).</summary>
        [StructLayout(LayoutKind.Sequential)]
        public struct RECT
        {
            public int Left;
            public int Top;
            public int Right;
            public int Bottom;
        }

        [DllImport("user32.dll", EntryPoint = "FindWindow", CharSet = CharSet.Unicode)]
        private static extern IntPtr FindWindowNative(string lpClassName, string lpWindowName);

        [DllImport("user32.dll", EntryPoint = "IsWindowVisible")]
        private static extern bool IsWindowVisibleNative(IntPtr hWnd);

        [DllImport("user32.dll", EntryPoint = "GetWindowRect")]
        private static extern bool GetWindowRectNative(IntPtr hWnd, out RECT lpRect);

        /// <summary>
        /// Where the touch keyboard (the window DisplayTouchKeyboard's program opens) is on the screen while it shows;
        /// null when it is closed or hidden, or where Windows' calls are missing.
        /// </summary>
        public static RECT? FindTouchKeyboardLocation()
        {
            try
            {
                IntPtr hKeyboard = FindWindowNative("IPTip_Main_Window", null);
                if (hKeyboard == IntPtr.Zero || !IsWindowVisibleNative(hKeyboard))
                    return null;
                RECT location;
                if (!GetWindowRectNative(hKeyboard, out location))
                    return null;
                return location;
            }
            catch (Exception ex) when (ex is DllNotFoundException || ex is EntryPointNotFoundException)
            {
                return null;
            }
        }

        /// <summary>Closes the touch keyboard that DisplayTouchKeyboard started.</summary>
        public static void HideTouchKeyboard()
        {
            foreach (System.Diagnostics.Process process in System.Diagnostics.Process.GetProcessesByName(TouchKeyboardProgram))
                process.Kill();
        }

        /// <summary>Makes the window handle the owner of a WPF window (031's part selector dialogs).</summary>
        public static void SetWPFWindowWithParentHandle(this System.Windows.Window window, IntPtr parentHandle)
        {
            new System.Windows.Interop.WindowInteropHelper(window).Owner = parentHandle;
        }
    }
}
