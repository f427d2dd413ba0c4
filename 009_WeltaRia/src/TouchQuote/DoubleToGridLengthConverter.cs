// DoubleToGridLengthConverter, used by ucTouchQuoteAssessmentGrid (its rows follow LineHeight and its data columns the
// header buttons' ActualWidth, both one-way bindings): a size in pixels becomes a fixed GridLength.
using System;
using System.Windows;
using System.Windows.Data;

namespace WeltaRia.TouchQuote
{
    internal class DoubleToGridLengthConverter : IValueConverter
    {
        public object Convert(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            return new GridLength(System.Convert.ToDouble(value), GridUnitType.Pixel);
        }

        public object ConvertBack(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            return ((GridLength)value).Value;
        }
    }
}
