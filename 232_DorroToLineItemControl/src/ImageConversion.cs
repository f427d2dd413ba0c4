namespace DorroTo.LineItemControl
{
    using System;
    using System.Drawing;
    using System.Windows;
    using System.Windows.Interop;
    using System.Windows.Media.Imaging;

    /// <summary>
    /// Extending System.Drawing.Image class with ToBitmapSource() function
    /// </summary>
    public static class ImageConversion
    {
        /// <summary>
        /// Convert a System.Drawing.Image object fo System.Windows.MediaImaging.BitmapSource object
        /// </summary>
        /// <param name="source">The source image object</param>
        /// <returns>The converted ImageSource in BitmapSource</returns>
        internal static System.Windows.Media.Imaging.BitmapSource ToBitmapSource(this System.Drawing.Image source)
        {
            // Copying into a new Bitmap lets any Image subclass go through GetHbitmap. The result
            // is built from the GDI handle, not from the copy, so the copy can be disposed at
            // once.
            Bitmap bmp = new Bitmap(source);
            BitmapSource result = bmp.ToBitmapSource();
            bmp.Dispose();
            return result;
        }

        /// <summary>
        /// Convert a System.Drawing.Bitmap object fo System.Windows.MediaImaging.BitmapSource object
        /// </summary>
        /// <param name="source">The source image object</param>
        /// <returns>The converted ImageSource in BitmapSource</returns>
        public static BitmapSource ToBitmapSource(this System.Drawing.Bitmap source)
        {
            BitmapSource bitSrc = null;

            // GetHbitmap creates a GDI bitmap that the garbage collector never frees. The finally
            // block deletes it whether or not the conversion succeeds.
            var hBitmap = source.GetHbitmap();

            try
            {
                bitSrc = System.Windows.Interop.Imaging.CreateBitmapSourceFromHBitmap(
                    hBitmap,
                    IntPtr.Zero,
                    Int32Rect.Empty,
                    System.Windows.Media.Imaging.BitmapSizeOptions.FromEmptyOptions());
            }
            catch (System.ComponentModel.Win32Exception)
            {
                // A Win32Exception yields null, so callers must handle a null result.
                bitSrc = null;
            }
            finally
            {
                //reduce memory-leak
                //See http://blogs.msdn.com/b/jgoldb/archive/2010/04/28/avoiding-memory-leaks-with-createbitmapsourcefromhbitmap.aspx
                ZALDETIA.CommonLibrary.UIHelper.DeleteObject(hBitmap);
            }

            return bitSrc;
        }
    }
}
