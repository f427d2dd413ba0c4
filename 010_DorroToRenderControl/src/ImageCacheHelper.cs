using DorroTo.RenderControl.Primes;
using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Runtime.InteropServices;

namespace DorroTo.RenderControl
{
    /// <summary>
    /// Converts between GDI+ bitmaps and BitmapInfo entries so intermediate images can be kept in
    /// the render cache.
    /// </summary>
    public class ImageCacheHelper
    {
        /// <summary>
        /// Retrieves an image using the Iamage Cache.
        /// </summary>
        /// <param name="config">contains the cache</param>
        /// <param name="key">The key for image to retrieve</param>
        /// <returns>The image corresponding to the key or null if not cached.</returns>
        public static Bitmap GetImage(RenderParams config, string key)
        {
            // An empty key returns before any disk or cache access. Set would otherwise throw for
            // an empty key.
            if (string.IsNullOrEmpty(key))
            {
                return null;
            }

            // The key doubles as the image file path when the cache is bypassed or misses.
            if (!config.CacheIntermediateImages)
            {
                return GetImageNoCache(key);
            }

            Bitmap image = null;

            IWTSRenderControlBinarySerialization itemData = null;

            if (config.ImageCache.TryGetValue(key, out itemData))
            {
                // This cast throws if an entry of another type was stored under this key. Each hit
                // builds a new Bitmap, which the caller owns.
                image = GetBitmapFromBytes((BitmapInfo)itemData);
            }
            else
            {
                image = GetImageNoCache(key);

                // A bitmap with an Undefined pixel format is neither cached nor returned, because
                // ByteArrayToBitmap could not rebuild it.
                if (image != null && image.PixelFormat != PixelFormat.Undefined)
                {
                    config.ImageCache.Set(new FenmeroCacheItem(key, GetBitmapInfo(image)));
                }
                else
                {
                    image = null;
                }
            }

            return image;
        }

        /// <summary>
        /// Retrieves an image using the Iamage Cache.
        /// </summary>
        /// <param name="config">contains the cache</param>
        /// <param name="key">The key for image to retrieve</param>
        /// <returns>The image corresponding to the key or null if not cached.</returns>
        public static Bitmap GetPrerenderedImage(RenderParams config, string key)
        {
            if (!config.CacheIntermediateImages)
            {
                return null;
            }

            IWTSRenderControlBinarySerialization itemData = null;

            if (config.ImageCache.TryGetValue(key, out itemData))
            {
                return GetBitmapFromBytes((BitmapInfo)itemData);
            }

            return null;
        }

        /// <summary>
        /// Stores an image in the Iamage Cache when caching is enabled.
        /// </summary>
        /// <param name="config">contains the cache</param>
        /// <param name="key">The key for image to store</param>
        /// <param name="image">The image to store</param>
        public static void SavePrerenderedImage(RenderParams config, string key, Bitmap image)
        {
            // When caching is disabled the image is simply not stored. The caller keeps ownership
            // either way.
            if (!config.CacheIntermediateImages)
            {
                return;
            }

            var bmpinfo = GetBitmapInfo(image);
            // GetBitmapInfo gives null for a null image or unreadable pixels. Nothing is stored
            // then.
            if (bmpinfo != null)
            {
                config.ImageCache.Set(new FenmeroCacheItem(key, bmpinfo));
            }
        }

        /// <summary>
        /// NOTE: For future consideration- we should not be dumping the image data to a byte array. Instead we should obtain an array
        ///     of Drawing colors or Int32 using the bitmap.GetPixel() method inside a nested loop.
        ///     HOWEVER, SEEMS THIS WORKS FINE.
        /// </summary>
        /// <param name="bitmap"></param>
        /// <returns></returns>
        private static byte[] BitmapToByteArray(Bitmap bitmap)
        {
            byte[] data = null;
            try
            {
                // Locking with the bitmap's own format copies the pixels in their native layout,
                // padding included, so they can be restored byte for byte.
                BitmapData bmpData = bitmap.LockBits(new Rectangle(0, 0, bitmap.Width, bitmap.Height), ImageLockMode.ReadOnly, bitmap.PixelFormat);
                int dataLen = bmpData.Stride * bmpData.Height;

                data = new byte[dataLen];
                Marshal.Copy(bmpData.Scan0, data, 0, data.Length);

                bitmap.UnlockBits(bmpData);
            }
            catch
            {
                // Any failure yields null, which callers treat as a bitmap that cannot be cached.
                data = null;
            }

            return data;
        }

        private static Bitmap ByteArrayToBitmap(byte[] bytes, int width, int height, PixelFormat format)
        {
            Bitmap bmp = null;
            // An Undefined format yields null instead of a bitmap.
            if (format != PixelFormat.Undefined)
            {
                bmp = new Bitmap(width, height, format);
                BitmapData bmpData = bmp.LockBits(new Rectangle(0, 0, width, height), ImageLockMode.WriteOnly, format);
                // The array must hold at least Stride times Height bytes for this size and format.
                // That holds when width, height and format match the bitmap the bytes came from.
                Marshal.Copy(bytes, 0, bmpData.Scan0, bmpData.Stride * bmpData.Height);
                bmp.UnlockBits(bmpData);
            }
            return bmp;
        }

        /// <summary>
        /// Converts an encoded fenmero bitmap to a drawing bitmap.
        /// </summary>
        /// <param name="imageBytes">an ZALDETIA encoded image</param>
        /// <returns>the drawing bitmap or null</returns>
        private static Bitmap GetBitmapFromBytes(BitmapInfo imageBytes)
        {
            return imageBytes != null ? ByteArrayToBitmap(imageBytes.Data, imageBytes.Width, imageBytes.Height, imageBytes.Format) : null;
        }

        private static BitmapInfo GetBitmapInfo(Bitmap image)
        {
            if (image == null)
            {
                return null;
            }

            BitmapInfo info = new BitmapInfo();

            info.Data = BitmapToByteArray(image);

            if (info.Data == null)
            {
                return null;
            }

            // Dimensions and format are filled in only after the pixel copy has succeeded.
            info.Width = image.Width;
            info.Height = image.Height;
            info.Format = image.PixelFormat;

            return info;
        }

        /// <summary>
        /// Retrieves an image by doing direct File I/O with no cache consulation.
        /// </summary>
        /// <param name="path">The path of the image to retrieve</param>
        /// <returns>The image at the path or null if the file does not exist.</returns>
        private static Bitmap GetImageNoCache(string path)
        {
            Bitmap image = null;
            // A missing file gives null. An existing file that cannot be decoded throws
            // ApplicationException carrying the path.
            if (File.Exists(path))
            {
                try
                {
                    image = new Bitmap(path);
                }
                catch (Exception ex)
                {
                    throw new ApplicationException(String.Format("Failed to read image file {0} when rendering the drawing. See the inner exception for more detail.", path), ex);
                }
            }
            else
            {
                return null;
            }

            return image;
        }

    }
}
