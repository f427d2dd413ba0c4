/*
 * Static helpers shared by the touch UI. One fills in and filters style-sheet text using marker
 * comments, one recolors an icon to a single color while keeping its transparency, and one walks
 * up the visual or logical tree to the nearest element of a given type. The methods share no state
 * and can be called in any order.
 */
namespace ZALDETIA.GeneralUI
{
    using System;
    using System.Windows;
    using System.Windows.Media;
    using System.Windows.Media.Imaging;
    using System.Windows.Media.Media3D;
    using System.Text.RegularExpressions;

    public static class TouchQuoteWPFShared
    {
        public const string ROUNDED_BUTTON_CANCEL_KEY = "XCancel";
        public const string ROUNDED_BUTTON_CLOSE_KEY = "XClose";
        public const string ROUNDED_BUTTON_ACCEPT_KEY = "Checkmark";

        public static string ProcessTouchQuoteStandardStyleSheet(string sFileContents, bool bSoftwareModeInHardware, string TitleBarColor)
        {
            // Set the title bar color
            Regex oRegex = new Regex("<!--TITLEBARCOLOR-->", RegexOptions.Singleline);
            // Every occurrence of the title-bar marker is replaced by the given color text.
            sFileContents = oRegex.Replace(sFileContents, TitleBarColor);
            // Remove or keep the software-mode only entries
            oRegex = new Regex("<!--STARTSW-->(?<Entry>.*?)<!--ENDSW-->", RegexOptions.Singleline);
            // The lazy .*? makes each START/END pair match on its own, and Singleline lets a block
            // span lines. When bSoftwareModeInHardware is true these blocks are removed; otherwise
            // the markers are dropped and their content is kept.
            sFileContents = oRegex.Replace(sFileContents, bSoftwareModeInHardware ? string.Empty : "${Entry}");
            // Remove or keep the software-mode-in-hardware only entries
            oRegex = new Regex("<!--STARTSW4HW-->(?<Entry>.*?)<!--ENDSW4HW-->", RegexOptions.Singleline);
            // This is the opposite rule: these blocks survive, without their markers, only when
            // bSoftwareModeInHardware is true.
            sFileContents = oRegex.Replace(sFileContents, bSoftwareModeInHardware ? "${Entry}" : string.Empty);
            // Done
            return sFileContents;
        }

        public static WriteableBitmap ConstructSingleColorIconFromTransparentBackgroundIcon(string sSource, Color IconColor)
        {
            // The image is loaded from the URI and copied into a writable bitmap whose pixels are
            // then overwritten in place.
            WriteableBitmap oNewIcon = new WriteableBitmap(new BitmapImage(new Uri(sSource)));

            int PixelWidth = oNewIcon.PixelWidth;
            int PixelHeight = oNewIcon.PixelHeight;
            int Bpp = oNewIcon.Format.BitsPerPixel / 8;
            // With 4 bytes per pixel, the fourth byte of each pixel is skipped, so its alpha is
            // kept and the icon's shape survives. With 3 bytes per pixel, every byte is a color
            // byte.
            bool IsIndexedFormat = Bpp == 4;  // Alpha channel

            int Stride = PixelWidth * Bpp;
            byte[] pixels = new byte[Stride * PixelHeight];
            Int32Rect oRect = new Int32Rect(0, 0, PixelWidth, PixelHeight);
            oNewIcon.CopyPixels(oRect, pixels, Stride, 0);

            int iTotalPixels = PixelWidth * PixelHeight;
            int Index = 0;
            byte Blue = IconColor.B;
            byte Green = IconColor.G;
            byte Red = IconColor.R;
            // Bytes are written in blue, green, red order. Example at 4 bytes per pixel for a 2x1
            // image: bytes 0-2 and 4-6 receive the color, and bytes 3 and 7 keep their alpha.
            for (int iAtPixel = 0; iAtPixel < iTotalPixels; iAtPixel++)
            {
                pixels[Index] = Blue;
                Index++;
                pixels[Index] = Green;
                Index++;
                pixels[Index] = Red;
                Index++;
                if (IsIndexedFormat)
                {
                    // Keep the current alpha value
                    Index++;
                }
            }
            oNewIcon.WritePixels(oRect, pixels, Stride, 0); 
            // Freezing makes the bitmap read-only, which lets WPF use it from other threads.
            oNewIcon.Freeze();
            return oNewIcon;
        }

        /// <summary>
        /// The walk starts at oSource itself, so a source that already is a T is returned. Null is
        /// returned if oSource is not a DependencyObject or no ancestor matches.
        /// </summary>
        public static T FindVisualParent<T>(object oSource) where T : class
        {
            T Found = null;

            DependencyObject oInBranch = oSource as DependencyObject;
            // Visual and Visual3D nodes step up the visual tree; other nodes, such as content
            // elements, step up the logical tree.
            for (; oInBranch != null; oInBranch = (oInBranch is Visual || oInBranch is Visual3D) ? VisualTreeHelper.GetParent(oInBranch) : LogicalTreeHelper.GetParent(oInBranch))
            {
                Found = oInBranch as T;
                if (Found != null)
                    break;
            }
            return Found;
        }
    }
}
