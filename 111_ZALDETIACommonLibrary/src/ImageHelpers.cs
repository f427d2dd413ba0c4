// ImageHelpers: missing from the first commit; written from its callers (004's UI.ImageHelpers, 232, 087): a picture
// scaled to fit a fixed-size bitmap, centred on the back colour.
using System;
using System.Drawing;
using System.Drawing.Drawing2D;

namespace ZALDETIA.CommonLibrary
{
    public static class ImageHelpers
    {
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
