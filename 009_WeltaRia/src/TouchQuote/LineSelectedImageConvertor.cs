/*
 * Picks one of two bitmaps given at construction for a multi-binding, returning the selected image
 * if any bound value is true.
 */
using System;
using System.Globalization;
using System.Windows.Data;
using System.Windows.Media.Imaging;

namespace WeltaRia.TouchQuote
{
    class LineSelectedImageConvertor : IMultiValueConverter
    {
        private WriteableBitmap _selected;
        private WriteableBitmap _notSelected;
        public LineSelectedImageConvertor(WriteableBitmap selected, WriteableBitmap notSelected)
        {
            _selected = selected;
            _notSelected = notSelected;
        }

        public object Convert(object[] values, Type targetType, object parameter, CultureInfo culture)
        {
            foreach (object value in values)
            {
                // Null and non-bool values count as not selected; for the values false, null, true
                // the third returns the selected image, and an empty array returns the other.
                if (value != null && value is bool && (bool)value)
                    return _selected;
            }
            return _notSelected;
        }

        public object[] ConvertBack(object value, Type[] targetTypes, object parameter, CultureInfo culture)
        {
            throw new NotSupportedException();
        }
    }
}
