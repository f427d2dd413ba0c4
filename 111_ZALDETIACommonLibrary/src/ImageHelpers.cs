// ImageHelpers, used by 004's UI.ImageHelpers, 232 and 087: a picture scaled to fit a fixed-size bitmap, centred on the
// back colour.
using System;
using System.Drawing;
using System.Drawing.Drawing2D;

namespace ZALDETIA.CommonLibrary
{
    public static class ImageHelpers
    {
        /// <summary>
        /// A fingerprint of a picture (a logo) for telling whether it changed: the MD5 of its
        /// stored bytes, in hex; empty for none. GetHashCode(Image) fingerprints the bytes the picture
        /// is stored as (UI.ImageHelpers.GetImage).
        /// </summary>
        public static string GetHashCode(byte[] imageData)
        {
            if (imageData == null || imageData.Length == 0) return string.Empty;
            using (System.Security.Cryptography.MD5 md5 = System.Security.Cryptography.MD5.Create())
            {
                return BitConverter.ToString(md5.ComputeHash(imageData)).Replace("-", string.Empty);
            }
        }

        public static string GetHashCode(Image image)
        {
            byte[] data;
            if (image == null || !UI.ImageHelpers.GetImage(image, out data)) return string.Empty;
            return GetHashCode(data);
        }

        /// <summary>
        /// A copy of the image at the given size; keepAspectRatio fits it inside that size instead (the XML import's line images).
        /// </summary>
        public static Image ResizeImage(Image image, int width, int height, bool keepAspectRatio)
        {
            if (keepAspectRatio)
            {
                float scale = Math.Min((float)width / image.Width, (float)height / image.Height);
                width = Math.Max(1, (int)(image.Width * scale));
                height = Math.Max(1, (int)(image.Height * scale));
            }
            return new Bitmap(image, width, height);
        }

        /// <summary>The same on white (the invoice's line images).</summary>
        public static Bitmap CreateFixedSizeImage(Image image, int width, int height)
        {
            return CreateFixedSizeImage(image, width, height, Color.White);
        }

        public static Bitmap CreateFixedSizeImage(Image image, int width, int height, Color backColor)
        {
            Bitmap result = new Bitmap(width, height);
            using (Graphics g = Graphics.FromImage(result))
            {
                g.Clear(backColor);
                g.InterpolationMode = InterpolationMode.HighQualityBicubic;
                float scale = Math.Min((float)width / image.Width, (float)height / image.Height);
                int w = (int)(image.Width * scale), h = (int)(image.Height * scale);
                g.DrawImage(image, (width - w) / 2, (height - h) / 2, w, h);
            }
            return result;
        }
    }
}
