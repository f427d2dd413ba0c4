/*
 * Converts a binding parameter such as "PPIMAGES\a\b.png" into a full file path under the images
 * directory that UXConfiguratorControl exposes statically for the MAINIMAGES, PPIMAGES or
 * BRANDIMAGES prefix. The bound value is ignored, and a path is returned only when the file
 * exists.
 */
using System;
using System.Windows.Data;
using System.IO;
using System.Globalization;


namespace WeltaRia.DECGraphic
{
    public class ImagePathConversion : IValueConverter
    {
        /// <summary>
        /// Converts MAINIMAGE, PPIMAGE, and BRANDIMAGE to the appropriate image directory.
        /// </summary>
        /// <param name="value">Null</param>
        /// <param name="targetType">Null</param>
        /// <param name="parameter">Ex, "MAINIMAGE\CPQ_Marketing\DECImages\Was_+Be_Accent_Dnarrow.png"</param>
        /// <param name="culture">Null</param>
        /// <returns></returns>
        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            string imagePath = string.Empty;

            // A null parameter throws here; value, targetType and culture are never read.
            string filename = (parameter).ToString();

            if (filename.StartsWith("MAINIMAGES"))
            {
                filename = filename.Substring("MAINIMAGES".Length, filename.Length - "MAINIMAGES".Length);
                // One leading slash or backslash is dropped because Path.Combine returns a rooted
                // second argument unchanged, which would discard the images directory.
                if (filename.StartsWith("\\") || filename.StartsWith("/"))
                {
                    filename = filename.Substring(1, filename.Length - 1);
                }
                imagePath = Path.Combine(new DirectoryInfo(UXConfiguratorControl.CenterPointImagesDirectory).FullName, filename);

                // Only MAINIMAGES paths try a translated image: when the culture's LCID is not
                // 1033, StartupPath followed directly by the translated relative path is used if
                // that file exists; otherwise the default path stays.
                if (System.Windows.Forms.Application.CurrentCulture.LCID != 1033)
                {
                    string translatedImageFilePath = System.Windows.Forms.Application.StartupPath + ZALDETIA.CommonLibrary.TranslationHelper.GetTranslatedImagePath(filename);
                    if (System.IO.File.Exists(translatedImageFilePath))
                    {
                        imagePath = translatedImageFilePath;
                    }
                }
            }
            else if (filename.StartsWith("PPIMAGES"))
            {
                // The prefix is cut off by its length: "PPIMAGES\a\b.png" becomes "\a\b.png", then
                // "a\b.png" once the separator is dropped.
                filename = filename.Substring("PPIMAGES".Length, filename.Length - "PPIMAGES".Length);
                if (filename.StartsWith("\\") || filename.StartsWith("/"))
                {
                    filename = filename.Substring(1, filename.Length - 1);
                }
                imagePath = Path.Combine(new DirectoryInfo(UXConfiguratorControl.CurrentImagesDirectory).FullName, filename);
            }
            else if (filename.StartsWith("BRANDIMAGES"))
            {
                filename = filename.Substring("BRANDIMAGES".Length, filename.Length - "BRANDIMAGES".Length);
                if (filename.StartsWith("\\") || filename.StartsWith("/"))
                {
                    filename = filename.Substring(1, filename.Length - 1);
                }
                imagePath = Path.Combine(new DirectoryInfo(UXConfiguratorControl.CurrentBrandImagesDirectory).FullName, filename);
            }

            // Binding.DoNothing leaves the target property unchanged, so a missing file or an
            // unknown prefix keeps whatever image was shown before.
            if (!string.IsNullOrEmpty(imagePath) && File.Exists(imagePath))
                return imagePath;
            else
                return System.Windows.Data.Binding.DoNothing;
        }

        /// <summary>
        /// Only one-way bindings are supported; converting back always throws.
        /// </summary>
        public object ConvertBack(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            throw new NotSupportedException("The method or operation is not implemented.");
        }
    }
}
