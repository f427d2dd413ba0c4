using System;
using System.Collections.Generic;
using System.Linq;
using System.IO;
using System.Drawing;
using System.Drawing.Imaging;

namespace DorroTo.RenderControl.Primes
{
    public static class ImageSerializationHelpers
    {
        #region Static Helpers

        //To store image serialization data as 64 bit strings 
        public static bool GetImageSerialization(System.Drawing.Image SourceImage, ref string SerializedData)
        {
            try
            {
                using (MemoryStream ms = new MemoryStream())
                {
                    if (ImageRequiresPNG((int)(SourceImage.Flags)))
                    {
                        SourceImage.Save(ms, System.Drawing.Imaging.ImageFormat.Png);
                    }
                    else
                    {
                        SourceImage.Save(ms, System.Drawing.Imaging.ImageFormat.Jpeg);
                    }
                    byte[] imageBytes = ms.ToArray();
                    SerializedData = Convert.ToBase64String(imageBytes);
                }
                return true;
            }
            catch
            {
                return false;
            }
        }
        //load in the 64 bit stuf as an image
        public static bool LoadImageSerialization(string RawData, ref Image SourceImage)
        {
            try
            {
                byte[] imageBytes = Convert.FromBase64String(RawData);
                MemoryStream ms = new MemoryStream(imageBytes, 0, imageBytes.Length);
                ms.Write(imageBytes, 0, imageBytes.Length);
                SourceImage = System.Drawing.Image.FromStream(ms, true);
                return true;
            }
            catch
            {
                return false;
            }
        }
        /// <summary>
        /// Determines whether the image flags require PNG (alpha or translucency)
        /// instead of JPG.
        /// </summary>
        /// <param name="imageFlag"></param>
        /// <returns></returns>
        public static bool ImageRequiresPNG(int imageFlag)
        {
            // Check to see if we have transparency, if so, display using PNG otherwise use faster JPG.

            bool ReturnValuePNG = false;

            var enumValues = from x in Enum.GetNames(typeof(ImageFlags)).Select((value, key) => new { value, key })
                             orderby x.key descending
                             select new { x.value, x.key };

            // Kind of takes the determination of flags from system and works backwards to see if
            // we have a flag set that requires PNG vs. JPG
            List<string> ImageFlagsThatMatch = new List<string>();
            foreach (var oFlag in enumValues)
            {
                int flg = (int)(Enum.Parse(typeof(ImageFlags), oFlag.value));
                if ((imageFlag - flg) >= 0)
                {
                    imageFlag = imageFlag - flg;
                    ImageFlagsThatMatch.Add(oFlag.value);
                    if (imageFlag == 0)
                        break;
                }
            }

            if (ImageFlagsThatMatch.Contains(ImageFlags.HasAlpha.ToString()) || ImageFlagsThatMatch.Contains(ImageFlags.HasTranslucent.ToString()))
            {
                // Must use PNG
                ReturnValuePNG = true;
            }
            return ReturnValuePNG;
        }
        #endregion
    }
}
