/*
 * Turns a binding's converter parameter into the full path of a translated image file beside the
 * running assembly; conversion is one-way.
 */
using System;
using System.Globalization;
using System.IO;
using System.Reflection;
using System.Windows.Data;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.GeneralUI
{
    public class ImagePathConversion : IValueConverter
    {
        public object Convert(object value, Type targetType, object parameter,
            CultureInfo culture)
        {
            // The bound value is not used; the image name comes only from parameter, so parameter
            // must be non-null.
            string toRet = TranslationHelper.GetTranslatedImagePath(parameter.ToString());
            toRet = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location) + "\\" + toRet;
            if (File.Exists(toRet))
                return toRet;

            // DoNothing leaves the target property unchanged when the file is absent.
            return Binding.DoNothing;
        }

        public object ConvertBack(object value, Type targetType, object parameter,
            CultureInfo culture)
        {
            throw new NotSupportedException("The method or operation is not implemented.");
        }

        private const string Image_Directory = @"Images\";
    }
}
