// WPFWindowWrapper: the base of the suite's WPF windows (029, 078, 009 ...), and the helper that gives a WPF window the
// Windows Forms icon of the form that opens it.
using System.Drawing;
using System.IO;
using System.Windows;
using System.Windows.Media.Imaging;

namespace ZALDETIA.CommonLibrary
{
    public class WPFWindowWrapper : Window
    {
        /// <summary>The help file and topic the window's help opens (the windows set them when they open).</summary>
        public string HelpFileName { get; set; }
        public string HelpFileTopic { get; set; }

        /// <summary>The window's handle as a Windows Forms owner (for the dialogs the window opens).</summary>
        public WinFormsWindowHandleWrapper GetWindowHandle()
        {
            return new WinFormsWindowHandleWrapper(new System.Windows.Interop.WindowInteropHelper(this).Handle);
        }

        /// <summary>
        /// Gives this window the icon (078's windows call it so).
        /// </summary>
        public void SetIconFromWinFormsIcon(Icon icon)
        {
            SetIconFromWinFormsIcon(this, icon);
        }

        /// <summary>
        /// Gives the window the icon; a null icon leaves the window's own.
        /// </summary>
        public static void SetIconFromWinFormsIcon(Window window, Icon icon)
        {
            if (icon == null)
                return;
            using (MemoryStream stream = new MemoryStream())
            {
                icon.Save(stream);
                stream.Position = 0;
                window.Icon = BitmapFrame.Create(stream, BitmapCreateOptions.None, BitmapCacheOption.OnLoad);
            }
        }
    }
}
